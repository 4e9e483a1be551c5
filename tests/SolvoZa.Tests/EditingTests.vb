Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports SolvoZa

<Collection("CAD")>
Public Class EditingTests
    ''' <summary>Whether the pipes on a layer, in drawing order, start and end at these points.</summary>
    Private Shared Function Ends(layer As String, ParamArray points As Double()) As Boolean
        ' Flattens each line to its start and end, in model-space order, and compares them
        ' pairwise with the given x,y pairs at z = 0. The counts must also agree, so Ends(layer,
        ' 100, 91, 130, 91) holds only for one line from 100,91 to 130,91.
        Dim p = Ents(Of Line)(layer).SelectMany(Function(l) {l.StartPoint, l.EndPoint}).ToList()
        Return p.Count * 2 = points.Length AndAlso p.Select(Function(x, i) x.IsEqualTo(New Point3d(points(2 * i), points(2 * i + 1), 0))).All(Function(b) b)
    End Function

    <Fact>
    Public Sub Join_two_pipes_meets_at_the_extensions_and_relabels_them_but_leaves_parallel_pipes()
        Start()
        Run(Sub() Module1_WD.mypalleteWD.CheckBox2.Checked = True)
        Type("100,100", "1000,100", "")
        Click(Function(p) p.Button7)
        Type("1200,300", "1200,1000", "")
        Click(Function(p) p.Button7)
        Type("500,100", "1200,600")
        Click(Function(p) p.Button28)
        ' The horizontal pipe ends at 1000,100 and the vertical one starts at 1200,300. Both are
        ' carried to the crossing of their extensions at 1200,100, which makes them 1100 and 900
        ' units long, hence L=11m and L=9m.
        Assert.True(Ends("SolvoZa_SAN_HL_VOD", 100, 100, 1200, 100, 1200, 100, 1200, 1000))
        Assert.Equal({"L=11m", "L=9m"}, Ents(Of DBText)("SolvoZa_SAN_HL_VOD_TEKST").Select(Function(t) t.TextString))

        Type("100,1500", "1000,1500", "")
        Click(Function(p) p.Button7)
        Dim before = Listing()
        ' The third pipe is parallel to the first (y = 1500 against y = 100), so their extensions
        ' never meet and the listing must not change.
        Type("300,100", "300,1500")
        Click(Function(p) p.Button28)
        Assert.Equal(before, Listing())
    End Sub

    <Fact>
    Public Sub Swap_hot_and_cold_exchanges_a_short_two_line_segment_but_not_a_long_one()
        Start()
        Type("100,100", "130,100", "")
        Click(Function(p) p.Button10)
        Type("115,100")
        Click(Function(p) p.Button29)
        Assert.True(Ends("SolvoZa_SAN_HL_VOD", 100, 91, 130, 91))
        Assert.True(Ends("SolvoZa_SAN_TL_VOD", 100, 100, 130, 100))

        Type("100,500", "1000,500", "")
        Click(Function(p) p.Button10)
        Dim before = Listing()
        Type("500,500")
        Click(Function(p) p.Button29)
        ' The same pick on a 900-unit run leaves the drawing as it was.
        Assert.Equal(before, Listing())
    End Sub

    <Fact>
    Public Sub Label_pipes_labels_one_two_and_three_line_runs_in_a_window()
        Start()
        Run(Sub() Module1_WD.mypalleteWD.CheckBox2.Checked = False)
        Type("100,100", "1000,100", "")
        Click(Function(p) p.Button7)
        Type("100,1000", "1000,1000", "")
        Click(Function(p) p.Button10)
        Type("2000,1000", "3000,1000", "")
        Click(Function(p) p.Button11)
        Assert.Empty(Ents(Of DBText)())
        Type("50,50 4000,4000")
        Click(Function(p) p.Button30)
        ' Hot-layer labels come as diameter then length for each run: 900 units read as 9 m for
        ' the first two runs and 1000 as 10 m for the three-line run. The cold layer labels the
        ' two- and three-line runs, and the third layer only the three-line run.
        Assert.Equal({"d20", "L=9m", "d20", "L=9m", "d20", "L=10m"}, Ents(Of DBText)("SolvoZa_SAN_HL_VOD_TEKST").Select(Function(t) t.TextString))
        Assert.Equal({"d20", "d20"}, Ents(Of DBText)("SolvoZa_SAN_TL_VOD_TEKST").Select(Function(t) t.TextString))
        Assert.Equal({"d20"}, Ents(Of DBText)("SolvoZa_SAN_CIR_VOD_TEKST").Select(Function(t) t.TextString))

        ' A two-line pipe whose code is one character long: the error is shown and nothing is labelled.
        Start("kratka_sifra.dxf")
        Type("50,50 4000,4000")
        Click(Function(p) p.Button30)
        Assert.Single(MsgBoxes)
        Assert.Empty(Ents(Of DBText)())
    End Sub

    <Fact>
    Public Sub Move_objects_moves_the_selection_by_the_jig_vector_and_Esc_moves_nothing()
        Start()
        Type("100,100", "1000,100", "")
        Click(Function(p) p.Button7)
        Type("50,50 1100,150", "100,100", "300,400")
        Click(Function(p) p.Button31)
        ' The window 50,50 to 1100,150 takes the pipe. The base 100,100 and destination 300,400
        ' give a shift of (200, 300), so 100,100-1000,100 becomes 300,400-1200,400.
        Assert.True(Ends("SolvoZa_SAN_HL_VOD", 300, 400, 1200, 400))

        Type("50,350 1300,450", "esc")
        Click(Function(p) p.Button31)
        Type("50,350 1300,450", "300,400", "esc")
        Click(Function(p) p.Button31)
        ' An Esc at the selection stage, and later at the destination, each cancel the move, so
        ' the pipe stays where the first move put it.
        Assert.True(Ends("SolvoZa_SAN_HL_VOD", 300, 400, 1200, 400))
    End Sub

    <Fact>
    Public Sub Edit_diameter_writes_the_chosen_diameters_and_a_line_that_is_no_pipe_opens_nothing()
        Start("linija.dxf")
        Type("100,100", "1000,100", "")
        Click(Function(p) p.Button10)
        Dim shown As String = Nothing
        OnDialog(Sub(f)
                     Dim c = CType(f, Form_cijev)
                     ' Records the dialog's state as it opens, then picks RadioButton4 and
                     ' RadioButton21 and confirms. After that the fourth xdata value reads 32 on
                     ' the hot pipe and 40 on the cold one.
                     shown = c.GroupBox1.Enabled & "|" & c.RadioButton2.Checked & "|" & c.GroupBox3.Enabled & "|" & c.RadioButton18.Checked
                     c.RadioButton4.Checked = True
                     c.RadioButton21.Checked = True
                     c.Button1.PerformClick()
                 End Sub)
        Type("500,100")
        Click(Function(p) p.Button32)
        Assert.Equal("True|True|True|True", shown)
        Assert.Equal("32", XD(Ents(Of Line)("SolvoZa_SAN_HL_VOD").Single(), "SolvoZa")(3))
        Assert.Equal("40", XD(Ents(Of Line)("SolvoZa_SAN_TL_VOD").Single(), "SolvoZa")(3))

        Dim before = Listing()
        shown = Nothing
        OnDialog(Sub(f)
                     shown = f.Name
                     f.Close()
                 End Sub)
        Type("500,500")
        Click(Function(p) p.Button32)
        Assert.Null(shown)
        ' 500,500 is on none of the pipes drawn here. The null record and the unchanged listing
        ' show that no dialog opened and nothing was written.
        Assert.Equal(before, Listing())

        ' A three-line pipe whose two other lines were erased still opens on its own diameter.
        Type("100,1000", "1000,1000", "")
        Click(Function(p) p.Button11)
        ' Erases the cold and third-layer lines in one transaction on the UI thread, leaving only
        ' the hot line to pick.
        Run(Sub()
                Using tr = Db.TransactionManager.StartTransaction()
                    For Each l In Ents(Of Line)("SolvoZa_SAN_TL_VOD").Concat(Ents(Of Line)("SolvoZa_SAN_CIR_VOD"))
                        tr.GetObject(l.ObjectId, OpenMode.ForWrite).Erase()
                    Next
                    tr.Commit()
                End Using
            End Sub)
        OnDialog(Sub(f)
                     Dim c = CType(f, Form_cijev)
                     shown = c.GroupBox1.Enabled & "|" & c.RadioButton2.Checked
                     f.Close()
                 End Sub)
        Type("500,1000")
        Click(Function(p) p.Button32)
        Assert.Equal("True|True", shown)
    End Sub
End Class
