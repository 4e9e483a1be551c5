''' <summary>
''' Palette handlers of the drawing tools (GroupBox2): pipe runs, the insertBlock symbol tool, the
''' dynamic symbol choice and the options that stay on during a run.
''' </summary>
Partial Class Control1_Nivo

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        crtaj_cjevovod(1, "HL")
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        crtaj_cjevovod(1, "TL")
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        crtaj_cjevovod(1, "CIR")
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        crtaj_cjevovod(2, "HL")
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        crtaj_cjevovod(3, "HL")
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ubaci_simbol()
    End Sub

    ''' <summary>
    ''' Button13 to Button24 and Button26 choose the dynamic symbol 1 to 13; the chosen one is Popup.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click, Button14.Click, Button15.Click, Button16.Click, Button17.Click, Button18.Click, Button19.Click, Button20.Click, Button21.Click, Button22.Click, Button23.Click, Button24.Click, Button26.Click
        Dim gumbi() As Button = {Button13, Button14, Button15, Button16, Button17, Button18, Button19, Button20, Button21, Button22, Button23, Button24, Button26}
        For i As Integer = 0 To gumbi.Length - 1
            If gumbi(i) Is sender Then
                din_dinamicni_gumb = i + 1
                gumbi(i).FlatStyle = FlatStyle.Popup
            Else
                gumbi(i).FlatStyle = FlatStyle.Standard
            End If
        Next
    End Sub

    ''' <summary>
    ''' Labels of the run on or off (JIG_TEKSTA): the jigs preview them and the run adds them only when on.
    ''' </summary>
    Private Sub Button25_Click(sender As Object, e As EventArgs) Handles Button25.Click
        JIG_TEKSTA = 1 - JIG_TEKSTA
    End Sub

    ''' <summary>
    ''' Size of the riser circles (velicina_vertikale): 2, 3, 4, then 2 again.
    ''' </summary>
    Private Sub Button69_Click(sender As Object, e As EventArgs) Handles Button69.Click
        velicina_vertikale = velicina_vertikale + 1
        If velicina_vertikale > 4 Then velicina_vertikale = 2
    End Sub

    ''' <summary>
    ''' Flip: the side of the symbols of a two- or three-line run (FLIP_JIG), or the colour of the
    ''' insertBlock symbol (FLIP_JIG_IB_boja) while that tool runs.
    ''' </summary>
    Private Sub Button27_Click(sender As Object, e As EventArgs) Handles Button27.Click
        If alat_int = 12 Then
            FLIP_JIG_IB_boja = (FLIP_JIG_IB_boja + 1) Mod 3
        Else
            FLIP_JIG = 1 - FLIP_JIG
        End If
    End Sub

End Class
