Partial Class Control1_Nivo

    ' GroupBox3: the tools that edit pipes, copy to other floors and edit fixtures.

    Private Sub Button28_Click(sender As Object, e As EventArgs) Handles Button28.Click
        ' CAMFER1 receives no arguments and its result is not used, so it must work from state and
        ' input it gathers itself. The same holds for every handler in this file.
        CAMFER1()
    End Sub

    Private Sub Button29_Click(sender As Object, e As EventArgs) Handles Button29.Click
        zamjeni_cijevi()
    End Sub

    Private Sub Button30_Click(sender As Object, e As EventArgs) Handles Button30.Click
        tekstcijevi()
    End Sub

    ''' <summary>
    ''' Each Handles clause binds one button to one routine. If a button is renamed or removed in
    ''' the designer, its clause must change with it, or the file no longer compiles.
    ''' </summary>
    Private Sub Button31_Click(sender As Object, e As EventArgs) Handles Button31.Click
        pomakniobjekte()
    End Sub

    Private Sub Button32_Click(sender As Object, e As EventArgs) Handles Button32.Click
        specijevi()
    End Sub

    Private Sub Button33_Click(sender As Object, e As EventArgs) Handles Button33.Click
        kopirajnaslojeve()
    End Sub

    Private Sub Button34_Click(sender As Object, e As EventArgs) Handles Button34.Click
        sanitarije()
    End Sub

    Private Sub Button35_Click(sender As Object, e As EventArgs) Handles Button35.Click
        oznaka_VISINE()
    End Sub

End Class
