' Draws a two-column table into the active drawing's model space from the rows of DataGridView1.
' Button2 hides the form and asks the user for the table's top-left corner. Inside one transaction
' it then adds a header box with two captions, then one row box per grid row holding the first two
' cell values centred in their columns. Every position is chained from the picked corner through
' PolarPoint calls whose distances are multiples of d, and each line or text is appended to model
' space and registered with the transaction before the single commit. Button1 closes the form
' without drawing anything.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Runtime
Imports Bricscad.Windows
Imports System

Imports Teigha.DatabaseServices

Public Class Form11
    ''' <summary>
    ''' Closes the form without touching the drawing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Works on whichever document is active when the button is pressed; its Database receives
        ' every entity created below.
        Dim bricscadApp As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Teigha.DatabaseServices.Database = bricscadApp.Database
        ' d is the base size unit, so with 100 the steps are 4*d = 400 per column, 2*d = 200 for
        ' the header height and first-column centre, 1*d = 100 per data row, and text heights
        ' 0.25*d = 25 and 0.2*d = 20.
        Dim d As Integer = 100
        Dim lwr As Teigha.DatabaseServices.Line
        Dim txt As Teigha.DatabaseServices.DBText
        Dim din_pt2_t_punktovi, din_pt3_t_punktovi, din_pt4_t_punktovi, din_pt5_t_punktovi, din_pt6_t_punktovi, din_pt7_t_punktovi As Teigha.Geometry.Point3d
        Dim din_pt2_druga_t_punktovi, din_pt3_druga_t_punktovi, din_pt4_druga_t_punktovi, din_pt5_druga_t_punktovi, din_pt6_druga_t_punktovi, din_pt7_druga_t_punktovi, din_pt8_druga_t_punktovi As Teigha.Geometry.Point3d
        Dim din_pt2_treca_t_punktovi, din_pt3_treca_t_punktovi, din_pt4_treca_t_punktovi, din_pt5_treca_t_punktovi, din_pt6_treca_t_punktovi, din_pt7_treca_t_punktovi, din_pt8_treca_t_punktovi As Teigha.Geometry.Point3d
        ' The form is hidden before the point prompt so the user can pick in the drawing window;
        ' it is closed at the end.
        Me.Hide() ''higida prozor
        Using tr As Teigha.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            ' Model space is opened for write because every line and text below is appended to it;
            ' the block table itself is only read.
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead) : Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' The picked point's Z is dropped, so the whole table lies at Z = 0. On Cancel the
            ' transaction is disposed without a commit and the sub ends, so nothing is added.
            Dim pntz4 As New PromptPointOptions("") : pntz4.Message = vbLf & "Oznacite gornju lijevu tocku tablice (ili pritisnite ESC za izlaz): " : Dim pntz4r As PromptPointResult = bricscadApp.Editor.GetPoint(pntz4) : Dim gor_lij_tocka As Teigha.Geometry.Point3d = pntz4r.Value : Dim gor_lij_tockaz0 As New Teigha.Geometry.Point3d(gor_lij_tocka.X, gor_lij_tocka.Y, 0) : If pntz4r.Status = PromptStatus.Cancel Then tr.Dispose() : Exit Sub
            ' Each entity follows the same order: take the database defaults, append it to model
            ' space, then pass it to AddNewlyCreatedDBObject so the transaction owns it and
            ' commits it with the rest; the entity must be in the database before the transaction
            ' can take it.
            din_pt2_t_punktovi = PolarPoint(gor_lij_tockaz0, 0, 4 * d) : lwr = New Teigha.DatabaseServices.Line(gor_lij_tockaz0, din_pt2_t_punktovi) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
            din_pt3_t_punktovi = PolarPoint(din_pt2_t_punktovi, 0, 4 * d) : lwr = New Teigha.DatabaseServices.Line(din_pt2_t_punktovi, din_pt3_t_punktovi) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
            din_pt4_t_punktovi = PolarPoint(din_pt3_t_punktovi, 0, 4 * d)
            din_pt5_t_punktovi = PolarPoint(din_pt4_t_punktovi, 0, 4 * d)
            din_pt6_t_punktovi = PolarPoint(din_pt5_t_punktovi, 0, 4 * d)
            din_pt7_t_punktovi = PolarPoint(din_pt6_t_punktovi, 0, 4 * d)

            ' Three header edges of length 2*d at the angle 4.71238898 run from the corner, from
            ' din_pt2_t_punktovi and from din_pt3_t_punktovi, giving the two outer sides and the
            ' column divider of the header.
            din_pt2_druga_t_punktovi = PolarPoint(gor_lij_tockaz0, 4.71238898, 2 * d) : lwr = New Teigha.DatabaseServices.Line(gor_lij_tockaz0, din_pt2_druga_t_punktovi) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
            din_pt3_druga_t_punktovi = PolarPoint(din_pt2_t_punktovi, 4.71238898, 2 * d) : lwr = New Teigha.DatabaseServices.Line(din_pt2_t_punktovi, din_pt3_druga_t_punktovi) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
            din_pt4_druga_t_punktovi = PolarPoint(din_pt3_t_punktovi, 4.71238898, 2 * d) : lwr = New Teigha.DatabaseServices.Line(din_pt3_t_punktovi, din_pt4_druga_t_punktovi) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
            din_pt5_druga_t_punktovi = PolarPoint(din_pt4_t_punktovi, 4.71238898, 2 * d)
            din_pt6_druga_t_punktovi = PolarPoint(din_pt5_t_punktovi, 4.71238898, 2 * d)
            din_pt7_druga_t_punktovi = PolarPoint(din_pt6_t_punktovi, 4.71238898, 2 * d)
            din_pt8_druga_t_punktovi = PolarPoint(din_pt7_t_punktovi, 4.71238898, 2 * d)

            ' These two lines join the far ends of the three header edges, closing the header box.
            lwr = New Teigha.DatabaseServices.Line(din_pt2_druga_t_punktovi, din_pt3_druga_t_punktovi) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
            lwr = New Teigha.DatabaseServices.Line(din_pt3_druga_t_punktovi, din_pt4_druga_t_punktovi) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)

            ' Caption anchors lie 1*d along angle 4.71238898, half of the 2*d header height, then
            ' 2*d along angle 0 for the first column's centre and a further 4*d for the second;
            ' with d = 100 they sit 200 and 600 units along angle 0 from the corner.
            din_pt2_treca_t_punktovi = PolarPoint(gor_lij_tockaz0, 4.71238898, 1 * d)
            din_pt3_treca_t_punktovi = PolarPoint(din_pt2_treca_t_punktovi, 0, 2 * d)
            din_pt4_treca_t_punktovi = PolarPoint(din_pt3_treca_t_punktovi, 0, 4 * d)
            din_pt5_treca_t_punktovi = PolarPoint(din_pt4_treca_t_punktovi, 0, 4 * d)
            din_pt6_treca_t_punktovi = PolarPoint(din_pt5_treca_t_punktovi, 0, 4 * d)
            din_pt7_treca_t_punktovi = PolarPoint(din_pt6_treca_t_punktovi, 0, 4 * d)
            din_pt8_treca_t_punktovi = PolarPoint(din_pt7_treca_t_punktovi, 0, 4 * d)

            ' Centre/middle alignment places the caption's centre on AlignmentPoint, so it stays
            ' centred in its cell whatever its length.
            txt = New Teigha.DatabaseServices.DBText : txt.SetDatabaseDefaults(db) : txt.HorizontalMode = TextHorizontalMode.TextCenter : txt.VerticalMode = TextVerticalMode.TextVerticalMid : txt.AlignmentPoint = din_pt3_treca_t_punktovi : txt.Rotation = 0 : txt.Height = 0.25 * d : txt.WidthFactor = 0.8 : txt.TextString = "NAZIV OBJEKTA" : btr.AppendEntity(txt) : tr.AddNewlyCreatedDBObject(txt, True)
            txt = New Teigha.DatabaseServices.DBText : txt.SetDatabaseDefaults(db) : txt.HorizontalMode = TextHorizontalMode.TextCenter : txt.VerticalMode = TextVerticalMode.TextVerticalMid : txt.AlignmentPoint = din_pt4_treca_t_punktovi : txt.Rotation = 0 : txt.Height = 0.25 * d : txt.WidthFactor = 0.8 : txt.TextString = "DULJINA [m]/KOMADA" : btr.AppendEntity(txt) : tr.AddNewlyCreatedDBObject(txt, True)

            ' The row loop starts from the far corners of the header boxes (the druga points) and
            ' moves the row points on by one row each pass.
            Dim din_pt1_t_pravokutnika, din_pt2_t_pravokutnika, din_pt3_t_pravokutnika, din_pt4_t_pravokutnika, din_pt5_t_pravokutnika, din_pt6_t_pravokutnika, din_pt7_t_pravokutnika As Teigha.Geometry.Point3d
            Dim din_pt1_nova_t_pravokutnika, din_pt2_nova_t_pravokutnika, din_pt3_nova_t_pravokutnika, din_pt4_nova_t_pravokutnika, din_pt5_nova_t_pravokutnika, din_pt6_nova_t_pravokutnika, din_pt7_nova_t_pravokutnika As Teigha.Geometry.Point3d
            Dim din_pt1_t_teksta, din_pt2_t_teksta, din_pt3_t_teksta As Teigha.Geometry.Point3d
            'za prvu kolonu
            din_pt1_t_pravokutnika = din_pt2_druga_t_punktovi : din_pt2_t_pravokutnika = din_pt3_druga_t_punktovi : din_pt3_t_pravokutnika = din_pt4_druga_t_punktovi : din_pt4_t_pravokutnika = din_pt5_druga_t_punktovi

            ' The bound RowCount - 2 gives RowCount - 1 passes, leaving out the last grid row,
            ' which is the blank new-row entry when the grid lets users add rows; with 0 or 1 rows
            ' no data row is drawn.
            For i As Integer = 0 To DataGridView1.RowCount - 2
                ' Every row point is stepped 1*d along angle 4.71238898 to get this row's closing
                ' boundary, so with d = 100 each row is 100 units deep.
                din_pt1_nova_t_pravokutnika = PolarPoint(din_pt1_t_pravokutnika, 4.71238898, 1 * d) : din_pt2_nova_t_pravokutnika = PolarPoint(din_pt2_t_pravokutnika, 4.71238898, 1 * d) : din_pt3_nova_t_pravokutnika = PolarPoint(din_pt3_t_pravokutnika, 4.71238898, 1 * d) : din_pt4_nova_t_pravokutnika = PolarPoint(din_pt4_t_pravokutnika, 4.71238898, 1 * d) : din_pt5_nova_t_pravokutnika = PolarPoint(din_pt5_t_pravokutnika, 4.71238898, 1 * d) : din_pt6_nova_t_pravokutnika = PolarPoint(din_pt6_t_pravokutnika, 4.71238898, 1 * d) : din_pt7_nova_t_pravokutnika = PolarPoint(din_pt7_t_pravokutnika, 4.71238898, 1 * d)

                ' Five lines per row: outer side, closing edge of column one, divider, closing
                ' edge of column two, other outer side; the opening edge is the previous row's
                ' closing edge or the header's.
                lwr = New Teigha.DatabaseServices.Line(din_pt1_t_pravokutnika, din_pt1_nova_t_pravokutnika) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
                lwr = New Teigha.DatabaseServices.Line(din_pt1_nova_t_pravokutnika, din_pt2_nova_t_pravokutnika) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
                lwr = New Teigha.DatabaseServices.Line(din_pt2_t_pravokutnika, din_pt2_nova_t_pravokutnika) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
                lwr = New Teigha.DatabaseServices.Line(din_pt2_nova_t_pravokutnika, din_pt3_nova_t_pravokutnika) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
                lwr = New Teigha.DatabaseServices.Line(din_pt3_t_pravokutnika, din_pt3_nova_t_pravokutnika) : lwr.SetDatabaseDefaults(db) : lwr.Visible = True : btr.AppendEntity(lwr) : tr.AddNewlyCreatedDBObject(lwr, True)
                ' Cell text anchors sit 0.5*d from the row's first corner, i.e. mid-row, then 2*d
                ' across for column one, matching the header caption centres.
                din_pt1_t_teksta = PolarPoint(din_pt1_t_pravokutnika, 4.71238898, 0.5 * d) : din_pt2_t_teksta = PolarPoint(din_pt1_t_teksta, 0, 2 * d)
                ' A cell left empty is drawn as empty text, so the rest of the table is still
                ' kept.
                txt = New Teigha.DatabaseServices.DBText : txt.SetDatabaseDefaults(db) : txt.HorizontalMode = TextHorizontalMode.TextCenter : txt.VerticalMode = TextVerticalMode.TextVerticalMid : txt.AlignmentPoint = din_pt2_t_teksta : txt.Rotation = 0 : txt.Height = 0.2 * d : txt.WidthFactor = 0.8 : txt.TextString = Convert.ToString(DataGridView1.Rows(i).Cells(0).Value) : btr.AppendEntity(txt) : tr.AddNewlyCreatedDBObject(txt, True)
                ' A further 4*d across reaches the second column's centre, where cell index 1 of
                ' the same grid row is written.
                din_pt3_t_teksta = PolarPoint(din_pt2_t_teksta, 0, 4 * d)
                txt = New Teigha.DatabaseServices.DBText : txt.SetDatabaseDefaults(db) : txt.HorizontalMode = TextHorizontalMode.TextCenter : txt.VerticalMode = TextVerticalMode.TextVerticalMid : txt.AlignmentPoint = din_pt3_t_teksta : txt.Rotation = 0 : txt.Height = 0.2 * d : txt.WidthFactor = 0.8 : txt.TextString = Convert.ToString(DataGridView1.Rows(i).Cells(1).Value) : btr.AppendEntity(txt) : tr.AddNewlyCreatedDBObject(txt, True)

                ' This row's closing points become the next row's opening points, so rows stack
                ' without gaps or overlaps.
                din_pt1_t_pravokutnika = din_pt1_nova_t_pravokutnika : din_pt2_t_pravokutnika = din_pt2_nova_t_pravokutnika : din_pt3_t_pravokutnika = din_pt3_nova_t_pravokutnika : din_pt4_t_pravokutnika = din_pt4_nova_t_pravokutnika : din_pt5_t_pravokutnika = din_pt5_nova_t_pravokutnika : din_pt6_t_pravokutnika = din_pt6_nova_t_pravokutnika : din_pt7_t_pravokutnika = din_pt7_nova_t_pravokutnika
            Next i
            ' All entities are committed together; an exception before this point leaves the Using
            ' block to dispose the transaction uncommitted, so nothing is added.
            tr.Commit()
            tr.Dispose()
        End Using
        ' The form, hidden before the prompt, is closed once the table is drawn.
        Me.Close()
    End Sub

    Private Sub Form11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
