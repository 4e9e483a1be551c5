' W_jig is an AutoCAD drag jig that previews a copy as the cursor moves. StartJig runs
' Editor.Drag, which repeatedly calls Sampler to track the cursor and WorldDraw to redraw the
' preview. Sampler stores the cursor in the shared point_KOPIRAJ, and WorldDraw draws a line from
' point_START_KOPIRAJ to it plus a set of lines positioned from shared distance and angle lists.
' ident_kopiraj records whether the drag ended with an accepted point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.GraphicsInterface
Public Class W_jig
    Inherits DrawJig

    Dim BasePt As Point3d
    Dim myPR As PromptPointResult
    Public Function StartJig() As PromptPointResult
        Dim ed As Editor
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        myPR = ed.Drag(Me)
        ' On an OK result the method returns on the first pass with ident_kopiraj = 1; any other
        ' status skips the loop and sets it to 0.
        While (myPR.Status = PromptStatus.OK)
            If myPR.Status = PromptStatus.OK Then
                ident_kopiraj = 1
                Return myPR
            End If
        End While
        ident_kopiraj = 0
        Return myPR
    End Function
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        'This is where we get the user input this time its just one click

        Dim opts As JigPromptPointOptions = New JigPromptPointOptions("Oznacite tocku :")
        ' NullResponseAccepted lets Enter end the drag without a point, which leaves ident_kopiraj
        ' at 0.
        opts.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
        Dim PPR As PromptPointResult = prompts.AcquirePoint(opts)

        'Check to see if the user has clicked anywhere different from the last clicked point if there clicked anywhere different
        'we will return samller status ok if not we will return no change

        If PPR.Value.IsEqualTo(BasePt, New Autodesk.AutoCAD.Geometry.Tolerance(0.01,
              0.01)) Then
            Return SamplerStatus.NoChange
        Else
            BasePt = PPR.Value
            point_KOPIRAJ = New Point3d(BasePt.X, BasePt.Y, 0.0)
            ' With CheckBox7 checked the preview is flattened to Z = 0; otherwise it keeps the
            ' picked Z.
            If mypalleteWD.CheckBox7.Checked = True Then
                point_KOPIRAJ = New Point3d(BasePt.X, BasePt.Y, 0.0)
            Else
                point_KOPIRAJ = New Point3d(BasePt.X, BasePt.Y, PPR.Value.Z)
            End If

            Return SamplerStatus.OK
        End If
    End Function
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        draw.Geometry.WorldLine(point_START_KOPIRAJ, point_KOPIRAJ)
        ' Each list is read at index q in step with LIST_dist1_x, so every list must have at least
        ' as many entries.
        If Ident_shema = 1 Then

            Dim q As Integer = 0
            For Each kk As Double In LIST_dist1_x

                Dim tmp = PolarPoint(point_KOPIRAJ, kut45, LIST_dist1_y(q))
                ' A Nothing from PolarPoint becomes the default Point3d, the origin.
                Dim ss As Point3d = If(tmp Is Nothing, Nothing, CType(tmp, Point3d))
                Dim etmp = PolarPoint(ss, kut0, LIST_dist1_x(q))
                Dim end_t = If(etmp Is Nothing, Nothing, CType(etmp, Point3d))
                Dim pt_start = end_t
                tmp = PolarPoint(point_KOPIRAJ, kut45, LIST_dist2_y(q))
                Dim ss2 As Point3d = If(tmp Is Nothing, Nothing, CType(tmp, Point3d))
                Dim etmp2 = PolarPoint(ss2, kut0, LIST_dist2_x(q))
                Dim end_t2 = If(etmp2 Is Nothing, Nothing, CType(etmp2, Point3d))
                Dim pt_end = end_t2
                draw.Geometry.WorldLine(pt_start, pt_end)
                q = q + 1
            Next
        Else
            Dim q As Integer = 0
            ' BOJA_LINIJE_KOPIRAJ sets the line count; the angle and length lists are read at the
            ' same index.
            For Each kkw As Integer In BOJA_LINIJE_KOPIRAJ

                Dim KUT_1 As Double = KUT_DULJ_LINIJE_1(q)
                Dim DULJ_1 As Double = DULJ_LINIJE_1(q)
                Dim ett = PolarPoint(point_KOPIRAJ, KUT_1, DULJ_1)
                Dim pt_start As Point3d = If(ett Is Nothing, Nothing, CType(ett, Point3d))
                Dim KUT_2 As Double = KUT_DULJ_LINIJE_2(q)
                Dim DULJ_2 As Double = DULJ_LINIJE_2(q)
                Dim ett2 = PolarPoint(point_KOPIRAJ, KUT_2, DULJ_2)
                Dim pt_end As Point3d = If(ett2 Is Nothing, Nothing, CType(ett2, Point3d))
                draw.Geometry.WorldLine(pt_start, pt_end)
                q = q + 1
            Next
        End If
        Return True
    End Function
End Class
