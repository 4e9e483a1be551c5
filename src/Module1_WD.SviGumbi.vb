' Resets the palette form's controls to one starting state: it enables a checkbox and a run of
' buttons, gives Button13 alone a different flat style, and stores 1 in din_dinamicni_gumb.
Imports System.Management
Imports System
Imports System.Object
Imports System.Math
Imports System.Environment
Imports Microsoft.VisualBasic

Partial Module Module1_WD

    ''' <summary>
    ''' Works only on the shared mypalleteWD instance, so that form must exist before this runs;
    ''' Button25 is not touched by any step.
    ''' </summary>
    Sub postavi_sve_gumbe_u_enabled()

        mypalleteWD.CheckBox7.Enabled = True
        mypalleteWD.Button13.Enabled = True
        mypalleteWD.Button14.Enabled = True
        mypalleteWD.Button15.Enabled = True
        mypalleteWD.Button16.Enabled = True
        mypalleteWD.Button17.Enabled = True
        mypalleteWD.Button18.Enabled = True
        mypalleteWD.Button19.Enabled = True
        mypalleteWD.Button20.Enabled = True
        mypalleteWD.Button21.Enabled = True
        mypalleteWD.Button22.Enabled = True
        mypalleteWD.Button23.Enabled = True
        mypalleteWD.Button24.Enabled = True
        mypalleteWD.Button26.Enabled = True


        ' Button13 gets Popup while every other button here gets Standard, so after each call
        ' Button13 is the one drawn differently.
        mypalleteWD.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        mypalleteWD.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button19.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button20.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button21.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button22.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button23.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button24.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        mypalleteWD.Button26.FlatStyle = System.Windows.Forms.FlatStyle.Standard


        ' Stored last, after every button is enabled and restyled; this is the only change made
        ' outside the form.
        din_dinamicni_gumb = 1

    End Sub
End Module
