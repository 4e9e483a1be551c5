Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports SolvoZa

<Collection("CAD")>
Public Class ThreeDAndCalculationTests
    Private Shared ReadOnly Property Palette As Control1_Nivo
        Get
            Return Module1_WD.mypalleteWD
        End Get
    End Property

    ''' <summary>A one-line run with a joint at 1100,100, then a 3D tool over a window of it.</summary>
    Private Shared Function Solids(tool As Func(Of Control1_Nivo, Windows.Forms.Button)) As List(Of Solid3d)
        Type("50,50 2000,2000")
        Click(tool)
        Return Ents(Of Solid3d)("SolvoZa_SAN_HL_VOD")
    End Function

    Private Shared Sub Kinds(hv As Boolean, cv As Boolean, lower As Boolean, Optional hvSpeed As Decimal = 1D)
        Run(Sub()
                Palette.CheckBox8.Checked = hv : Palette.CheckBox9.Checked = False : Palette.CheckBox10.Checked = cv
                Palette.CheckBox11.Checked = lower : Palette.NumericUpDown2.Value = hvSpeed
            End Sub)
    End Sub

    ''' <summary>The bill of materials over the whole drawing: its rows, then the table dialog handed to the action.</summary>
    Private Shared Function Bill(san As Boolean, Optional table As Action(Of Form11) = Nothing) As String()
        Dim rows As String() = Nothing
        OnDialog(Sub(f)
                     Dim b = CType(f, Form_brojac1)
                     b.RadioButton1.Checked = True
                     b.RadioButton3.Checked = san : b.RadioButton4.Checked = False : b.RadioButton5.Checked = False
                     If san Then Type("50,50 2000,2000")
                     If san Then OnDialog(Sub(g)
                                              Dim t = CType(g, Form11)
                                              rows = t.DataGridView1.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
                                                  Select(Function(r) Convert.ToString(r.Cells(0).Value) & " | " & Convert.ToString(r.Cells(1).Value)).ToArray()
                                              If table Is Nothing Then t.Close() Else table(t)
                                          End Sub)
                     b.Button2.PerformClick()
                     If Not san Then b.Button1.PerformClick()
                 End Sub)
        Click(Function(p) p.Button40)
        Return rows
    End Function

    <Fact>
    Public Sub Pipes_become_solids_of_their_radius_and_a_second_run_replaces_them()
        Start()
        Type("100,100", "1100,100", "1100,600", "")
        Click(Function(p) p.Button7)
        Dim pipes = Ents(Of Line)("SolvoZa_SAN_HL_VOD")
        Solids(Function(p) p.Button36)
        Dim s = Solids(Function(p) p.Button36)
        Assert.Equal(2, s.Count)
        For i = 0 To 1
            ' Diameter 20 → radius 20 × 0.05 = 1: the volume of a swept circle is π r² × length.
            Assert.Equal(1.0, Math.Sqrt(s(i).MassProperties.Volume / Math.PI / pipes(i).StartPoint.DistanceTo(pipes(i).EndPoint)), 3)
            Assert.Equal(XD(pipes(i), "SolvoZa"), XD(s(i), "WDObjekt3D"))
        Next
        Assert.Empty(Ents(Of Circle)())
        Assert.Equal(2, Ents(Of Line)().Count)

        ' A pipe, then a line that has only SolvoZa_CIJEV: the line is left out, the pipe still becomes a solid.
        Start("cijev_bez_xdata.dxf")
        Assert.Single(Solids(Function(p) p.Button36))
        Assert.Equal(2, Ents(Of Line)().Count)
    End Sub

    <Fact>
    Public Sub Pipes_with_bends_get_a_bend_at_the_joint_and_a_line_without_SolvoZa_xdata_is_left_out()
        Start()
        Type("100,100", "1100,100", "1100,600", "")
        Click(Function(p) p.Button7)
        Solids(Function(p) p.Button37)
        Dim s = Solids(Function(p) p.Button37)
        Assert.Equal(3, s.Count)
        Assert.All(s, Sub(x) Assert.Equal("20", XD(x, "WDObjekt3D")(3)))
        Assert.Single(s, Function(x) x.MassProperties.Centroid.DistanceTo(New Point3d(1100, 100, 0)) < 5)

        ' A pipe, then a line that has only SolvoZa_CIJEV: the line is left out, the pipe still becomes a solid.
        Start("cijev_bez_xdata.dxf")
        Assert.Single(Solids(Function(p) p.Button37))
        Assert.Equal(3, Ents(Of Entity)().Count)
    End Sub

    <Fact>
    Public Sub Flow_calculation_labels_the_summed_flow_and_its_table_is_drawn_from_the_label()
        Start("sanitarije.dxf")
        Kinds(True, False, False)
        Type("50,250 350,350", "500,500")
        Click(Function(p) p.Button38)
        Dim label = Ents(Of BlockReference)("SolvoZa_PRORACUN").Single()
        Assert.Equal(New Point3d(500, 500, 0), label.Position)
        ' WC 0,25 + UMIVAONIK 0,5 + TUS 1 l/s → d32 at 1 m/s.
        Assert.Equal({"0,331", "d32", "WC;UMIVAONIK;TUS", "0,25;0,5;1", "1,75", "1,00", "32"}, XD(label, "WDproracun").Take(7))

        Dim before = Ents(Of Entity)().Count
        Type(Ents(Of BlockReference)("SolvoZa_SANITARIJE").Select(Function(b) "#" & b.Handle.ToString()).First(), "2000,2000")
        Click(Function(p) p.Button39)
        Assert.Equal(before, Ents(Of Entity)().Count)

        Type("#" & label.Handle.ToString(), "2000,2000")
        Click(Function(p) p.Button39)
        Dim texts = Ents(Of DBText)("0").Select(Function(t) t.TextString).ToList()
        Assert.Subset(New HashSet(Of String)(texts), New HashSet(Of String) From {"WC SKOLJKA", "UMIVAONIK", "TUS", "1,75", "0,331 l/s", "d32"})
        Assert.Contains(Ents(Of Line)("0"), Function(l) l.StartPoint.IsEqualTo(New Point3d(2000, 2000, 0)))

        ' At 0,14 m/s the same fixtures need d75; the table's velocity takes its 61,4 mm bore.
        Start("sanitarije.dxf")
        Kinds(True, False, False, 0.14D)
        Type("50,250 350,350", "500,500")
        Click(Function(p) p.Button38)
        label = Ents(Of BlockReference)("SolvoZa_PRORACUN").Single()
        Assert.Equal("d75", XD(label, "WDproracun")(1))
        Type("#" & label.Handle.ToString(), "2000,2000")
        Click(Function(p) p.Button39)
        Assert.Contains("0,112 m/s", Ents(Of DBText)("0").Select(Function(t) t.TextString))
    End Sub

    <Fact>
    Public Sub Flow_calculation_one_size_lower_and_with_no_kind_checked()
        Start("sanitarije.dxf")
        ' Cv counts UMIVAONIK and TUS: 1,5 l/s gives d25 at 1 m/s, one size lower d20.
        Kinds(False, True, True)
        Type("50,250 350,350", "500,500")
        Click(Function(p) p.Button38)
        Assert.Equal({"0,306", "d20"}, XD(Ents(Of BlockReference)("SolvoZa_PRORACUN").Single(), "WDproracun").Take(2))

        Start("sanitarije.dxf")
        Kinds(False, False, False)
        Type("50,250 350,350", "500,500")
        Click(Function(p) p.Button38)
        Assert.Empty(Ents(Of Entity)("SolvoZa_PRORACUN"))

        ' A cancelled selection draws no label either.
        Kinds(True, False, False)
        Type("esc", "500,500")
        Click(Function(p) p.Button38)
        Assert.Empty(Ents(Of Entity)("SolvoZa_PRORACUN"))
    End Sub

    <Fact>
    Public Sub Bill_of_materials_counts_pipes_fittings_valve_and_fixtures_and_needs_a_water_kind()
        Start("sanitarije.dxf")
        ' Fixtures and a valve with no pipe still make a table.
        Assert.Equal({"VENTIL d25 | 1", "WC | 1", "TUS | 1", "UMIVAONIK | 1"}, Bill(True))
        Type("100,100", "1100,100", "1100,600", "")
        Click(Function(p) p.Button10)
        ' Hot and cold lines 15 m each, a bend at each corner; their free ends book nothing.
        Assert.Equal({"CIJEV d20 | 30", "LUK d20 | 2", "VENTIL d25 | 1", "WC | 1", "TUS | 1", "UMIVAONIK | 1"}, Bill(True))

        Assert.Null(Bill(False))
        Assert.Equal({"Odaberite vrstu vodovoda!"}, MsgBoxes)

        ' Two d32 pipes and a d20 one meet: a d32 tee with one reducer 32/20, none from 32 to 32.
        Start("t_komad.dxf")
        Assert.Equal({"CIJEV d32 | 18", "CIJEV d20 | 5", "T komad d32 | 1", "Redukcija d32/20 | 1"}, Bill(True))

        ' A branch that starts on the middle of a pipe is a tee.
        Start()
        Type("100,100", "1100,100", "")
        Click(Function(p) p.Button7)
        Type("600,100", "600,600", "")
        Click(Function(p) p.Button7)
        Assert.Equal({"CIJEV d20 | 15", "T komad d20 | 1"}, Bill(True))
    End Sub

    <Fact>
    Public Sub Bill_of_materials_is_written_into_the_drawing_at_the_picked_corner()
        Start("sanitarije.dxf")
        Type("100,100", "1100,100", "")
        Click(Function(p) p.Button7)
        Dim before = Ents(Of Entity)().Count
        Bill(True, Sub(t)
                       Type("esc")
                       t.Button2.PerformClick()
                   End Sub)
        Assert.Equal(before, Ents(Of Entity)().Count)

        Dim rows = Bill(True, Sub(t)
                                  Type("3000,3000")
                                  t.Button2.PerformClick()
                              End Sub)
        Assert.Equal({"NAZIV OBJEKTA", "DULJINA [m]/KOMADA"}.Concat(rows.SelectMany(Function(r) r.Split({" | "}, StringSplitOptions.None))),
                     Ents(Of DBText)("0").Select(Function(t) t.TextString))
        Assert.Contains(Ents(Of Line)("0"), Function(l) l.StartPoint.IsEqualTo(New Point3d(3000, 3000, 0)))

        ' A row whose count cell the user left empty is drawn with an empty cell.
        Dim texts = Ents(Of DBText)("0").Count
        Bill(True, Sub(t)
                       t.DataGridView1.Rows(0).Cells(1).Value = Nothing
                       Type("5000,5000")
                       t.Button2.PerformClick()
                   End Sub)
        Assert.Equal({"NAZIV OBJEKTA", "DULJINA [m]/KOMADA", rows(0).Split({" | "}, StringSplitOptions.None)(0), ""},
                     Ents(Of DBText)("0").Skip(texts).Take(4).Select(Function(t) t.TextString))
    End Sub
End Class
