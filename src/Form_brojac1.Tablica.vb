Partial Public Class Form_brojac1

    ' The result table of the count: Form11 has the two-column DataGridView1 and "Ispiši na crtež".
    ' The same instance is refilled on every count (Button2_Click empties it first).
    Friend frm_b_pub As New Form11

    ' Zatvori. The dialog is modal (palette Button40), so Close only hides it and the frm_bROJAC1
    ' instance is shown again next time.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
