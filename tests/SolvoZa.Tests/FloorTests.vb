Imports Autodesk.AutoCAD.DatabaseServices
Imports SolvoZa
Imports Cad = Autodesk.AutoCAD.ApplicationServices.Application

<Collection("CAD")>
Public Class FloorTests
    Private Shared ReadOnly Property Palette As Control1_Nivo
        Get
            Return Module1_WD.mypalleteWD
        End Get
    End Property

    ''' <summary>The floor circle's first eight lists (names, heights, boundary, fixed point).</summary>
    Private Shared Function Lists() As String()
        ' The single floor circle keeps one semicolon-separated list per field, with one entry per
        ' floor in row order.
        Return XD(Ents(Of Circle)("SolvoZa_INFO").Single(), "SolvoZa_INFO").Take(8).ToArray()
    End Function

    Private Shared Sub Pick(row As Integer)
        Run(Sub() Palette.ListView1.Items(row).Selected = True)
    End Sub

    ''' <summary>Fills the floor dialog as a user does and confirms it.</summary>
    Private Shared Sub Fill(name As String, corner1 As String, corner2 As String, fixedPoint As String)
        ' Runs in a single UI-thread call, and each answer is queued just before the button that
        ' reads it: Button1 takes the two corners and Button4 the fixed point, then Button3
        ' confirms.
        Run(Sub()
                Dim f = Module1_WD.frm_nivo
                f.TextBox1.Text = name
                f.NumericUpDown1.Value = 3.2D
                Type(corner1, corner2)
                f.Button1.PerformClick()
                Type(fixedPoint)
                f.Button4.PerformClick()
                f.Button3.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub Add_floor_appends_a_row_and_an_entry_to_every_list()
        Start("dvije_etaze.dxf")
        Click(Function(p) p.Button1)
        Fill("K2", "0,2000", "500,2500", "10,2010")
        ' Under the harness's hr-HR culture the new height 3.2 shows as 3,2, beside the file's
        ' 2,70 and 3,00.
        Assert.Equal({"  0 | P | 2,70", "  1 | K1 | 3,00", "  2 | K2 | 3,2"}, Rows())
        ' The corners 0,2000 and 500,2500 and the fixed point 10,2010 become K2's entries 0, 2000,
        ' 500, 2500, 10 and 2010 in lists three to eight.
        Assert.Equal({"P;K1;K2", "2,70;3,00;3,2", "0;0;0", "0;1000;2000", "500;500;500", "500;1500;2500", "10;10;10", "10;1010;2010"}, Lists())
    End Sub

    <Fact>
    Public Sub Add_floor_refuses_an_empty_name_Nivo0_and_a_fixed_point_outside()
        Start("dvije_etaze.dxf")
        Click(Function(p) p.Button1)
        Fill("", "100,2000", "500,2500", "10,2010")
        Fill("Nivo0", "100,2000", "500,2500", "200,2100")
        ' This boundary starts at x = 100, so the fixed point 10,2010 is outside it. The point
        ' 200,2100 used above is inside, which leaves only the name Nivo0 to be refused.
        Fill("K2", "100,2000", "500,2500", "10,2010")
        Assert.Equal({"Upisite naziv etaze!", "Etazu nesmijete nazvati Nivo0!", "Fiksna tocka mora se nalaziti unutar granice obuhvata!"}, MsgBoxes)
        ' A corner that is not a number: the error is shown and nothing is added.
        Run(Sub()
                Module1_WD.frm_nivo.TextBox2.Text = "a"
                Module1_WD.frm_nivo.TextBox8.Text = "200"
                Module1_WD.frm_nivo.Button3.PerformClick()
            End Sub)
        ' Confirming with the corner "a" adds a fourth message, while the rows and the name list
        ' stay as loaded.
        Assert.Equal(4, MsgBoxes.Count)
        Assert.Equal(2, Rows().Count)
        Assert.Equal("P;K1", Lists()(0))
    End Sub

    <Fact>
    Public Sub Edit_floor_opens_with_the_row_and_saves_its_index()
        Start("dvije_etaze.dxf")
        Pick(1)
        Dim shown As String = Nothing
        OnDialog(Sub(f)
                     Dim n = CType(f, Form1_Nivo)
                     shown = n.TextBox1.Text & "|" & n.NumericUpDown1.Value & "|" & n.TextBox9.Text
                     n.TextBox1.Text = "K1b"
                     n.Button3.PerformClick()
                 End Sub)
        Click(Function(p) p.Button2)
        ' The dialog opens on K1's row with its name, the height 3,00 and 1010, which is K1's
        ' fixed-point Y in the lists.
        Assert.Equal("K1|3,00|1010", shown)
        Assert.Equal("* 1 | K1b | 3,00", Rows()(1))
        Assert.Equal("P;K1b", Lists()(0))
    End Sub

    <Fact>
    Public Sub Floor_up_and_down_swap_rows_and_lists_and_need_a_selection()
        Start("dvije_etaze.dxf")
        Pick(1)
        Click(Function(p) p.Button3)
        Assert.Equal({"* 0 | K1 | 3,00", "  1 | P | 2,70"}, Rows())
        ' Moving K1 up swaps its entry with P's in all eight lists, and the selection follows it
        ' to row 0.
        Assert.Equal({"K1;P", "3,00;2,70", "0;0", "1000;0", "500;500", "1500;500", "10;10", "1010;10"}, Lists())
        Pick(0)
        Click(Function(p) p.Button3)
        ' K1 is already the top row, so a second move up changes nothing.
        Assert.Equal("K1;P", Lists()(0))
        Click(Function(p) p.Button4)
        Assert.Equal("P;K1", Lists()(0))
        Run(Sub() Palette.ListView1.SelectedItems.Clear())
        Click(Function(p) p.Button4)
        Assert.Equal({"Označite etazu u izborniku prije pritiska na alat!"}, MsgBoxes)
    End Sub

    <Fact>
    Public Sub Delete_floor_removes_its_row_and_entries_but_not_the_last_floor()
        Start("dvije_etaze.dxf")
        Pick(0)
        Click(Function(p) p.Button5)
        ' The selection marker is blanked before comparing, so only the remaining row and its
        ' index are checked.
        Assert.Equal({"  0 | K1 | 3,00"}, Rows().Select(Function(r) r.Replace("* ", "  ")))
        Assert.Equal({"K1", "3,00", "0", "1000", "500", "1500", "10", "1010"}, Lists())
        Pick(0)
        Click(Function(p) p.Button5)
        ' Deleting the only remaining floor is refused: one row and the name K1 remain.
        Assert.Single(Rows())
        Assert.Equal("K1", Lists()(0))
    End Sub

    <Fact>
    Public Sub Switching_drawings_refills_the_floor_list()
        Start("dvije_etaze.dxf")
        Dim first = Cad.DocumentManager.MdiActiveDocument
        Run(Sub() Cad.DocumentManager.Open(IO.Path.Combine(Data, "jedna_etaza.dxf")))
        ' Opening jedna_etaza.dxf makes it the active drawing, and the palette lists its single
        ' floor. Making the first drawing active again brings back its two rows.
        Assert.Equal({"  0 | S | 2,50"}, Rows())
        Run(Sub() Cad.DocumentManager.MdiActiveDocument = first)
        Assert.Equal(2, Rows().Count)
    End Sub
End Class
