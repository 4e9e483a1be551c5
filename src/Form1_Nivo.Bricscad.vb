' Collects a storey's name, height, a bounding rectangle and a fixed point from the dialog, checks
' them, and records them as a row of mypalleteWD.ListView1 and inside the XData of the hidden
' marker circle. Button3_Click does all the work in one of two branches chosen by Novi_nivo_int.
' Adding either replaces the single 'Nivo0' placeholder row and creates the marker, or appends a
' row and adds a ';'-separated entry to each field of every marker found. Editing replaces the
' entry at position ind_public, both in the palette rows and in every field. Both branches first
' convert the coordinate text to the current culture's decimal separator and check that the point
' lies strictly inside the rectangle, then lock the document and write inside one transaction.
' TextBox1_KeyPress limits what can be typed as a name, and Button2 hides the dialog without
' writing anything.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports System.Globalization 'za CultureInfo
Imports System.Management

''' <summary>
''' Dialog for adding a storey (Novi_nivo_int = 1) or editing one (Novi_nivo_int = 0). The storey
''' list is kept in two places that must stay in step: the rows of mypalleteWD.ListView1 and the
''' ';'-separated fields in the XData of the hidden SolvoZa_INFO circle.
''' </summary>
Public Class Form1_Nivo

    ''' <summary>
    ''' Button1 and Button4 are attached here with AddHandler, while Button2 and Button3 use Handles
    ''' clauses. Giving either of the first two a Handles clause as well would make its handler run
    ''' twice per click.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler Button1.Click, AddressOf Button1_Click
        AddHandler Button4.Click, AddressOf Button4_Click
    End Sub

    Private Sub Form1_Nivo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Hide keeps this form instance alive, so if the same instance is shown again it still
        ' holds what was entered. Nothing is written to the palette or the drawing on this path.
        Me.Hide() 'zatvara se "Dodaj nivo" form
    End Sub

    ''' <summary>
    ''' Filters typed characters for the storey name, where setting e.Handled to True drops the key.
    ''' Letters, digits and control keys such as Backspace pass, except the ten listed letters. Of
    ''' all other characters, only '_' passes. For example 'a', '7' and '_' are accepted, while 'č',
    ''' '-', a space and ';' are rejected. Pasted text does not go through this handler, and
    ''' Button3_Click checks the text for ';' again as it stands.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then

            ' These letters count as letters for Char.IsLetterOrDigit, so without this test they
            ' would be accepted. Other accented letters, such as 'é', are not listed and still
            ' pass.
            If e.KeyChar.ToString = "š" Or e.KeyChar.ToString = "đ" Or e.KeyChar.ToString = "č" Or e.KeyChar.ToString = "ć" Or e.KeyChar.ToString = "ž" Or e.KeyChar.ToString = "Š" Or e.KeyChar.ToString = "Đ" Or e.KeyChar.ToString = "Č" Or e.KeyChar.ToString = "Ć" Or e.KeyChar.ToString = "Ž" Then
                e.Handled = True
            Else
                e.Handled = False
            End If

        Else
            ' Reached by punctuation, spaces and symbols, of which only the underscore is
            ' accepted. This also keeps ';', the separator inside the XData fields, out of typed
            ' names.
            If e.KeyChar.ToString = "_" Then
                e.Handled = False
            Else
                e.Handled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Both branches repeat the same validation and parsing, and differ only in how they change the
    ''' palette rows and the marker XData. Novi_nivo_int is tested in two separate If blocks, so a
    ''' value other than 0 or 1 runs neither block and the dialog just hides. Any check that fails
    ''' shows a message and exits with the dialog still open.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click

        ' With this in place, a statement that throws jumps to Greska at the end of the method,
        ' which shows the error, reads the palette list again from the marker XData and leaves the
        ' dialog open. For example, a coordinate text that CDbl cannot read stops the click before
        ' anything is stored, and after a failed XData write the list again shows what the drawing
        ' holds.
        On Error GoTo Greska

        ' Runs on every click, before any check, and passes the same name that the marker circle
        ' below uses as its layer and that its XData is registered under.
        Call Module1_WD.kreiraj_lejer("SolvoZa_INFO", 111)

        Dim acDb As Teigha.DatabaseServices.Database
        Dim acDoc As Bricscad.ApplicationServices.Document

        Dim x1_Ctxt As Double
        Dim y1_Ctxt As Double
        Dim z1_Ctxt As Double
        Dim x1_Ctxt_str As String
        Dim y1_Ctxt_str As String
        Dim z1_Ctxt_str As String

        Dim x2_Ctxt As Double
        Dim y2_Ctxt As Double
        Dim z2_Ctxt As Double
        Dim x2_Ctxt_str As String
        Dim y2_Ctxt_str As String
        Dim z2_Ctxt_str As String

        Dim xs_Ctxt As Double
        Dim ys_Ctxt As Double
        Dim zs_Ctxt As Double
        Dim xs_Ctxt_str As String
        Dim ys_Ctxt_str As String
        Dim zs_Ctxt_str As String

        Dim visina_Ctxt_str As String

        ' Add mode. The document and database are taken from the active document at click time, so
        ' the storey is written to whichever drawing is active then.
        If Novi_nivo_int = 1 Then

            acDoc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            acDb = acDoc.Database

            ' The checks run in this order and stop at the first failure, leaving the dialog open
            ' with its text unchanged.
            If Me.TextBox1.Text = "" Then
                MsgBox("Upisite naziv etaze!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            ' 'Nivo0' is the name of the placeholder row tested below. If a storey with that name
            ' were the only row, the next add would overwrite it instead of appending.
            If Me.TextBox1.Text = "Nivo0" Then
                MsgBox("Etazu nesmijete nazvati Nivo0!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            ' ';' separates the entries inside each XData field. A name containing it would split
            ' into two entries and shift every later name against its height and coordinates.
            If Me.TextBox1.Text.Contains(";") Then
                MsgBox("Naziv etaze nesmije sadrzavati znak ;!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            ' Only emptiness is tested here. Text that is not a number is caught by CDbl further
            ' down and ends at Greska.
            If (Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "") Then
                MsgBox("Oznacite granicu obuhvata!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            If (Me.TextBox8.Text = "" Or Me.TextBox9.Text = "" Or Me.TextBox10.Text = "") Then
                MsgBox("Oznacite fiksnu tocku nivoa!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If
            x1_Ctxt_str = Me.TextBox2.Text
            y1_Ctxt_str = Me.TextBox3.Text
            z1_Ctxt_str = Me.TextBox4.Text

            x2_Ctxt_str = Me.TextBox5.Text
            y2_Ctxt_str = Me.TextBox6.Text
            z2_Ctxt_str = Me.TextBox7.Text

            xs_Ctxt_str = Me.TextBox8.Text
            ys_Ctxt_str = Me.TextBox9.Text
            zs_Ctxt_str = Me.TextBox10.Text


            ' The height is a Decimal turned into text with the current culture. For example, 3.5
            ' becomes '3,5' where the decimal separator is a comma.
            visina_Ctxt_str = NumericUpDown1.Value.ToString

            Dim BrojZareza As Double

            ' 0.6 is converted to text with the current culture, giving '0.6' or '0,6'. Mid takes
            ' the second character, which is that culture's decimal separator.
            BrojZareza = 0.6
            ' With a '.' culture every typed comma becomes a dot, so '12,5' becomes '12.5' and
            ' CDbl, which also uses the current culture, reads it as 12.5. The strings stored in
            ' the XData keep this converted form.
            If Mid(BrojZareza.ToString, 2, 1) = "." Then

                x1_Ctxt_str = x1_Ctxt_str.Replace(",", ".")
                y1_Ctxt_str = y1_Ctxt_str.Replace(",", ".")
                z1_Ctxt_str = z1_Ctxt_str.Replace(",", ".")

                x2_Ctxt_str = x2_Ctxt_str.Replace(",", ".")
                y2_Ctxt_str = y2_Ctxt_str.Replace(",", ".")
                z2_Ctxt_str = z2_Ctxt_str.Replace(",", ".")

                xs_Ctxt_str = xs_Ctxt_str.Replace(",", ".")
                ys_Ctxt_str = ys_Ctxt_str.Replace(",", ".")
                zs_Ctxt_str = zs_Ctxt_str.Replace(",", ".")


                visina_Ctxt_str = visina_Ctxt_str.Replace(",", ".")

            End If

            ' With a ',' culture the reverse swap runs, so '12.5' becomes '12,5'. If the separator
            ' is neither character, the text is left as typed.
            If Mid(BrojZareza.ToString, 2, 1) = "," Then

                x1_Ctxt_str = x1_Ctxt_str.Replace(".", ",")
                y1_Ctxt_str = y1_Ctxt_str.Replace(".", ",")
                z1_Ctxt_str = z1_Ctxt_str.Replace(".", ",")

                x2_Ctxt_str = x2_Ctxt_str.Replace(".", ",")
                y2_Ctxt_str = y2_Ctxt_str.Replace(".", ",")
                z2_Ctxt_str = z2_Ctxt_str.Replace(".", ",")

                xs_Ctxt_str = xs_Ctxt_str.Replace(".", ",")
                ys_Ctxt_str = ys_Ctxt_str.Replace(".", ",")
                zs_Ctxt_str = zs_Ctxt_str.Replace(".", ",")


                visina_Ctxt_str = visina_Ctxt_str.Replace(".", ",")

            End If

            ' Any text CDbl cannot read, such as '12a', or '1.2.3' after the swap, throws and ends
            ' at Greska before the palette rows or the XData are touched.
            x1_Ctxt = CDbl(x1_Ctxt_str)
            y1_Ctxt = CDbl(y1_Ctxt_str)
            z1_Ctxt = CDbl(z1_Ctxt_str)

            x2_Ctxt = CDbl(x2_Ctxt_str)
            y2_Ctxt = CDbl(y2_Ctxt_str)
            z2_Ctxt = CDbl(z2_Ctxt_str)

            xs_Ctxt = CDbl(xs_Ctxt_str)
            ys_Ctxt = CDbl(ys_Ctxt_str)
            zs_Ctxt = CDbl(zs_Ctxt_str)
            '-------------------------------
            Dim xmax_Ctxt As Double
            Dim xmin_Ctxt As Double

            xmax_Ctxt = x2_Ctxt
            xmin_Ctxt = x1_Ctxt
            ' The two corners may be picked in either order, and this step sorts them so that xmin
            ' is not above xmax. For x1 = 10 and x2 = 0 the test is true, giving xmin 0 and xmax
            ' 10.
            If x2_Ctxt < xmin_Ctxt Then
                xmax_Ctxt = x1_Ctxt
                xmin_Ctxt = x2_Ctxt
            Else
                xmax_Ctxt = x2_Ctxt
                xmin_Ctxt = x1_Ctxt
            End If

            ' The comparison is strict, so a fixed point on the border is rejected. With xmin 0
            ' and xmax 10, xs = 5 passes, while xs = 0 or xs = 10 shows the message. Equal corners
            ' (x1 = x2) reject every point.
            If xs_Ctxt > xmin_Ctxt And xs_Ctxt < xmax_Ctxt Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            '-------------------------------
            Dim ymax_Ctxt As Double
            Dim ymin_Ctxt As Double

            ymax_Ctxt = y2_Ctxt
            ymin_Ctxt = y1_Ctxt
            If y2_Ctxt < ymin_Ctxt Then
                ymax_Ctxt = y1_Ctxt
                ymin_Ctxt = y2_Ctxt
            Else
                ymax_Ctxt = y2_Ctxt
                ymin_Ctxt = y1_Ctxt
            End If

            ' Same strict inside test on Y, with the two Y values sorted the same way.
            If ys_Ctxt > ymin_Ctxt And ys_Ctxt < ymax_Ctxt Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If


            ' A single row named 'Nivo0' is treated as the empty state: it is renamed to this
            ' storey and a new marker is created instead of a row being appended. Any other
            ' palette content goes to the else branch, which extends the markers already in the
            ' drawing.
            If mypalleteWD.ListView1.Items.Count = 1 And mypalleteWD.ListView1.Items.Item(0).SubItems(1).Text = "Nivo0" Then
                mypalleteWD.ListView1.Items.Item(0).SubItems(1).Text = Me.TextBox1.Text
                ' The row gets the height in the same current-culture text form that is stored as
                ' visina_Ctxt_str.
                mypalleteWD.ListView1.Items.Item(0).SubItems(2).Text = NumericUpDown1.Value.ToString

                ' The document is locked because the change comes from this dialog rather than
                ' from a command. The lock and the transaction both end with their Using blocks.
                Using docLock As DocumentLock = acDoc.LockDocument()


                    Using trans As Transaction = acDb.TransactionManager.StartTransaction()

                        Dim blkTable As BlockTable
                        Dim modelSpaceRec As BlockTableRecord

                        blkTable = trans.GetObject(acDb.BlockTableId, OpenMode.ForRead)
                        ' Model space is opened for write because the marker circle is appended to
                        ' it.
                        modelSpaceRec = trans.GetObject(blkTable.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                        Dim regAppTbl As RegAppTable
                        Dim regAppRec As RegAppTableRecord


                        ' XData can only be attached under a registered application name, so
                        ' SolvoZa_INFO must be in the RegApp table before the circle gets its
                        ' XData. The table is opened for read and upgraded only when the name is
                        ' missing.
                        regAppTbl = trans.GetObject(acDb.RegAppTableId, OpenMode.ForRead)
                        If Not regAppTbl.Has("SolvoZa_INFO") Then
                            regAppTbl.UpgradeOpen()
                            regAppRec = New RegAppTableRecord
                            regAppRec.Name = "SolvoZa_INFO"
                            regAppTbl.Add(regAppRec)
                            trans.AddNewlyCreatedDBObject(regAppRec, True)
                        End If

                        ' The marker is an invisible circle at the origin with radius 2 on layer
                        ' SolvoZa_INFO, and only its XData carries information. The code below
                        ' finds it by that XData, not by its position.
                        Dim infoCircle As New Circle
                        ' SetDatabaseDefaults gives the circle this drawing's current defaults,
                        ' and then the center, radius, visibility and layer are set explicitly.
                        infoCircle.SetDatabaseDefaults(acDb)
                        infoCircle.Center = New Point3d(0, 0, 0)
                        infoCircle.Radius = 2.0
                        infoCircle.Visible = False
                        infoCircle.Layer = "SolvoZa_INFO"
                        modelSpaceRec.AppendEntity(infoCircle)
                        trans.AddNewlyCreatedDBObject(infoCircle, True)

                        ' Sixteen slots: 0 holds the application name, 1 the name list, 2 the
                        ' heights, 3 and 4 the first corner's X and Y, 5 and 6 the second
                        ' corner's, 7 and 8 the fixed point's, and 9 to 15 hold '0'. The read
                        ' loops in the other branches pick fields by these positions, so the order
                        ' must stay in step with them.
                        Dim xdataValues(15) As TypedValue
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_INFO"), 0)
                        ' For the first storey each field holds a single entry with no ';'. Later
                        ' adds append ';' and a value, so 'A' becomes 'A;B'.
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Me.TextBox1.Text), 1)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), visina_Ctxt_str), 2)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), x1_Ctxt_str), 3)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), y1_Ctxt_str), 4)

                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), x2_Ctxt_str), 5)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), y2_Ctxt_str), 6)

                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), xs_Ctxt_str), 7)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), ys_Ctxt_str), 8)

                        ' Slots 9 to 15 are written as '0' here and in both rewrites below.
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 9)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 10)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 11)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 12)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 14)
                        xdataValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 15)


                        Dim xdataBuffer As New ResultBuffer(xdataValues)
                        infoCircle.XData = xdataBuffer

                        ' Commit stores the RegApp record, the circle and its XData together. If
                        ' any earlier step threw, the Using block disposes the uncommitted
                        ' transaction and none of them is kept.
                        trans.Commit()
                        trans.Dispose()

                    End Using
                End Using

            Else


                Dim kkk As Integer
                Dim ListItemProba As ListViewItem

                ' The new row's first column is the row count before adding, which is its 0-based
                ' position: with rows 0 and 1 present, the new row shows '2'. That position is
                ' also the index of its entry in each ';' list once the markers are extended
                ' below.
                kkk = mypalleteWD.ListView1.Items.Count
                ' The row is added before the drawing is searched, so it is already in the palette
                ' even if no marker is found or the loop below leaves early.
                ListItemProba = mypalleteWD.ListView1.Items.Add(kkk.ToString)
                ListItemProba.SubItems.Add(Me.TextBox1.Text)
                ListItemProba.SubItems.Add(NumericUpDown1.Value.ToString)


                Using docLock As DocumentLock = acDoc.LockDocument()

                    Using trans As Transaction = acDb.TransactionManager.StartTransaction()
                        '=============================================================================
                        Dim foundIds As ObjectIdCollection
                        ' Selects every circle carrying SolvoZa_INFO XData, that is, the markers
                        ' created in the branch above. Each marker found gets the same new entry
                        ' appended.
                        Dim filterValues(1) As TypedValue
                        foundIds = New ObjectIdCollection

                        ' DxfCode.Start filters by entity type, and the second value keeps only
                        ' entities that carry XData under SolvoZa_INFO.
                        filterValues.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        filterValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_INFO"), 1)


                        Dim selFilter As New Bricscad.EditorInput.SelectionFilter(filterValues)
                        Dim acEditor As Bricscad.EditorInput.Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                        ' SelectAll searches the whole drawing without prompting the user. Its
                        ' status is not OK when nothing matches.
                        Dim selResult As Bricscad.EditorInput.PromptSelectionResult = acEditor.SelectAll(selFilter)

                        ' When no marker matches, no XData is changed, yet the transaction below
                        ' still commits and the dialog hides.
                        If selResult.Status = PromptStatus.OK Then
                            Dim selSet As Bricscad.EditorInput.SelectionSet = selResult.Value
                            foundIds = New ObjectIdCollection(selSet.GetObjectIds())


                            For Each oId As Object In foundIds

                                ' Opened for read only to get its XData; the same circle is opened
                                ' for write further down in the same transaction.
                                Dim ent As Entity = CType(trans.GetObject(CType(oId, ObjectId), OpenMode.ForRead), Entity)

                                Dim fieldIndex As Integer
                                fieldIndex = 0

                                ' Returns only this application's XData, starting with its name in
                                ' slot 0, so the positions counted below match those written when
                                ' the marker was created.
                                Dim resBuff As ResultBuffer = ent.GetXDataForApplication("SolvoZa_INFO")
                                ' In this case the transaction is disposed without a commit and
                                ' the method exits with the dialog open. Changes already made to
                                ' earlier markers in this loop are dropped as well.
                                If resBuff Is Nothing Then
                                    trans.Dispose()
                                    Exit Sub
                                End If

                                Dim levelNames As String
                                Dim x1List As String
                                Dim y1List As String
                                Dim x2List As String
                                Dim y2List As String
                                Dim xsList As String
                                Dim levelHeights As String
                                Dim ysList As String

                                levelNames = ""
                                levelHeights = ""


                                x1List = ""
                                y1List = ""
                                x2List = ""
                                y2List = ""
                                xsList = ""
                                ysList = ""


                                ' fieldIndex counts buffer entries from 0. Slot 0 (the application
                                ' name) and slots 9 onward are skipped, and because the lists
                                ' start empty, a missing slot reads as an empty string.
                                For Each xdataValue As TypedValue In resBuff
                                    If fieldIndex = 1 Then levelNames = xdataValue.Value.ToString
                                    If fieldIndex = 2 Then levelHeights = xdataValue.Value.ToString
                                    If fieldIndex = 3 Then x1List = xdataValue.Value.ToString
                                    If fieldIndex = 4 Then y1List = xdataValue.Value.ToString
                                    If fieldIndex = 5 Then x2List = xdataValue.Value.ToString
                                    If fieldIndex = 6 Then y2List = xdataValue.Value.ToString
                                    If fieldIndex = 7 Then xsList = xdataValue.Value.ToString
                                    If fieldIndex = 8 Then ysList = xdataValue.Value.ToString

                                    fieldIndex = fieldIndex + 1
                                Next

                                '+++++++++++++++++++

                                Dim BrojZarezaXData As Double
                                BrojZarezaXData = 0.6

                                ' The same separator test as above, applied to the stored lists,
                                ' so older entries use the current culture's separator just like
                                ' the values appended below. The names field passes through it as
                                ' well.
                                If Mid(BrojZarezaXData.ToString, 2, 1) = "." Then
                                    levelNames = levelNames.Replace(",", ".")
                                    levelHeights = levelHeights.Replace(",", ".")
                                    x1List = x1List.Replace(",", ".")
                                    y1List = y1List.Replace(",", ".")
                                    x2List = x2List.Replace(",", ".")
                                    y2List = y2List.Replace(",", ".")
                                    xsList = xsList.Replace(",", ".")
                                    ysList = ysList.Replace(",", ".")
                                End If
                                If Mid(BrojZarezaXData.ToString, 2, 1) = "," Then
                                    levelNames = levelNames.Replace(".", ",")
                                    levelHeights = levelHeights.Replace(".", ",")
                                    x1List = x1List.Replace(".", ",")
                                    y1List = y1List.Replace(".", ",")
                                    x2List = x2List.Replace(".", ",")
                                    y2List = y2List.Replace(".", ",")
                                    xsList = xsList.Replace(".", ",")
                                    ysList = ysList.Replace(".", ",")
                                End If


                                Dim entForWrite As DBObject
                                ' Opens the same circle for write so that its XData can be
                                ' replaced.
                                entForWrite = trans.GetObject(ent.ObjectId, OpenMode.ForWrite)

                                Dim regAppTbl As RegAppTable
                                regAppTbl = trans.GetObject(acDb.RegAppTableId, OpenMode.ForRead)

                                ' The selection matched only circles that carry this XData, so the
                                ' name is normally registered already. This check adds the record
                                ' only when it is absent.
                                If Not regAppTbl.Has("SolvoZa_INFO") Then
                                    regAppTbl.UpgradeOpen()

                                    Dim regAppRec As RegAppTableRecord = New RegAppTableRecord()
                                    regAppRec.Name = "SolvoZa_INFO"
                                    regAppTbl.Add(regAppRec)
                                    trans.AddNewlyCreatedDBObject(regAppRec, True)
                                End If

                                ' Each field grows by ';' and the new value. For example, names
                                ' 'A;B' with heights '0;3' become 'A;B;C' and '0;3;6' for a storey
                                ' C at height 6, so entry 2 lines up with row 2 of the palette.
                                levelNames = levelNames & ";" & Me.TextBox1.Text
                                levelHeights = levelHeights & ";" & visina_Ctxt_str

                                x1List = x1List & ";" & x1_Ctxt_str
                                y1List = y1List & ";" & y1_Ctxt_str

                                x2List = x2List & ";" & x2_Ctxt_str
                                y2List = y2List & ";" & y2_Ctxt_str

                                xsList = xsList & ";" & xs_Ctxt_str
                                ysList = ysList & ";" & ys_Ctxt_str


                                ' Same sixteen-slot layout as when the marker was created, with
                                ' slots 9 to 15 written as '0' again.
                                Dim newXData(15) As TypedValue


                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_INFO"), 0)

                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), levelNames), 1)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), levelHeights), 2)

                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), x1List), 3)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), y1List), 4)


                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), x2List), 5)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), y2List), 6)


                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), xsList), 7)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), ysList), 8)

                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 9)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 10)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 11)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 12)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)
                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 14)

                                newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 15)


                                Dim newBuffer As New ResultBuffer(newXData)
                                ' Replaces the circle's SolvoZa_INFO XData with the extended
                                ' lists. The commit after the loop stores the changes to every
                                ' marker at once.
                                entForWrite.XData = newBuffer

                            Next

                        End If
                        '=============================================================================
                        trans.Commit()
                        trans.Dispose()

                    End Using
                End Using
            End If
        End If

        ' Edit mode. It repeats the add-mode checks and parsing, then replaces the entry at
        ' ind_public instead of appending. ind_public selects both the palette row and the
        ' position in every ';' list, so the rows and the lists must line up.
        If Novi_nivo_int = 0 Then
            Dim editDoc As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim editDb As Database = editDoc.Database

            ' The ';' check comes first here, but any failed check still stops before anything is
            ' changed.
            If Me.TextBox1.Text.Contains(";") Then
                MsgBox("Naziv etaze nesmije sadrzavati znak ;!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            If Me.TextBox1.Text = "" Then
                MsgBox("Upisite naziv etaze!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            If Me.TextBox1.Text = "Nivo0" Then
                MsgBox("Etazu nesmijete nazvati Nivo0!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            If (Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "") Then
                MsgBox("Oznacite granicu obuhvata!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            If (Me.TextBox8.Text = "" Or Me.TextBox9.Text = "" Or Me.TextBox10.Text = "") Then
                MsgBox("Oznacite fiksnu tocku nivoa!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If
            x1_Ctxt_str = Me.TextBox2.Text
            y1_Ctxt_str = Me.TextBox3.Text
            z1_Ctxt_str = Me.TextBox4.Text

            x2_Ctxt_str = Me.TextBox5.Text
            y2_Ctxt_str = Me.TextBox6.Text
            z2_Ctxt_str = Me.TextBox7.Text

            xs_Ctxt_str = Me.TextBox8.Text
            ys_Ctxt_str = Me.TextBox9.Text
            zs_Ctxt_str = Me.TextBox10.Text


            visina_Ctxt_str = NumericUpDown1.Value.ToString

            Dim BrojZareza As Double

            BrojZareza = 0.6
            ' Same separator conversion as in add mode, so edited values are stored in the same
            ' form as new ones.
            If Mid(BrojZareza.ToString, 2, 1) = "." Then

                x1_Ctxt_str = x1_Ctxt_str.Replace(",", ".")
                y1_Ctxt_str = y1_Ctxt_str.Replace(",", ".")
                z1_Ctxt_str = z1_Ctxt_str.Replace(",", ".")

                x2_Ctxt_str = x2_Ctxt_str.Replace(",", ".")
                y2_Ctxt_str = y2_Ctxt_str.Replace(",", ".")
                z2_Ctxt_str = z2_Ctxt_str.Replace(",", ".")

                xs_Ctxt_str = xs_Ctxt_str.Replace(",", ".")
                ys_Ctxt_str = ys_Ctxt_str.Replace(",", ".")
                zs_Ctxt_str = zs_Ctxt_str.Replace(",", ".")


                visina_Ctxt_str = visina_Ctxt_str.Replace(",", ".")

            End If

            If Mid(BrojZareza.ToString, 2, 1) = "," Then

                x1_Ctxt_str = x1_Ctxt_str.Replace(".", ",")
                y1_Ctxt_str = y1_Ctxt_str.Replace(".", ",")
                z1_Ctxt_str = z1_Ctxt_str.Replace(".", ",")

                x2_Ctxt_str = x2_Ctxt_str.Replace(".", ",")
                y2_Ctxt_str = y2_Ctxt_str.Replace(".", ",")
                z2_Ctxt_str = z2_Ctxt_str.Replace(".", ",")

                xs_Ctxt_str = xs_Ctxt_str.Replace(".", ",")
                ys_Ctxt_str = ys_Ctxt_str.Replace(".", ",")
                zs_Ctxt_str = zs_Ctxt_str.Replace(".", ",")


                visina_Ctxt_str = visina_Ctxt_str.Replace(".", ",")

            End If

            ' Text that CDbl cannot read ends at Greska here, before the palette row below is
            ' changed.
            x1_Ctxt = CDbl(x1_Ctxt_str)
            y1_Ctxt = CDbl(y1_Ctxt_str)
            z1_Ctxt = CDbl(z1_Ctxt_str)

            x2_Ctxt = CDbl(x2_Ctxt_str)
            y2_Ctxt = CDbl(y2_Ctxt_str)
            z2_Ctxt = CDbl(z2_Ctxt_str)

            xs_Ctxt = CDbl(xs_Ctxt_str)
            ys_Ctxt = CDbl(ys_Ctxt_str)
            zs_Ctxt = CDbl(zs_Ctxt_str)

            Dim xmax_Ctxt As Double
            Dim xmin_Ctxt As Double

            Dim ymax_Ctxt As Double
            Dim ymin_Ctxt As Double


            ' The corners are sorted and the point is tested strictly inside, exactly as in add
            ' mode, so a fixed point on the border is rejected.
            xmax_Ctxt = x2_Ctxt
            xmin_Ctxt = x1_Ctxt
            If x2_Ctxt < xmin_Ctxt Then
                xmax_Ctxt = x1_Ctxt
                xmin_Ctxt = x2_Ctxt
            Else
                xmax_Ctxt = x2_Ctxt
                xmin_Ctxt = x1_Ctxt
            End If

            If xs_Ctxt > xmin_Ctxt And xs_Ctxt < xmax_Ctxt Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If


            ymax_Ctxt = y2_Ctxt
            ymin_Ctxt = y1_Ctxt
            If y2_Ctxt < ymin_Ctxt Then
                ymax_Ctxt = y1_Ctxt
                ymin_Ctxt = y2_Ctxt
            Else
                ymax_Ctxt = y2_Ctxt
                ymin_Ctxt = y1_Ctxt
            End If

            If ys_Ctxt > ymin_Ctxt And ys_Ctxt < ymax_Ctxt Then

            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If


            ' The palette row is updated before the drawing is. If ind_public is outside the rows,
            ' Item throws and Greska is reached with nothing written.
            mypalleteWD.ListView1.Items.Item(ind_public).SubItems(1).Text = Me.TextBox1.Text
            mypalleteWD.ListView1.Items.Item(ind_public).SubItems(2).Text = NumericUpDown1.Value.ToString


            ' Locked as in add mode, since the change comes from this dialog rather than from a
            ' command.
            Using docLock As DocumentLock = editDoc.LockDocument()

                Using trans As Transaction = editDb.TransactionManager.StartTransaction()

                    ' formatiranje i kreiranje objectID/TypedValue
                    Dim foundIds As ObjectIdCollection

                    Dim filterValues(1) As TypedValue

                    foundIds = New ObjectIdCollection
                    ' Same filter as in add mode, so every circle with SolvoZa_INFO XData has the
                    ' same entry replaced.
                    filterValues.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                    filterValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_INFO"), 1)


                    Dim selFilter As New Bricscad.EditorInput.SelectionFilter(filterValues)
                    Dim acEditor As Bricscad.EditorInput.Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                    Dim selResult As Bricscad.EditorInput.PromptSelectionResult = acEditor.SelectAll(selFilter)
                    '--------------------------------------------
                    If selResult.Status = PromptStatus.OK Then
                        Dim selSet As Bricscad.EditorInput.SelectionSet = selResult.Value
                        foundIds = New ObjectIdCollection(selSet.GetObjectIds())
                        For Each oId As Object In foundIds

                            Dim ent As Entity = CType(trans.GetObject(CType(oId, ObjectId), OpenMode.ForRead), Entity)

                            Dim fieldIndex As Integer
                            fieldIndex = 0

                            Dim resBuff As ResultBuffer = ent.GetXDataForApplication("SolvoZa_INFO")
                            ' As in add mode, a marker without this XData disposes the transaction
                            ' and leaves with the dialog open. The palette row has already been
                            ' changed by this point.
                            If resBuff Is Nothing Then
                                trans.Dispose()
                                Exit Sub
                            End If

                            Dim levelNames As String
                            Dim x1List As String
                            Dim y1List As String
                            Dim x2List As String
                            Dim y2List As String
                            Dim xsList As String
                            Dim ysList As String
                            Dim levelHeights As String

                            levelNames = ""
                            levelHeights = ""


                            x1List = ""
                            y1List = ""
                            x2List = ""
                            y2List = ""
                            xsList = ""
                            ysList = ""


                            ' Reads the fields by the same slot positions used when the marker was
                            ' written.
                            For Each xdataValue As TypedValue In resBuff
                                If fieldIndex = 1 Then levelNames = xdataValue.Value.ToString
                                If fieldIndex = 2 Then levelHeights = xdataValue.Value.ToString
                                If fieldIndex = 3 Then x1List = xdataValue.Value.ToString
                                If fieldIndex = 4 Then y1List = xdataValue.Value.ToString
                                If fieldIndex = 5 Then x2List = xdataValue.Value.ToString
                                If fieldIndex = 6 Then y2List = xdataValue.Value.ToString
                                If fieldIndex = 7 Then xsList = xdataValue.Value.ToString
                                If fieldIndex = 8 Then ysList = xdataValue.Value.ToString

                                fieldIndex += 1
                            Next

                            Dim BrojZarezaXData As Double
                            BrojZarezaXData = 0.6

                            If Mid(BrojZarezaXData.ToString, 2, 1) = "." Then
                                levelNames = levelNames.Replace(",", ".")
                                levelHeights = levelHeights.Replace(",", ".")
                                x1List = x1List.Replace(",", ".")
                                y1List = y1List.Replace(",", ".")
                                x2List = x2List.Replace(",", ".")
                                y2List = y2List.Replace(",", ".")
                                xsList = xsList.Replace(",", ".")
                                ysList = ysList.Replace(",", ".")
                            End If
                            If Mid(BrojZarezaXData.ToString, 2, 1) = "," Then
                                levelNames = levelNames.Replace(".", ",")
                                levelHeights = levelHeights.Replace(".", ",")
                                x1List = x1List.Replace(".", ",")
                                y1List = y1List.Replace(".", ",")
                                x2List = x2List.Replace(".", ",")
                                y2List = y2List.Replace(".", ",")
                                xsList = xsList.Replace(".", ",")
                                ysList = ysList.Replace(".", ",")
                            End If


                            Dim entForWrite As DBObject
                            ' Opens the same circle for write so that its XData can be replaced.
                            entForWrite = trans.GetObject(ent.ObjectId, OpenMode.ForWrite)

                            Dim regAppTbl As RegAppTable
                            regAppTbl = trans.GetObject(editDb.RegAppTableId, OpenMode.ForRead)

                            If Not regAppTbl.Has("SolvoZa_INFO") Then
                                regAppTbl.UpgradeOpen()

                                Dim regAppRec As RegAppTableRecord = New RegAppTableRecord()
                                regAppRec.Name = "SolvoZa_INFO"
                                regAppTbl.Add(regAppRec)
                                trans.AddNewlyCreatedDBObject(regAppRec, True)
                            End If

                            '------------------------------------
                            Dim namesText As String
                            Dim nameParts() As String

                            Dim idxName As Integer



                            namesText = levelNames
                            ' Split gives one part per entry, and an empty field gives a single
                            ' empty part. ind_public must be below the number of parts; otherwise
                            ' the assignment throws and Greska is reached with the transaction
                            ' uncommitted.
                            nameParts = namesText.Split(";"c)
                            ' Example: with 'A;B;C', ind_public 1 and the new name 'X', the parts
                            ' become A, X, C.
                            nameParts(ind_public) = Me.TextBox1.Text
                            ' Joins the parts back with ';', the same result as String.Join, which
                            ' gives 'A;X;C'. The number of entries never changes in edit mode.
                            For idxName = 0 To UBound(nameParts)
                                If idxName = 0 Then
                                    levelNames = nameParts(idxName)
                                Else
                                    levelNames = levelNames & ";" & nameParts(idxName)
                                End If

                            Next
                            '-------------------------------------------------------------------------------------------

                            Dim heightsText As String
                            Dim heightParts() As String


                            ' Heights, both corners and the fixed point are rebuilt the same way,
                            ' each replacing only the part at ind_public.
                            heightsText = levelHeights
                            heightParts = heightsText.Split(";"c)
                            heightParts(ind_public) = visina_Ctxt_str
                            For idxHeight As Integer = 0 To UBound(heightParts)
                                If idxHeight = 0 Then
                                    levelHeights = heightParts(idxHeight)
                                Else
                                    levelHeights = levelHeights & ";" & heightParts(idxHeight)
                                End If

                            Next


                            Dim x1Text As String
                            Dim x1Parts() As String


                            x1Text = x1List
                            x1Parts = x1Text.Split(";"c)
                            x1Parts(ind_public) = x1_Ctxt_str
                            For idxX1 As Integer = 0 To UBound(x1Parts)
                                If idxX1 = 0 Then
                                    x1List = x1Parts(idxX1)
                                Else
                                    x1List = x1List & ";" & x1Parts(idxX1)
                                End If

                            Next

                            Dim y1Parts() As String
                            Dim y1Text As String


                            y1Text = y1List
                            y1Parts = y1Text.Split(";"c)
                            y1Parts(ind_public) = y1_Ctxt_str

                            For idxY1 As Integer = 0 To UBound(y1Parts)
                                If idxY1 = 0 Then
                                    y1List = y1Parts(idxY1)
                                Else
                                    y1List = y1List & ";" & y1Parts(idxY1)
                                End If

                            Next

                            Dim x2Parts() As String
                            Dim x2Text As String


                            x2Text = x2List
                            x2Parts = x2Text.Split(";"c)
                            x2Parts(ind_public) = x2_Ctxt_str

                            For idxX2 As Integer = 0 To UBound(x2Parts)
                                If idxX2 = 0 Then
                                    x2List = x2Parts(idxX2)
                                Else
                                    x2List = x2List & ";" & x2Parts(idxX2)
                                End If

                            Next

                            Dim y2Parts() As String
                            Dim y2Text As String


                            y2Text = y2List
                            y2Parts = y2Text.Split(";"c)
                            y2Parts(ind_public) = y2_Ctxt_str

                            For idxY2 As Integer = 0 To UBound(y2Parts)
                                If idxY2 = 0 Then
                                    y2List = y2Parts(idxY2)
                                Else
                                    y2List = y2List & ";" & y2Parts(idxY2)
                                End If

                            Next


                            Dim xsParts() As String
                            Dim xsText As String


                            xsText = xsList
                            xsParts = xsText.Split(";"c)
                            xsParts(ind_public) = xs_Ctxt_str

                            For idxXs As Integer = 0 To UBound(xsParts)
                                If idxXs = 0 Then
                                    xsList = xsParts(idxXs)
                                Else
                                    xsList = xsList & ";" & xsParts(idxXs)
                                End If

                            Next

                            Dim ysParts() As String
                            Dim ysText As String


                            ysText = ysList
                            ysParts = ysText.Split(";"c)
                            ysParts(ind_public) = ys_Ctxt_str

                            For idxYs As Integer = 0 To UBound(ysParts)
                                If idxYs = 0 Then
                                    ysList = ysParts(idxYs)
                                Else
                                    ysList = ysList & ";" & ysParts(idxYs)
                                End If

                            Next


                            ' Written back in the same slot order that the read loop used, so the
                            ' unedited entries keep their positions.
                            Dim newXData(15) As TypedValue


                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_INFO"), 0)

                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), levelNames), 1)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), levelHeights), 2)

                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), x1List), 3)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), y1List), 4)


                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), x2List), 5)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), y2List), 6)


                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), xsList), 7)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), ysList), 8)

                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 9)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 10)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 11)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 12)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)
                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 14)

                            newXData.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 15)


                            Dim newBuffer As New ResultBuffer(newXData)
                            entForWrite.XData = newBuffer

                        Next
                    End If

                    ' commit sve naprijed u dokumentu
                    trans.Commit()
                    trans.Dispose()

                End Using
            End Using
        End If
        ' Reached when no check or error stopped the click, including when Novi_nivo_int is
        ' neither 0 nor 1. The dialog is hidden rather than closed.
        Me.Hide()
        ' Keeps the normal path from running on into the error handler below.
        Exit Sub
Greska:
        ' Err.Description holds the message of the error that caused the jump here. The dialog is
        ' not hidden, so the input can be corrected and the button pressed again.
        MsgBox(Err.Description, vbOKOnly, Naziv_aplikacije)
        Call Module1_WD.Ispuni_Listview()
    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

End Class
