Imports Autodesk.AutoCAD.DatabaseServices
Imports SolvoZa

''' <summary>
''' Every test class joins the CAD collection, which has parallelization turned off, so no two tests
''' share the UI thread, the typed-answer queue or the active drawing at the same time.
''' </summary>
<Collection("CAD")>
Public Class DrawingTests
    ''' <summary>
    ''' Returns the lines on one layer in model-space order, which the assertions read as drawing
    ''' order.
    ''' </summary>
    Private Shared Function Pipes(layer As String) As List(Of Line)
        Return Ents(Of Line)(layer)
    End Function

    <Fact>
    Public Sub One_line_run_draws_pipes_with_their_xdata_and_length_labels()
        Start()
        Run(Sub() Module1_WD.mypalleteWD.CheckBox2.Checked = True)
        ' Three points and an empty answer end the prompt, which gives two segments. CheckBox2 is
        ' ticked above; with it cleared, as in the labelling test, runs are drawn without text.
        Type("0,0", "1000,0", "1000,500", "")
        Click(Function(p) p.Button7)
        Dim l = Pipes("SolvoZa_SAN_HL_VOD")
        Assert.Equal(2, l.Count)
        Dim x = XD(l(0), "SolvoZa")
        ' XD drops the application name, so x(3) is the diameter slot and x(4) the kind of run.
        ' x(0) names a further application whose xdata the line must also carry.
        Assert.Equal({"20", "JEDNA_LINIJA"}, {x(3), x(4)})
        Assert.NotNull(XD(l(0), "SolvoZa_CIJEV"))
        Assert.NotNull(XD(l(0), x(0)))
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(1000, 500, 0), l(1).EndPoint)
        ' The 1000-unit and 500-unit segments are labelled 10 m and 5 m, one label per pipe in
        ' drawing order.
        Assert.Equal({"L=10m", "L=5m"}, Ents(Of DBText)("SolvoZa_SAN_HL_VOD_TEKST").Select(Function(t) t.TextString))
    End Sub

    <Fact>
    Public Sub Snapped_runs_at_a_steep_palette_angle_keep_the_cursor_X_or_Y_in_every_snap_direction()
        ' Snap at 80 degrees: a cursor at 5.7 degrees snaps to 350 (the fourth direction, past the
        ' full turn) keeping its X, one at 84.3 degrees snaps to 80 keeping its Y.
        Try
            ' Start gives each of the one-, two- and three-line tools a fresh drawing, so every
            ' pass expects exactly two hot-layer pipes.
            For Each tool In New Func(Of Control1_Nivo, Windows.Forms.Button)() {Function(p) p.Button7, Function(p) p.Button10, Function(p) p.Button11}
                Start()
                Run(Sub()
                        Module1_WD.mypalleteWD.CheckBox1.Checked = True
                        Module1_WD.mypalleteWD.NumericUpDown1.Value = 80
                    End Sub)
                Type("0,0", "1000,100", "")
                Click(tool)
                Type("0,0", "100,1000", "")
                Click(tool)
                Dim l = Pipes("SolvoZa_SAN_HL_VOD")
                Assert.Equal(2, l.Count)
                ' tan 10 degrees is 0.17633, so keeping X = 1000 on the 350-degree line gives Y =
                ' -176.33. For the second run, keeping Y = 1000 on the 80-degree line gives X =
                ' 1000 / tan 80 = 176.33.
                Assert.Equal({1000, -176.33}, {Math.Round(l(0).EndPoint.X, 2), Math.Round(l(0).EndPoint.Y, 2)})
                Assert.Equal({176.33, 1000}, {Math.Round(l(1).EndPoint.X, 2), Math.Round(l(1).EndPoint.Y, 2)})
            Next
        Finally
            ' The palette is reset in Finally so that a failed pass does not leave snapping at 80
            ' degrees for later tests.
            Run(Sub()
                    Module1_WD.mypalleteWD.CheckBox1.Checked = False
                    Module1_WD.mypalleteWD.NumericUpDown1.Value = 0
                End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub Two_and_three_line_runs_draw_parallel_lines_and_close_their_corners()
        Start()
        Type("0,0", "1000,0", "1000,500", "")
        Click(Function(p) p.Button10)
        Assert.Equal(2, Pipes("SolvoZa_SAN_HL_VOD").Count)
        ' The hot-layer run lies on the typed points and starts at the first one.
        Assert.Equal(Autodesk.AutoCAD.Geometry.Point3d.Origin, Pipes("SolvoZa_SAN_HL_VOD")(0).StartPoint)
        Dim tl = Pipes("SolvoZa_SAN_TL_VOD")
        Assert.Equal(2, tl.Count)
        Assert.Equal("DVIJE_LINIJE", XD(tl(0), "SolvoZa")(4))
        ' The corner is closed: the first line ends exactly where the second one starts.
        Assert.True(tl(0).EndPoint.IsEqualTo(tl(1).StartPoint))

        Start()
        Type("0,0", "1000,0", "1000,500", "")
        Click(Function(p) p.Button11)
        Assert.Equal(Autodesk.AutoCAD.Geometry.Point3d.Origin, Pipes("SolvoZa_SAN_HL_VOD")(0).StartPoint)
        For Each layer In {"SolvoZa_SAN_HL_VOD", "SolvoZa_SAN_CIR_VOD", "SolvoZa_SAN_TL_VOD"}
            Dim l = Pipes(layer)
            Assert.Equal(2, l.Count)
            Assert.Equal("TRI_LINIJE", XD(l(0), "SolvoZa")(4))
            Assert.True(l(0).EndPoint.IsEqualTo(l(1).StartPoint), layer)
        Next
    End Sub

    <Fact>
    Public Sub A_fitting_symbol_is_placed_on_a_run_and_insertBlock_places_its_symbol()
        Start()
        Click(Function(p) p.Button15)
        Type("0,0", "1000,0", "")
        Click(Function(p) p.Button7)
        Assert.Single(Pipes("SolvoZa_SAN_HL_VOD"))
        Assert.NotEmpty(Ents(Of Entity)("SolvoZa_SIMBOLI"))

        Start()
        Type("300,300", "")
        Click(Function(p) p.Button12)
        Dim c = Ents(Of Circle)("SolvoZa_SIMBOLI")
        Assert.NotEmpty(c)
        ' Only one point is typed before the empty answer, and every circle of the symbol is
        ' centred on it.
        Assert.True(c.All(Function(x) x.Center.IsEqualTo(New Autodesk.AutoCAD.Geometry.Point3d(300, 300, 0))))
    End Sub

    <Fact>
    Public Sub Esc_at_the_first_point_adds_nothing()
        Start()
        Type("esc")
        Click(Function(p) p.Button7)
        ' An Esc at the first prompt cancels the tool, so model space holds no entity of any kind.
        Assert.Empty(Ents(Of Entity)())
    End Sub
End Class
