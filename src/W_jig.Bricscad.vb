' Draws a live preview while the user drags a point in BricsCAD, and records whether the drag was
' accepted. StartJig runs the drag and sets ident_kopiraj to 1 on OK or 0 otherwise. During the
' drag, WorldDraw draws a guide line from point_START_KOPIRAJ to point_KOPIRAJ. It also draws a
' set of segments placed relative to point_KOPIRAJ, with Ident_shema choosing how they are placed.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.PlottingServices
Imports Bricscad.Windows
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface


Public Class W_jig
    Inherits Bricscad.EditorInput.DrawJig
    Private BasePt As Teigha.Geometry.Point3d
    Private myPR As Bricscad.EditorInput.PromptPointResult
    Public Function StartJig() As Bricscad.EditorInput.PromptPointResult
        Dim ed As Bricscad.EditorInput.Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' The drag runs once. The loop then returns on OK and otherwise exits after one pass,
        ' because its condition is false.
        myPR = ed.Drag(Me)
        Do
            If myPR.Status = PromptStatus.OK Then
                ident_kopiraj = 1
                Return myPR
            End If
        Loop While myPR.Status = PromptStatus.OK
        ident_kopiraj = 0
        Return myPR
    End Function
    Protected Overrides Function WorldDraw(draw As Teigha.GraphicsInterface.WorldDraw) As Boolean
        draw.Geometry.WorldLine(point_START_KOPIRAJ, point_KOPIRAJ)
        ' Here each segment end is placed by an offset along kut45 and then along kut0, taken from
        ' the parallel lists LIST_dist1_x/y and LIST_dist2_x/y. Each of these lists must hold at
        ' least as many entries as LIST_dist1_x.
        If Ident_shema = 1 Then
            Dim f As Integer = 0

            For Each itm As Double In LIST_dist1_x
                Dim TEMP_point1 As Point3d = PolarPoint(point_KOPIRAJ, kut45, LIST_dist1_y(f))
                Dim TEMP_point11 As Point3d = PolarPoint(TEMP_point1, kut0, LIST_dist1_x(f))

                Dim TEMP_point2 As Point3d = PolarPoint(point_KOPIRAJ, kut45, LIST_dist2_y(f))
                Dim TEMP_point22 As Point3d = PolarPoint(TEMP_point2, kut0, LIST_dist2_x(f))

                draw.Geometry.WorldLine(TEMP_point11, TEMP_point22)

                f = f + 1
            Next
        Else

            Dim g As Integer = 0
            Dim LIST_f As Integer
            ' BOJA_LINIJE_KOPIRAJ only sets the segment count here. The index g reads the angle
            ' and length lists, so each of them needs at least that many entries.
            For Each LIST_f In BOJA_LINIJE_KOPIRAJ

                Dim TEMP_point11 As Point3d = PolarPoint(point_KOPIRAJ, KUT_DULJ_LINIJE_1(g), DULJ_LINIJE_1(g))
                Dim TEMP_point22 As Point3d = PolarPoint(point_KOPIRAJ, KUT_DULJ_LINIJE_2(g), DULJ_LINIJE_2(g))

                draw.Geometry.WorldLine(TEMP_point11, TEMP_point22)


                g = g + 1
            Next
        End If


        Return True
    End Function
End Class
