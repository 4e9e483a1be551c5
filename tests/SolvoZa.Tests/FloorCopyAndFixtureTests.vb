Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports SolvoZa

' etaze_sanitarije.dxf: floors P (0,0-500,500, fixed point 10,10) and K1 (0,1000-500,1500, fixed point 10,1010);
' on P a pipe Line, a WC fixture at 100,100, a block of kind VENTIL at 300,300 and a block without xdata at 300,100.
<Collection("CAD")>
Public Class FloorCopyAndFixtureTests

    <Fact>
    Public Sub Copy_to_other_floors_places_the_source_floor_offset_by_the_fixed_points()
        Start("etaze_sanitarije.dxf")
        Dim floors As String() = Nothing
        OnDialog(Sub(f)
                     Dim k = CType(f, Form_kopiraj_na_sloj)
                     floors = k.ComboBox1.Items.Cast(Of String).ToArray()
                     k.ComboBox1.SelectedIndex = 0
                     ' The source is the first floor, P. Ticking the first cell of row 1 makes K1
                     ' the target.
                     k.DataGridView1.Rows(1).Cells(0).Value = True
                     k.Button1.PerformClick()
                 End Sub)
        Click(Function(p) p.Button33)
        Assert.Equal({"P", "K1"}, floors)
        ' K1's fixed point 10,1010 minus P's fixed point 10,10 gives an offset of (0, 1000), so
        ' the copied pipe starts at 50,1050.
        Assert.Equal(New Point3d(50, 1050, 0), Ents(Of Line)("SolvoZa_SAN_HL_VOD").Last().StartPoint)
        ' The file's three blocks keep their places. The WC and VENTIL blocks are copied to
        ' 100,1100 and 300,1300, while the block without xdata is not copied.
        Assert.Equal({"100,100", "300,300", "300,100", "100,1100", "300,1300"},
                     Ents(Of BlockReference)().Select(Function(b) b.Position.X & "," & b.Position.Y))
        Assert.Equal({"SAN", "WC", "2"}, XD(Ents(Of BlockReference)()(3), "SolvoZa").Take(3))

        ' dvije_oznake.dxf: two floor circles, P;K1 and K2;K3. The dialog lists all four floors in order.
        Start("dvije_oznake.dxf")
        floors = Nothing
        OnDialog(Sub(f)
                     ' Column 1 of the target grid holds the floor names, gathered from both
                     ' circles in order.
                     floors = CType(f, Form_kopiraj_na_sloj).DataGridView1.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                     f.Close()
                 End Sub)
        Click(Function(p) p.Button33)
        Assert.Equal({"P", "K1", "K2", "K3"}, floors)
    End Sub

    <Fact>
    Public Sub Copy_to_other_floors_needs_two_floors()
        Start("jedna_etaza.dxf")
        Click(Function(p) p.Button33)
        Assert.Equal({"Nije moguće koristiti naredbu ukoliko ne postoje minimalno dvije etaže!"}, MsgBoxes)
    End Sub

    <Fact>
    Public Sub Editing_a_fixture_opens_on_its_kind_and_count_and_writes_the_new_count()
        Start("etaze_sanitarije.dxf")
        Dim shown As String = Nothing
        OnDialog(Sub(f)
                     Dim s = CType(f, Form_VRSTA_SAN)
                     shown = s.RadioButton1.Checked & "|" & s.RadioButton2.Enabled & "|" & s.NumericUpDown1.Value
                     s.NumericUpDown1.Value = 3
                     s.Button1.PerformClick()
                 End Sub)
        Type("100,100")
        Click(Function(p) p.Button34)
        ' The WC opens with RadioButton1 checked, RadioButton2 disabled and its count of 2.
        ' Setting 3 changes only the third xdata value, and the fourth stays 15.
        Assert.Equal("True|False|2", shown)
        Assert.Equal({"SAN", "WC", "3", "15"}, XD(Ents(Of BlockReference)()(0), "SolvoZa").Take(4))
    End Sub

    <Fact>
    Public Sub A_block_that_is_no_fixture_opens_nothing()
        Start("etaze_sanitarije.dxf")
        Dim opened = False
        For Each pick In {"300,300", "300,100"}
            OnDialog(Sub(f)
                         opened = True
                         f.Close()
                     End Sub)
            Type(pick)
            Click(Function(p) p.Button34)
        Next
        ' Clears the handler that no dialog took, so a later dialog is closed by the harness
        ' instead of being counted here.
        OnDialog(Nothing)
        Assert.False(opened)
    End Sub

    <Fact>
    Public Sub Height_label_is_dragged_into_place_and_carries_diameter_and_height()
        Start("etaze_sanitarije.dxf")
        Type("100,100", "150,180 160,200")
        Click(Function(p) p.Button35)
        Dim t = Ents(Of DBText)("SolvoZa_SIMBOLI").Single()
        ' %%C is the CAD text code for the diameter sign, and 15 matches the WC's fourth xdata
        ' value.
        Assert.Equal("HV%%C15+2", t.TextString)
        ' The text is aligned on the last point of the second answer.
        Assert.Equal(New Point3d(160, 200, 0), t.AlignmentPoint)
        ' The dragged WDVIS block is the preview only: no second, identical label under the text.
        Assert.Equal(3, Ents(Of BlockReference)().Count)
    End Sub
End Class
