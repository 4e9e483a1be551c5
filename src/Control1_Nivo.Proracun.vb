''' <summary>
''' The palette's 3D, calculation and bill-of-materials tools.
''' </summary>
Partial Class Control1_Nivo

    Private Sub Button36_Click(sender As Object, e As EventArgs) Handles Button36.Click
        konvertwd3d()
    End Sub

    Private Sub Button37_Click(sender As Object, e As EventArgs) Handles Button37.Click
        otkrij_poziciju_luka()
    End Sub

    ''' <summary>
    ''' The flow calculation for the kinds checked in CheckBox8-10; crtaj_oznaku_protoka1 asks where
    ''' its labels go.
    ''' </summary>
    Private Sub Button38_Click(sender As Object, e As EventArgs) Handles Button38.Click
        proracun_()
    End Sub

    Private Sub Button39_Click(sender As Object, e As EventArgs) Handles Button39.Click
        ispisproracuna()
    End Sub

    ''' <summary>
    ''' The bill-of-materials dialog, modal like the program's other dialogs. Its buttons hide it,
    ''' which ends the dialog, and the same instance is shown again next time.
    ''' </summary>
    Private Sub Button40_Click(sender As Object, e As EventArgs) Handles Button40.Click
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_bROJAC1)
    End Sub

End Class
