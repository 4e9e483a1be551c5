' Runs an interactive AutoCAD drag that tracks the cursor point and publishes each new sample to
' the shared variable din_pt3_druga_t_crtanje. StartJig starts the drag through Editor.Drag, and
' AutoCAD then calls Sampler repeatedly until the user picks or cancels. Once the drag ends, the
' preview entities are disposed. If the pick was accepted, the din_crtanje_ident and Sam_status
' flags are set to 1. Otherwise they are reset to 0, the point monitor is detached,
' ispravi_kraj_tri_linije runs and palette Button27 is disabled.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Drawing
Imports System.Math
Imports System.Windows.Forms

Partial Public Class jig_din_crtanje_cijevovoda_3
    Inherits Autodesk.AutoCAD.EditorInput.DrawJig

    ''' <summary>
    ''' Last point Sampler accepted, used to detect whether the cursor has really moved.
    ''' </summary>
    Private BasePt As Point3d
    Private myPR As Autodesk.AutoCAD.EditorInput.PromptPointResult
    ''' <summary>
    ''' Preview entities, disposed by StartJig as soon as Drag returns, so they do not outlive one
    ''' drag.
    ''' </summary>
    Private myLine1 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine1_1 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine2 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine3 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine4 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine5 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine6 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine6_1 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine7 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine8 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine9 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine9_1 As New Autodesk.AutoCAD.DatabaseServices.Line, myLine_p As New Autodesk.AutoCAD.DatabaseServices.Line, myLine_c As New Autodesk.AutoCAD.DatabaseServices.Line, myLine_n As New Autodesk.AutoCAD.DatabaseServices.Line, CIR1 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR2 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR3 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C1 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C2 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C3 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C4 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C5 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C6 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C7 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C8 As New Autodesk.AutoCAD.DatabaseServices.Circle, CIR_C9 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Private ISSText1 As New Autodesk.AutoCAD.DatabaseServices.DBText, ISSText2 As New Autodesk.AutoCAD.DatabaseServices.DBText, ISSText3 As New Autodesk.AutoCAD.DatabaseServices.DBText, ISSText4 As New Autodesk.AutoCAD.DatabaseServices.DBText

    Public Function StartJig() As Autodesk.AutoCAD.EditorInput.PromptPointResult
        Dim acAdDoc As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Me.myPR = acAdDoc.Drag(Me)
        ' Disposal happens before the status is checked, so it runs whether the pick was accepted
        ' or cancelled.
        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In New Autodesk.AutoCAD.DatabaseServices.Entity() {myLine1, myLine1_1, myLine2, myLine3, myLine4, myLine5, myLine6, myLine6_1, myLine7, myLine8, myLine9, myLine9_1, myLine_p, myLine_c, myLine_n, CIR1, CIR2, CIR3, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2, ISSText3, ISSText4}
            ent.Dispose()
        Next
        ' The body returns on its first pass, so this loop works as a single If on an OK status.
        Do While myPR.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK
            din_crtanje_ident = 1
            Sam_status = 1
            Return myPR
        Loop
        ' Any non-OK status, such as cancel or none, falls through to this teardown.
        din_crtanje_ident = 0
        Sam_status = 0
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf EditorSample_3.OnPointMonitor
        ispravi_kraj_tri_linije()
        mypalleteWD.Button27.Enabled = False
        Return myPR
    End Function

    Protected Overrides Function Sampler(ByVal prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As SamplerStatus
        'here we are basically just asking the user for the next point
        Dim _Jig_Options As New JigPromptPointOptions("Oznaci tocku :")
        ' Ortho mode constrains the acquired point, and 3D coordinates are accepted from typed
        ' input.
        _Jig_Options.UserInputControls = UserInputControls.GovernedByOrthoMode Or UserInputControls.Accept3dCoordinates


        Dim PrResult As PromptPointResult = prompts.AcquirePoint(_Jig_Options)
        ' With tolerance 0.01, a move from (10,10,0) to (10.005,10,0) returns NoChange, so no
        ' redraw is triggered.
        If PrResult.Value.IsEqualTo(BasePt, New Autodesk.AutoCAD.Geometry.Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else

            BasePt = PrResult.Value
            ' Z is first forced to 0 and is only restored from the input point when CheckBox7 is
            ' unchecked, so a checked box flattens the point.
            BasePt = New Point3d(BasePt.X, BasePt.Y, 0)
            If mypalleteWD.CheckBox7.Checked = False Then
                BasePt = New Point3d(BasePt.X, BasePt.Y, PrResult.Value.Z)
            End If


            ' The sampled point is exposed to other code through this shared variable on every
            ' accepted move.
            din_pt3_druga_t_crtanje = BasePt

        End If

        Return SamplerStatus.OK
    End Function
End Class
