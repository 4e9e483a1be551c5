' Lets the user pick the second corner of a boundary rectangle, drawing a live axis-aligned
' rectangle between the first corner in pt3_prva_t_g_obuhvata and the cursor. StartJig runs
' AutoCAD's drag, which alternates Sampler and WorldDraw. The chosen corner goes into
' pt3_druga_t_g_obuhvata, and ident_g_obuhvata records whether a point was accepted.
' pt3_prva_t_g_obuhvata must be set before StartJig.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class jig_granica_obuhvata
    Inherits DrawJig
    Dim BasePt As Point3d
    Dim myPR As PromptPointResult

    Public Function StartJig() As PromptPointResult
        Dim aed As Editor = Application.DocumentManager.MdiActiveDocument.Editor


        myPR = aed.Drag(Me)

        Do
            ' On OK the flag is set to 1 and the method returns at once. Cancel, or Enter (allowed
            ' by NullResponseAccepted), falls through and sets it to 0.
            If myPR.Status = PromptStatus.OK Then
                ident_g_obuhvata = 1
                Dim ss = pt3_prva_t_g_obuhvata
                Return myPR
            End If
        Loop While myPR.Status = PromptStatus.OK

        ident_g_obuhvata = 0
        Return myPR
    End Function
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim ppo As New JigPromptPointOptions("Druga tocka granice obuhvata :")
        ppo.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
        Dim pr As PromptPointResult = prompts.AcquirePoint(ppo)
        ' Moves under 0.01 skip a redraw, e.g. (5,5) to (5.005,5) returns NoChange.
        If pr.Value.IsEqualTo(BasePt, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else
            BasePt = pr.Value
            pt3_druga_t_g_obuhvata = BasePt
            Return SamplerStatus.OK
        End If
    End Function
    ''' <summary>
    ''' Corners pair each point's X with the other's Y at Z 0, e.g. (0,0) and (4,3) give (0,0),
    ''' (0,3), (4,3), (4,0).
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        draw.Geometry.WorldLine(New Point3d(pt3_prva_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0),
                                New Point3d(pt3_prva_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0))
        draw.Geometry.WorldLine(New Point3d(pt3_druga_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0),
                                New Point3d(pt3_prva_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0))
        draw.Geometry.WorldLine(New Point3d(pt3_druga_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0),
                                New Point3d(pt3_druga_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0))
        draw.Geometry.WorldLine(New Point3d(pt3_prva_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0),
                                New Point3d(pt3_druga_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0))
        Return True
    End Function
End Class
