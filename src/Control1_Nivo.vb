''' <summary>
''' The palette (mypalleteWD): the list of floors with the floor tools, and the drawing, tool and
''' calculation controls whose handlers live in the other Control1_Nivo partial files.
''' </summary>
Public Class Control1_Nivo

    ''' <summary>
    ''' Add floor: Form1_Nivo takes its add path (Novi_nivo_int = 1) and opens with empty fields and
    ''' the default height. The dialog is modeless; it hides itself while points are picked.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Novi_nivo_int = 1
        frm_nivo.TextBox1.Text = ""
        frm_nivo.TextBox2.Text = ""
        frm_nivo.TextBox3.Text = ""
        frm_nivo.TextBox4.Text = ""
        frm_nivo.TextBox5.Text = ""
        frm_nivo.TextBox6.Text = ""
        frm_nivo.TextBox7.Text = ""
        frm_nivo.TextBox8.Text = ""
        frm_nivo.TextBox9.Text = ""
        frm_nivo.TextBox10.Text = ""
        frm_nivo.NumericUpDown1.Value = 2.7D
        frm_nivo.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        WDCADCOM2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        WDCADCOM3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        WDCADCOM4()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        WDCADCOM5()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Ispuni_Listview()
    End Sub
End Class
