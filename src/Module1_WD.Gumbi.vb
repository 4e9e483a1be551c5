' Ends an interactive drawing command and switches the palette's controls off or back on around
' structure drawing. IZASAO_IZ_NAREDBE_2 resets the shared drawing state, detaches the point
' monitor, tidies the drawn lines and disables Button27. GASI_nepotrebne_gumbe and
' PALI_nepotrebne_gumbe scan the palette and its two group boxes with the same exempt list of
' button names, so the exempt buttons keep whatever state they had. If either list is edited, the
' other should be edited to match, or a button could be disabled and never enabled again.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports aDB = Autodesk.AutoCAD.DatabaseServices
Imports aGI = Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports System.Drawing.Drawing2D
Partial Module Module1_WD
    ''' <summary>
    ''' Returns True boxed as Object. Because of On Error Resume Next, a failing step is skipped and
    ''' the remaining steps still run, so the caller always gets True.
    ''' </summary>
    Public Function IZASAO_IZ_NAREDBE_2() 'u Editor_samocrtanje
        On Error Resume Next
        ' Resets both shared flags to 0 so that no drawing mode is left active after the command
        ' ends.
        din_crtanje_ident = 0
        Sam_status = 0
        RemoveHandler acApp.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf EditorSample_2.OnPointMonitor
        ' Called only after the PointMonitor handler is removed, so the monitor callback cannot
        ' run while the line ends are being corrected.
        ispravi_kraj_dvije_linije()
        'koristi se zbog "dva klika" u crtanju otvora na zidu ID=3021 naredba 3 click osnova
        mypalleteWD.Button27.Enabled = False
        Return CObj(True)
    End Function


    Public Sub GASI_nepotrebne_gumbe() ' disabled sve kontrole osim onih koje su potrebne za crtanje struktura
        For Each tempControl As Control In mypalleteWD.Controls
            ' The type is compared exactly, so only plain Button controls are affected; labels,
            ' text boxes and classes derived from Button are skipped.
            If ((tempControl.GetType) Is GetType(System.Windows.Forms.Button)) Then
                ' Sixteen names are exempt here: Button13 to Button27 and Button69. These stay
                ' usable while the other buttons are disabled.
                If Not (tempControl.Name = "Button13" Or tempControl.Name = "Button14" Or tempControl.Name = "Button15" Or tempControl.Name = "Button16" Or tempControl.Name = "Button17" Or tempControl.Name = "Button18" Or tempControl.Name = "Button19" Or tempControl.Name = "Button20" Or tempControl.Name = "Button21" Or tempControl.Name = "Button22" Or tempControl.Name = "Button23" Or tempControl.Name = "Button24" Or tempControl.Name = "Button25" Or tempControl.Name = "Button26" Or tempControl.Name = "Button27" Or tempControl.Name = "Button69") Then
                    tempControl.Enabled = False
                End If
            End If
        Next tempControl
        ' The palette's Controls collection holds only its direct children, so the buttons inside
        ' each group box need their own pass. Controls nested any deeper are not reached.
        For Each tempControl As Control In mypalleteWD.GroupBox2.Controls
            If ((tempControl.GetType) Is GetType(System.Windows.Forms.Button)) Then
                If Not (tempControl.Name = "Button13" Or tempControl.Name = "Button14" Or tempControl.Name = "Button15" Or tempControl.Name = "Button16" Or tempControl.Name = "Button17" Or tempControl.Name = "Button18" Or tempControl.Name = "Button19" Or tempControl.Name = "Button20" Or tempControl.Name = "Button21" Or tempControl.Name = "Button22" Or tempControl.Name = "Button23" Or tempControl.Name = "Button24" Or tempControl.Name = "Button25" Or tempControl.Name = "Button26" Or tempControl.Name = "Button27" Or tempControl.Name = "Button69") Then
                    tempControl.Enabled = False
                End If
            End If
        Next tempControl
        For Each tempControl As Control In mypalleteWD.GroupBox3.Controls
            If ((tempControl.GetType) Is GetType(System.Windows.Forms.Button)) Then
                If Not (tempControl.Name = "Button13" Or tempControl.Name = "Button14" Or tempControl.Name = "Button15" Or tempControl.Name = "Button16" Or tempControl.Name = "Button17" Or tempControl.Name = "Button18" Or tempControl.Name = "Button19" Or tempControl.Name = "Button20" Or tempControl.Name = "Button21" Or tempControl.Name = "Button22" Or tempControl.Name = "Button23" Or tempControl.Name = "Button24" Or tempControl.Name = "Button25" Or tempControl.Name = "Button26" Or tempControl.Name = "Button27" Or tempControl.Name = "Button69") Then
                    tempControl.Enabled = False
                End If
            End If
        Next tempControl
        ' The button loops leave radio buttons and check boxes alone, so these five are disabled
        ' one by one.
        mypalleteWD.RadioButton1.Enabled = False
        mypalleteWD.RadioButton2.Enabled = False
        mypalleteWD.RadioButton3.Enabled = False
        mypalleteWD.CheckBox5.Enabled = False
        mypalleteWD.CheckBox6.Enabled = False

    End Sub
    Public Sub PALI_nepotrebne_gumbe() ' enabled sve kontrole osim onih koje su potrebne za crtanje struktura
        For Each tempControl As Control In mypalleteWD.Controls
            If ((tempControl.GetType) Is GetType(System.Windows.Forms.Button)) Then
                If Not (tempControl.Name = "Button13" Or tempControl.Name = "Button14" Or tempControl.Name = "Button15" Or tempControl.Name = "Button16" Or tempControl.Name = "Button17" Or tempControl.Name = "Button18" Or tempControl.Name = "Button19" Or tempControl.Name = "Button20" Or tempControl.Name = "Button21" Or tempControl.Name = "Button22" Or tempControl.Name = "Button23" Or tempControl.Name = "Button24" Or tempControl.Name = "Button25" Or tempControl.Name = "Button26" Or tempControl.Name = "Button27" Or tempControl.Name = "Button69") Then
                    ' This applies to the palette's top-level buttons only. While RadioButton3 is
                    ' checked, Button8 to Button11 keep their current state, so if
                    ' GASI_nepotrebne_gumbe disabled them earlier, they stay disabled.
                    If mypalleteWD.RadioButton3.Checked = True Then
                        If Not (tempControl.Name = "Button8" Or tempControl.Name = "Button9" Or tempControl.Name = "Button10" Or tempControl.Name = "Button11") Then
                            tempControl.Enabled = True
                        End If
                    Else
                        tempControl.Enabled = True
                    End If
                End If
            End If
        Next tempControl
        ' Unlike the top-level pass, the group box passes ignore RadioButton3 and enable every
        ' button that is not exempt.
        For Each tempControl As Control In mypalleteWD.GroupBox2.Controls
            If ((tempControl.GetType) Is GetType(System.Windows.Forms.Button)) Then
                If Not (tempControl.Name = "Button13" Or tempControl.Name = "Button14" Or tempControl.Name = "Button15" Or tempControl.Name = "Button16" Or tempControl.Name = "Button17" Or tempControl.Name = "Button18" Or tempControl.Name = "Button19" Or tempControl.Name = "Button20" Or tempControl.Name = "Button21" Or tempControl.Name = "Button22" Or tempControl.Name = "Button23" Or tempControl.Name = "Button24" Or tempControl.Name = "Button25" Or tempControl.Name = "Button26" Or tempControl.Name = "Button27" Or tempControl.Name = "Button69") Then
                    tempControl.Enabled = True
                End If
            End If
        Next tempControl
        For Each tempControl As Control In mypalleteWD.GroupBox3.Controls
            If ((tempControl.GetType) Is GetType(System.Windows.Forms.Button)) Then
                If Not (tempControl.Name = "Button13" Or tempControl.Name = "Button14" Or tempControl.Name = "Button15" Or tempControl.Name = "Button16" Or tempControl.Name = "Button17" Or tempControl.Name = "Button18" Or tempControl.Name = "Button19" Or tempControl.Name = "Button20" Or tempControl.Name = "Button21" Or tempControl.Name = "Button22" Or tempControl.Name = "Button23" Or tempControl.Name = "Button24" Or tempControl.Name = "Button25" Or tempControl.Name = "Button26" Or tempControl.Name = "Button27" Or tempControl.Name = "Button69") Then
                    tempControl.Enabled = True
                End If
            End If
        Next tempControl
        ' These re-enable the same five controls that GASI_nepotrebne_gumbe disables at its end,
        ' so the two routines mirror each other.
        mypalleteWD.RadioButton1.Enabled = True
        mypalleteWD.RadioButton2.Enabled = True
        mypalleteWD.RadioButton3.Enabled = True
        mypalleteWD.CheckBox5.Enabled = True
        mypalleteWD.CheckBox6.Enabled = True
    End Sub


End Module
