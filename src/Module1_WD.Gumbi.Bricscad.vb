' Switches the palette's push buttons, radio buttons and check boxes between disabled and enabled
' as a group, using the shared mypalleteWD instance. GASI_nepotrebne_gumbe turns them off and
' PALI_nepotrebne_gumbe turns them back on. Both scan the same three control collections and skip
' the same sixteen named buttons. Calling PALI after GASI restores the enabled state, with one
' exception that depends on RadioButton3.
Imports Teigha
Imports Teigha.Runtime
Imports BAS = Teigha.BoundaryRepresentation
Imports BA = Teigha.BoundaryRepresentation
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface


Partial Module Module1_WD
    ''' <summary>
    ''' Disables buttons in three places: the palette's own Controls, GroupBox2 and GroupBox3.
    ''' Buttons named Button13 to Button27 and Button69 are left alone. Controls nested anywhere
    ''' else are not visited, so they keep their current state.
    ''' </summary>
    Public Sub GASI_nepotrebne_gumbe()
        For Each k As System.Windows.Forms.Control In mypalleteWD.Controls
            ' GetType() Is compares the exact runtime type, so a control of a class derived from
            ' Button fails this test and is never disabled.
            If k.GetType() Is GetType(System.Windows.Forms.Button) Then
                ' A skipped button keeps whatever Enabled value it already had; this method never
                ' turns one of these sixteen on or off.
                If k.Name = "Button13" Or k.Name = "Button14" Or k.Name = "Button15" Or k.Name = "Button16" Or k.Name = "Button17" Or _
           k.Name = "Button18" Or k.Name = "Button19" Or k.Name = "Button20" Or k.Name = "Button21" Or k.Name = "Button22" Or _
           k.Name = "Button23" Or k.Name = "Button24" Or k.Name = "Button25" Or k.Name = "Button26" Or k.Name = "Button27" Or k.Name = "Button69" Then
                    Continue For
                Else
                    k.Enabled = False
                End If
            End If
        Next
        ' A WinForms Controls collection lists only direct children, so buttons inside a group box
        ' need their own loop.
        For Each k As System.Windows.Forms.Control In mypalleteWD.GroupBox2.Controls
            If k.GetType() Is GetType(System.Windows.Forms.Button) Then
                If k.Name = "Button13" Or k.Name = "Button14" Or k.Name = "Button15" Or k.Name = "Button16" Or k.Name = "Button17" Or _
           k.Name = "Button18" Or k.Name = "Button19" Or k.Name = "Button20" Or k.Name = "Button21" Or k.Name = "Button22" Or _
           k.Name = "Button23" Or k.Name = "Button24" Or k.Name = "Button25" Or k.Name = "Button26" Or k.Name = "Button27" Or k.Name = "Button69" Then
                    Continue For
                Else
                    k.Enabled = False
                End If
            End If
        Next
        For Each k As System.Windows.Forms.Control In mypalleteWD.GroupBox3.Controls
            If k.GetType() Is GetType(System.Windows.Forms.Button) Then
                If k.Name = "Button13" Or k.Name = "Button14" Or k.Name = "Button15" Or k.Name = "Button16" Or k.Name = "Button17" Or _
           k.Name = "Button18" Or k.Name = "Button19" Or k.Name = "Button20" Or k.Name = "Button21" Or k.Name = "Button22" Or _
           k.Name = "Button23" Or k.Name = "Button24" Or k.Name = "Button25" Or k.Name = "Button26" Or k.Name = "Button27" Or k.Name = "Button69" Then
                    Continue For
                Else
                    k.Enabled = False
                End If
            End If
        Next
        ' These controls are not of type Button, so the loops above never reach them and they are
        ' switched off by name.
        mypalleteWD.RadioButton1.Enabled = False
        mypalleteWD.RadioButton2.Enabled = False
        mypalleteWD.RadioButton3.Enabled = False
        mypalleteWD.CheckBox5.Enabled = False
        mypalleteWD.CheckBox6.Enabled = False

    End Sub
    ''' <summary>
    ''' Re-enables the same set of buttons that GASI_nepotrebne_gumbe disables, then turns the radio
    ''' buttons and check boxes back on.
    ''' </summary>
    Public Sub PALI_nepotrebne_gumbe()
        For Each k As System.Windows.Forms.Control In mypalleteWD.Controls
            If k.GetType() Is GetType(System.Windows.Forms.Button) Then
                If k.Name = "Button13" Or k.Name = "Button14" Or k.Name = "Button15" Or k.Name = "Button16" Or k.Name = "Button17" Or _
           k.Name = "Button18" Or k.Name = "Button19" Or k.Name = "Button20" Or k.Name = "Button21" Or k.Name = "Button22" Or _
           k.Name = "Button23" Or k.Name = "Button24" Or k.Name = "Button25" Or k.Name = "Button26" Or k.Name = "Button27" Or k.Name = "Button69" Then
                    Continue For
                Else
                    ' This check applies only to the top-level collection. While RadioButton3 is
                    ' checked, Button8 to Button11 are skipped and keep their state. For example,
                    ' after GASI they remain disabled while every other top-level button is
                    ' enabled.
                    If mypalleteWD.RadioButton3.Checked Then
                        If k.Name = "Button8" Or k.Name = "Button9" Or k.Name = "Button10" Or k.Name = "Button11" Then
                            Continue For
                        Else
                            k.Enabled = True
                        End If
                    Else
                        k.Enabled = True
                    End If
                End If
            End If
        Next
        ' The group box loops have no RadioButton3 exception, so every button here outside the
        ' sixteen names is enabled.
        For Each k As System.Windows.Forms.Control In mypalleteWD.GroupBox2.Controls
            If k.GetType() Is GetType(System.Windows.Forms.Button) Then
                If k.Name = "Button13" Or k.Name = "Button14" Or k.Name = "Button15" Or k.Name = "Button16" Or k.Name = "Button17" Or _
           k.Name = "Button18" Or k.Name = "Button19" Or k.Name = "Button20" Or k.Name = "Button21" Or k.Name = "Button22" Or _
           k.Name = "Button23" Or k.Name = "Button24" Or k.Name = "Button25" Or k.Name = "Button26" Or k.Name = "Button27" Or k.Name = "Button69" Then
                    Continue For
                Else
                    k.Enabled = True
                End If
            End If
        Next
        For Each k As System.Windows.Forms.Control In mypalleteWD.GroupBox3.Controls
            If k.GetType() Is GetType(System.Windows.Forms.Button) Then
                If k.Name = "Button13" Or k.Name = "Button14" Or k.Name = "Button15" Or k.Name = "Button16" Or k.Name = "Button17" Or _
           k.Name = "Button18" Or k.Name = "Button19" Or k.Name = "Button20" Or k.Name = "Button21" Or k.Name = "Button22" Or _
           k.Name = "Button23" Or k.Name = "Button24" Or k.Name = "Button25" Or k.Name = "Button26" Or k.Name = "Button27" Or k.Name = "Button69" Then
                    Continue For
                Else
                    k.Enabled = True
                End If
            End If
        Next
        ' Changing Enabled does not affect RadioButton3.Checked, so the choice made in the first
        ' loop stays consistent with the radio button's state.
        mypalleteWD.RadioButton1.Enabled = True
        mypalleteWD.RadioButton2.Enabled = True
        mypalleteWD.RadioButton3.Enabled = True
        mypalleteWD.CheckBox5.Enabled = True
        mypalleteWD.CheckBox6.Enabled = True
    End Sub

End Module
