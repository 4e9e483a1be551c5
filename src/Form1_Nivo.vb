' Runs an AutoCAD dialog that adds a storey level or edits one. Each level is kept in two places:
' as a row in the palette's ListView, and as entries in XData under the SolvoZa_INFO application
' on invisible circles. Button1 and Button4 let the user pick two boundary corners and a fixed
' point in the drawing. They store these, rounded to three decimals, in Module1_WD fields and in
' text boxes. Button3 checks those text boxes, converts them with the current culture's decimal
' separator, and writes the level to the drawing; Module1_WD.Novi_nivo_int selects whether it adds
' a level or replaces the one at ind_public. Each XData field is a ';'-joined list whose n-th
' element belongs to ListView row n.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
''' <summary>
''' The buttons hide the form rather than close it, so the instance and its text box contents stay
''' in place between uses.
''' </summary>
Public Class Form1_Nivo

    Private Sub Form1_Nivo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Picks the first boundary corner by prompt, then hands over to jig_granica_obuhvata for the
    ''' second corner. The text boxes are filled only when the jig run ends with
    ''' Module1_WD.ident_g_obuhvata set to 1.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The dialog is hidden so the drawing area is free for the pick, and every path out of
        ' this handler shows it again.
        Me.Hide()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim pt As Point3d
        Dim res As PromptPointResult
        Dim p As New PromptPointOptions("")
        p.Message = vbLf & "Oznacite prvu tocku granice obuhvata : "
        res = doc.Editor.GetPoint(p)
        pt = res.Value
        ' X and Y are rounded to three decimals and Z is forced to 0, so a pick at 12.34567 stores
        ' 12.346.
        Module1_WD.pt3_prva_t_g_obuhvata = New Autodesk.AutoCAD.Geometry.Point3d(Math.Round(pt.X, 3), Math.Round(pt.Y, 3), 0)
        ' Cancel returns at once. Any status other than Cancel or OK skips both blocks and reaches
        ' the final Show.
        If res.Status() = PromptStatus.Cancel Then
            Me.Show()
            Exit Sub
        End If
        If res.Status() = PromptStatus.OK Then
            ' The flag is cleared before the jig runs, so a 1 left over from an earlier run cannot
            ' fill the boxes.
            Module1_WD.ident_g_obuhvata = 0
            Dim frmDB As New jig_granica_obuhvata
            frmDB.StartJig()
            If Module1_WD.ident_g_obuhvata = 1 Then
                ' Button3 reads TextBox2 to TextBox7 back as the two boundary corners. The values
                ' are written through Module1_WD.frm_nivo rather than Me.
                Module1_WD.frm_nivo.TextBox2.Text = Module1_WD.pt3_prva_t_g_obuhvata.X.ToString
                Module1_WD.frm_nivo.TextBox3.Text = Module1_WD.pt3_prva_t_g_obuhvata.Y.ToString
                ' This always shows 0, because the first corner was built with Z = 0.
                Module1_WD.frm_nivo.TextBox4.Text = Module1_WD.pt3_prva_t_g_obuhvata.Z.ToString
                ' The second corner is rounded and flattened here in the same way as the first,
                ' before it is shown in TextBox5 to TextBox7.
                Module1_WD.pt3_druga_t_g_obuhvata = New Autodesk.AutoCAD.Geometry.Point3d(Math.Round(Module1_WD.pt3_druga_t_g_obuhvata.X, 3), Math.Round(Module1_WD.pt3_druga_t_g_obuhvata.Y, 3), 0)
                Module1_WD.frm_nivo.TextBox5.Text = Module1_WD.pt3_druga_t_g_obuhvata.X.ToString
                Module1_WD.frm_nivo.TextBox6.Text = Module1_WD.pt3_druga_t_g_obuhvata.Y.ToString
                Module1_WD.frm_nivo.TextBox7.Text = Module1_WD.pt3_druga_t_g_obuhvata.Z.ToString
            End If
        End If
        Me.Show()

    End Sub

    ''' <summary>
    ''' Hides the dialog without saving anything. It is the only way out, because Shown removes the
    ''' control box.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Picks the level's fixed point and fills TextBox8 to TextBox10, which Button3 requires to be
    ''' non-empty and strictly inside the boundary.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Hide()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim pt As Point3d
        Dim res As PromptPointResult
        Dim p As New PromptPointOptions("")
        p.Message = vbLf & "Oznacite fiksnu tocku nivoa: "
        res = doc.Editor.GetPoint(p)
        pt = res.Value
        ' Rounded to three decimals with Z = 0, as for the boundary corners. The Z box therefore
        ' always shows 0.
        Module1_WD.pt3_fiksna_t_g_obuhvata = New Autodesk.AutoCAD.Geometry.Point3d(Math.Round(pt.X, 3), Math.Round(pt.Y, 3), 0)

        If res.Status() = PromptStatus.Cancel Then
            Me.Show()
            Exit Sub
        End If
        If res.Status() = PromptStatus.OK Then
            Module1_WD.frm_nivo.TextBox8.Text = Module1_WD.pt3_fiksna_t_g_obuhvata.X.ToString
            Module1_WD.frm_nivo.TextBox9.Text = Module1_WD.pt3_fiksna_t_g_obuhvata.Y.ToString
            Module1_WD.frm_nivo.TextBox10.Text = Module1_WD.pt3_fiksna_t_g_obuhvata.Z.ToString
        End If
        Me.Show()
    End Sub

    ''' <summary>
    ''' Filters typed characters for the level name. Letters, digits, control keys and '_' pass; š,
    ''' đ, č, ć, ž and their capitals are rejected. Space and ';' are rejected as well. KeyPress
    ''' only sees typed characters, so Button3 still checks for ';'.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Control characters such as Backspace must pass so that editing keys keep working.
        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            If e.KeyChar.ToString = "š" Or e.KeyChar.ToString = "đ" Or e.KeyChar.ToString = "č" Or e.KeyChar.ToString = "ć" Or e.KeyChar.ToString = "ž" Or e.KeyChar.ToString = "Š" Or e.KeyChar.ToString = "Đ" Or e.KeyChar.ToString = "Č" Or e.KeyChar.ToString = "Ć" Or e.KeyChar.ToString = "Ž" Then
                e.Handled = True
            Else
                e.Handled = False
            End If
        Else
            ' Among characters that are neither letters, digits nor controls, only the underscore
            ' is let through.
            If e.KeyChar.ToString = "_" Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' With On Error GoTo, a runtime error anywhere in this handler, including a failed String
        ' to Double conversion, jumps to Greska at the end: the error is shown, the list is read
        ' again from the drawing and the dialog stays open.
        On Error GoTo Greska
        ' Called before either branch and before any check, with the layer name that a newly
        ' created circle gets further down.
        kreiraj_lejer("SolvoZa_INFO", 111)
        ' The value 1 means a new level. Value 0 is handled in the edit branch below. Any other
        ' value skips both branches and only hides the dialog.
        If Module1_WD.Novi_nivo_int = 1 Then
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' Every failed check exits without Me.Hide, so the dialog stays open for correction.
            If Me.TextBox1.Text = "" Then
                MsgBox("Upisite naziv etaze!", , Naziv_aplikacije)
                Exit Sub
            End If
            ' Nivo0 is the placeholder name that the first-level case below looks for in the
            ' ListView, so a real level cannot take it.
            If Me.TextBox1.Text = "Nivo0" Then
                MsgBox("Etazu nesmijete nazvati Nivo0!", , Naziv_aplikacije)
                Exit Sub
            End If
            ' ';' separates the per-level elements inside each XData string, so a name containing
            ' it would shift every later element.
            If Me.TextBox1.Text.Contains(";") Then
                MsgBox("Naziv etaze nesmije sadrzavati znak ;!", , Naziv_aplikacije)
                Exit Sub
            End If
            If Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Then
                MsgBox("Oznacite granicu obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If
            If Me.TextBox8.Text = "" Or Me.TextBox9.Text = "" Or Me.TextBox10.Text = "" Then
                MsgBox("Oznacite fiksnu tocku nivoa!", , Naziv_aplikacije)
                Exit Sub
            End If
            Dim Xtocka1 As String = Me.TextBox2.Text
            Dim Ytocka1 As String = Me.TextBox3.Text
            Dim Ztocka1 As String = Me.TextBox4.Text
            Dim Xtocka2 As String = Me.TextBox5.Text
            Dim Ytocka2 As String = Me.TextBox6.Text
            Dim Ztocka2 As String = Me.TextBox7.Text
            Dim Xfiksna_t_nivo As String = Me.TextBox8.Text
            Dim Yfiksna_t_nivo As String = Me.TextBox9.Text
            Dim Zfiksna_t_nivo As String = Me.TextBox10.Text
            ' Decimal.ToString uses the current culture, so the height may contain either ',' or
            ' '.'. It goes through the same separator swap as the coordinates.
            Dim visina_etaze As String = Me.NumericUpDown1.Value.ToString

            ' 0.6 is formatted with the current culture to learn its decimal separator. The second
            ' character is '.' for "0.6" and ',' for "0,6".
            Dim brojcanica As Double = 0.6

            ' Every input string is rewritten to use the culture's separator, because the implicit
            ' String-to-Double conversions below parse with that culture. Under a comma culture,
            ' "12.345" becomes "12,345" and then parses as 12.345. The swapped strings are also
            ' the ones stored in XData.
            If Mid(brojcanica.ToString, 2, 1) = "." Then
                Xtocka1 = Xtocka1.Replace(",", ".")
                Ytocka1 = Ytocka1.Replace(",", ".")
                Ztocka1 = Ztocka1.Replace(",", ".")
                Xtocka2 = Xtocka2.Replace(",", ".")
                Ytocka2 = Ytocka2.Replace(",", ".")
                Ztocka2 = Ztocka2.Replace(",", ".")
                Xfiksna_t_nivo = Xfiksna_t_nivo.Replace(",", ".")
                Yfiksna_t_nivo = Yfiksna_t_nivo.Replace(",", ".")
                Zfiksna_t_nivo = Zfiksna_t_nivo.Replace(",", ".")
                visina_etaze = visina_etaze.Replace(",", ".")
            End If
            If Mid(brojcanica.ToString, 2, 1) = "," Then
                Xtocka1 = Xtocka1.Replace(".", ",")
                Ytocka1 = Ytocka1.Replace(".", ",")
                Ztocka1 = Ztocka1.Replace(".", ",")
                Xtocka2 = Xtocka2.Replace(".", ",")
                Ytocka2 = Ytocka2.Replace(".", ",")
                Ztocka2 = Ztocka2.Replace(".", ",")
                Xfiksna_t_nivo = Xfiksna_t_nivo.Replace(".", ",")
                Yfiksna_t_nivo = Yfiksna_t_nivo.Replace(".", ",")
                Zfiksna_t_nivo = Zfiksna_t_nivo.Replace(".", ",")
                visina_etaze = visina_etaze.Replace(".", ",")
            End If
            ' These implicit conversions rely on Option Strict being off. Text that does not parse
            ' raises an error, which On Error sends to Greska.
            Dim Xtoc1 As Double = Xtocka1
            Dim Ytoc1 As Double = Ytocka1
            Dim Ztoc1 As Double = Ztocka1
            Dim Xtoc2 As Double = Xtocka2
            Dim Ytoc2 As Double = Ytocka2
            Dim Ztoc2 As Double = Ztocka2
            Dim Xtfiks As Double = Xfiksna_t_nivo
            Dim Ytfiks As Double = Yfiksna_t_nivo
            Dim Ztfiks As Double = Zfiksna_t_nivo
            ' The corners may have been picked in any order, so min and max are sorted per axis.
            ' For X1 = 10 and X2 = 0 the result is xmin = 0 and xmax = 10.
            Dim xmax_g As Double = Xtoc2
            Dim xmin_g As Double = Xtoc1
            If Xtoc2 < xmin_g Then
                xmax_g = Xtoc1
                xmin_g = Xtoc2
            Else
                xmax_g = Xtoc2
                xmin_g = Xtoc1
            End If

            ' Both comparisons are strict, so a fixed point lying exactly on the boundary is
            ' rejected. With xmin 0 and xmax 10, an X of 10 fails and an X of 5 passes.
            If Xtfiks > xmin_g And Xtfiks < xmax_g Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If
            '************************************************************************************
            Dim ymax_g As Double = Ytoc2
            Dim ymin_g As Double = Ytoc1
            If Ytoc2 < ymin_g Then
                ymax_g = Ytoc1
                ymin_g = Ytoc2
            Else
                ymax_g = Ytoc2
                ymin_g = Ytoc1
            End If

            ' The same strict inside test on Y. Both axes must pass before anything is written to
            ' the list or the drawing.
            If Ytfiks > ymin_g And Ytfiks < ymax_g Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If


            ' This is the first real level: the single placeholder row is reused and a fresh
            ' carrier circle is created. VB's And evaluates both sides, so with an empty list
            ' Items(0) raises an error that ends at Greska.
            If Module1_WD.mypalleteWD.ListView1.Items.Count = 1 And Module1_WD.mypalleteWD.ListView1.Items(0).SubItems(1).Text = "Nivo0" Then
                ' The list row is renamed before the drawing is written. If the write fails,
                ' Greska refills the list from the drawing.
                Module1_WD.mypalleteWD.ListView1.Items(0).SubItems(1).Text = Me.TextBox1.Text
                Module1_WD.mypalleteWD.ListView1.Items(0).SubItems(2).Text = Me.NumericUpDown1.Value.ToString 'visina etaze

                ' The document must be locked to change its database from a form event. The
                ' transaction inside the lock must commit for the changes to stay.
                Using doc.LockDocument()
                    Using trans As Transaction = db.TransactionManager.StartTransaction
                        Dim oTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        ' Model space is opened for write because the new circle is appended to
                        ' it.
                        Dim oMSR As BlockTableRecord = trans.GetObject(oTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        'Open the application registry table
                        Dim oRegATbl As RegAppTable
                        oRegATbl = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                        ' XData can only be attached under an application name registered in the
                        ' RegApp table, so the name is added the first time it is used.
                        If oRegATbl.Has("SolvoZa_INFO") = False Then
                            oRegATbl.UpgradeOpen()
                            Dim oRegAppTblrec As New RegAppTableRecord
                            oRegAppTblrec.Name = "SolvoZa_INFO"
                            oRegATbl.Add(oRegAppTblrec)
                            trans.AddNewlyCreatedDBObject(oRegAppTblrec, True)
                        End If

                        ' The circle only carries the storey data: radius 2 at the origin,
                        ' invisible, on the SolvoZa_INFO layer. The selection filter in the other
                        ' paths finds it by type and application name.
                        Dim oCir As Circle = New Circle
                        ' SetDatabaseDefaults gives the circle the drawing's current properties
                        ' before the layer is set to SolvoZa_INFO.
                        oCir.SetDatabaseDefaults(db)
                        oCir.Center = New Point3d(0, 0, 0)
                        oCir.Radius = 2
                        oCir.Visible = False
                        oCir.Layer = "SolvoZa_INFO"
                        oMSR.AppendEntity(oCir)
                        trans.AddNewlyCreatedDBObject(oCir, True)

                        'Objektu pridodajemo izabranu aplikaciju
                        Dim oType(15) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                        ' Slot 0 names the application with code 1001. Slots 1 to 8 hold name,
                        ' height, x1, y1, x2, y2, fixed x and fixed y as 1000 strings, and slots 9
                        ' to 15 hold "0". The append and edit loops read these by position, so the
                        ' order must stay the same.
                        oType.SetValue(New TypedValue(1001, "SolvoZa_INFO"), 0)
                        oType.SetValue(New TypedValue(1000, Me.TextBox1.Text), 1) 'naziv nivo
                        oType.SetValue(New TypedValue(1000, visina_etaze), 2) 'visina nivo
                        ' The swapped text from the boxes is stored, not the parsed doubles, so
                        ' each value keeps exactly the digits the text box showed.
                        oType.SetValue(New TypedValue(1000, Xtocka1), 3) 'x1 granica obuhvata
                        oType.SetValue(New TypedValue(1000, Ytocka1), 4) 'y1 granica obuhvata
                        oType.SetValue(New TypedValue(1000, Xtocka2), 5) 'x2 granica obuhvata
                        oType.SetValue(New TypedValue(1000, Ytocka2), 6) 'y2 granica obuhvata
                        oType.SetValue(New TypedValue(1000, Xfiksna_t_nivo), 7) 'x fiksna t nivo
                        oType.SetValue(New TypedValue(1000, Yfiksna_t_nivo), 8) 'y fiksna t nivo
                        oType.SetValue(New TypedValue(1000, "0"), 9)
                        oType.SetValue(New TypedValue(1000, "0"), 10)
                        oType.SetValue(New TypedValue(1000, "0"), 11)
                        oType.SetValue(New TypedValue(1000, "0"), 12)
                        oType.SetValue(New TypedValue(1000, "0"), 13)
                        oType.SetValue(New TypedValue(1000, "0"), 14)
                        oType.SetValue(New TypedValue(1000, "0"), 15)
                        Dim AppValue As New ResultBuffer(oType)
                        ' Assigning XData replaces the circle's XData under SolvoZa_INFO with this
                        ' buffer.
                        oCir.XData = AppValue
                        trans.Commit()
                        trans.Dispose()
                    End Using
                End Using
            Else
                Dim oItem2 As System.Windows.Forms.ListViewItem
                ' The count is taken before the row is added, so the new row's index equals it.
                ' Appending to each ';' list puts the new element at that same index: with two
                ' rows, ind is 2 and "A;B" becomes "A;B;C".
                Dim ind As Integer = Module1_WD.mypalleteWD.ListView1.Items.Count
                ' The first column shows the row index as text. The name and height go into
                ' subitems 1 and 2, which the other code paths read.
                oItem2 = Module1_WD.mypalleteWD.ListView1.Items.Add(ind.ToString)
                oItem2.SubItems.Add(Me.TextBox1.Text)
                oItem2.SubItems.Add(Me.NumericUpDown1.Value.ToString) 'visina etaze

                Using doc.LockDocument()
                    Using trans As Transaction = db.TransactionManager.StartTransaction
                        'Create a selection filter for circles
                        Dim arrObjectId As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                        Dim oFilterType(1) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                        ' Selects circles anywhere in the drawing that carry XData under
                        ' SolvoZa_INFO, and every matching circle gets the new entry appended.
                        ' When none matches, the row has already been added to the list but
                        ' nothing is written to the drawing.
                        oFilterType.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "Circle,"), 0)
                        oFilterType.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 1)
                        Dim oSelFilter As Autodesk.AutoCAD.EditorInput.SelectionFilter
                        oSelFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(oFilterType)

                        ' SelectAll searches the whole drawing. Without a match the status is not
                        ' OK, the loop is skipped, and an empty transaction is committed.
                        Dim ed_res As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(oSelFilter)
                        If ed_res.Status = PromptStatus.OK Then
                            Dim ss As SelectionSet = ed_res.Value
                            arrObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(ss.GetObjectIds)
                            ' Every matching circle receives the same appended element, so several
                            ' carrier circles stay identical to each other.
                            For Each oObjId As Object In arrObjectId
                                Dim oEnt As Entity = CType(trans.GetObject(oObjId, OpenMode.ForRead), Entity)
                                Dim iIndexXdata As Integer = 0
                                Dim oRb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = oEnt.GetXDataForApplication("SolvoZa_INFO")
                                ' If this exits, the transaction is disposed without a commit, so
                                ' no XData change from this click is kept. Because Me.Hide is
                                ' skipped, the dialog stays open.
                                If oRb Is Nothing Then
                                    trans.Dispose()
                                    Exit Sub
                                Else
                                    Dim naziv_netaNova_b As String = ""
                                    Dim visina_etaze_b As String = ""
                                    Dim Xtoc1_b As String = ""
                                    Dim Ytoc1_b As String = ""
                                    Dim Xtoc2_b As String = ""
                                    Dim Ytoc2_b As String = ""
                                    Dim Xfiks_b As String = ""
                                    Dim Yfiks_b As String = ""
                                    ' The index counts entries in the buffer. Entry 0 is the 1001
                                    ' application name, entries 1 to 8 are the level fields, and
                                    ' anything from 9 on is ignored.
                                    For Each oTV As TypedValue In oRb
                                        If iIndexXdata = 1 Then naziv_netaNova_b = oTV.Value.ToString 'naziv
                                        If iIndexXdata = 2 Then visina_etaze_b = oTV.Value.ToString
                                        If iIndexXdata = 3 Then Xtoc1_b = oTV.Value.ToString
                                        If iIndexXdata = 4 Then Ytoc1_b = oTV.Value.ToString
                                        If iIndexXdata = 5 Then Xtoc2_b = oTV.Value.ToString
                                        If iIndexXdata = 6 Then Ytoc2_b = oTV.Value.ToString
                                        If iIndexXdata = 7 Then Xfiks_b = oTV.Value.ToString
                                        If iIndexXdata = 8 Then Yfiks_b = oTV.Value.ToString
                                        iIndexXdata += 1
                                    Next
                                    ' The stored strings get the current culture's separator, so
                                    ' they match the new values appended to them. ';' is not
                                    ' touched, so the list structure survives. The name list goes
                                    ' through the same swap, so any '.' or ',' in a stored name
                                    ' changes too.
                                    Dim brojcanica_b As Double = 0.6
                                    If Mid(brojcanica_b.ToString, 2, 1) = "." Then
                                        naziv_netaNova_b = naziv_netaNova_b.Replace(",", ".")
                                        visina_etaze_b = visina_etaze_b.Replace(",", ".")
                                        Xtoc1_b = Xtoc1_b.Replace(",", ".")
                                        Ytoc1_b = Ytoc1_b.Replace(",", ".")
                                        Xtoc2_b = Xtoc2_b.Replace(",", ".")
                                        Ytoc2_b = Ytoc2_b.Replace(",", ".")
                                        Xfiks_b = Xfiks_b.Replace(",", ".")
                                        Yfiks_b = Yfiks_b.Replace(",", ".")
                                    End If
                                    If Mid(brojcanica_b.ToString, 2, 1) = "," Then
                                        naziv_netaNova_b = naziv_netaNova_b.Replace(".", ",")
                                        visina_etaze_b = visina_etaze_b.Replace(".", ",")
                                        Xtoc1_b = Xtoc1_b.Replace(".", ",")
                                        Ytoc1_b = Ytoc1_b.Replace(".", ",")
                                        Xtoc2_b = Xtoc2_b.Replace(".", ",")
                                        Ytoc2_b = Ytoc2_b.Replace(".", ",")
                                        Xfiks_b = Xfiks_b.Replace(".", ",")
                                        Yfiks_b = Yfiks_b.Replace(".", ",")
                                    End If
                                    ' The entity is reopened for write in the same transaction,
                                    ' because it was first opened for read only to get its XData.
                                    Dim entCurve As DBObject = trans.GetObject(oEnt.ObjectId, OpenMode.ForWrite)
                                    'Open the application registry table
                                    Dim oRegATbl As RegAppTable
                                    oRegATbl = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                                    ' The application name is normally already registered here,
                                    ' since the filter matched its XData. The check runs once per
                                    ' circle.
                                    If oRegATbl.Has("SolvoZa_INFO") = False Then
                                        oRegATbl.UpgradeOpen()
                                        Dim oRegAppTblrec As New RegAppTableRecord
                                        oRegAppTblrec.Name = "SolvoZa_INFO"
                                        oRegATbl.Add(oRegAppTblrec)
                                        trans.AddNewlyCreatedDBObject(oRegAppTblrec, True)
                                    End If
                                    'naziv
                                    naziv_netaNova_b = naziv_netaNova_b & ";" & Me.TextBox1.Text
                                    'visina nivoa
                                    visina_etaze_b = visina_etaze_b & ";" & visina_etaze
                                    'x1 granica obuhvata
                                    Xtoc1_b = Xtoc1_b & ";" & Xtocka1
                                    'y1 granica obuhvata
                                    Ytoc1_b = Ytoc1_b & ";" & Ytocka1
                                    'x2 granica obuhvata
                                    Xtoc2_b = Xtoc2_b & ";" & Xtocka2
                                    'y2 granica obuhvata
                                    Ytoc2_b = Ytoc2_b & ";" & Ytocka2
                                    'x fiksna tocka nivo
                                    Xfiks_b = Xfiks_b & ";" & Xfiksna_t_nivo
                                    'y fiksna tocka nivo
                                    Yfiks_b = Yfiks_b & ";" & Yfiksna_t_nivo
                                    ' The rebuilt buffer replaces the whole SolvoZa_INFO XData.
                                    ' Slots 9 to 15 were not read, so whatever they held becomes
                                    ' "0".
                                    Dim oType(15) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                                    oType.SetValue(New TypedValue(1001, "SolvoZa_INFO"), 0)
                                    oType.SetValue(New TypedValue(1000, naziv_netaNova_b), 1) 'naziv
                                    oType.SetValue(New TypedValue(1000, visina_etaze_b), 2) 'visina
                                    oType.SetValue(New TypedValue(1000, Xtoc1_b), 3) 'Xtoc1
                                    oType.SetValue(New TypedValue(1000, Ytoc1_b), 4) 'Ytoc1
                                    oType.SetValue(New TypedValue(1000, Xtoc2_b), 5) 'Xtoc2
                                    oType.SetValue(New TypedValue(1000, Ytoc2_b), 6) 'Ytoc2
                                    oType.SetValue(New TypedValue(1000, Xfiks_b), 7) 'Xfiks
                                    oType.SetValue(New TypedValue(1000, Yfiks_b), 8) 'Yfiks
                                    oType.SetValue(New TypedValue(1000, "0"), 9)
                                    oType.SetValue(New TypedValue(1000, "0"), 10)
                                    oType.SetValue(New TypedValue(1000, "0"), 11)
                                    oType.SetValue(New TypedValue(1000, "0"), 12)
                                    oType.SetValue(New TypedValue(1000, "0"), 13)
                                    oType.SetValue(New TypedValue(1000, "0"), 14)
                                    oType.SetValue(New TypedValue(1000, "0"), 15)
                                    Dim AppValue As New ResultBuffer(oType)
                                    entCurve.XData = AppValue
                                End If
                            Next
                        End If
                        ' One commit covers every circle updated in the loop. An error earlier
                        ' inside the Using disposes the transaction uncommitted, so no XData
                        ' change from the click is kept.
                        trans.Commit()
                        trans.Dispose()
                    End Using
                End Using
            End If
        End If
        ' Edit branch: the level at index ind_public is replaced in the ListView and in every
        ' carrier circle. The checks and conversions repeat those of the new-level branch.
        If Module1_WD.Novi_nivo_int = 0 Then
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            If Me.TextBox1.Text = "" Then
                MsgBox("Upisite naziv etaze!", , Naziv_aplikacije)
                Exit Sub
            End If
            If Me.TextBox1.Text = "Nivo0" Then
                MsgBox("Etazu nesmijete nazvati Nivo0!", , Naziv_aplikacije)
                Exit Sub
            End If
            If Me.TextBox1.Text.Contains(";") Then
                MsgBox("Naziv etaze nesmije sadrzavati znak ;!", , Naziv_aplikacije)
                Exit Sub
            End If
            If Me.TextBox2.Text = "" Or Me.TextBox3.Text = "" Or Me.TextBox4.Text = "" Or Me.TextBox5.Text = "" Or Me.TextBox6.Text = "" Or Me.TextBox7.Text = "" Then
                MsgBox("Oznacite granicu obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If
            If Me.TextBox8.Text = "" Or Me.TextBox9.Text = "" Or Me.TextBox10.Text = "" Then
                MsgBox("Oznacite fiksnu tocku nivoa!", , Naziv_aplikacije)
                Exit Sub
            End If

            Dim Xtocka1 As String = Me.TextBox2.Text
            Dim Ytocka1 As String = Me.TextBox3.Text
            Dim Ztocka1 As String = Me.TextBox4.Text
            Dim Xtocka2 As String = Me.TextBox5.Text
            Dim Ytocka2 As String = Me.TextBox6.Text
            Dim Ztocka2 As String = Me.TextBox7.Text
            Dim Xfiksna_t_nivo As String = Me.TextBox8.Text
            Dim Yfiksna_t_nivo As String = Me.TextBox9.Text
            Dim Zfiksna_t_nivo As String = Me.TextBox10.Text
            Dim visina_etaze As String = Me.NumericUpDown1.Value.ToString

            Dim brojcanica As Double = 0.6

            If Mid(brojcanica.ToString, 2, 1) = "." Then
                Xtocka1 = Xtocka1.Replace(",", ".")
                Ytocka1 = Ytocka1.Replace(",", ".")
                Ztocka1 = Ztocka1.Replace(",", ".")
                Xtocka2 = Xtocka2.Replace(",", ".")
                Ytocka2 = Ytocka2.Replace(",", ".")
                Ztocka2 = Ztocka2.Replace(",", ".")
                Xfiksna_t_nivo = Xfiksna_t_nivo.Replace(",", ".")
                Yfiksna_t_nivo = Yfiksna_t_nivo.Replace(",", ".")
                Zfiksna_t_nivo = Zfiksna_t_nivo.Replace(",", ".")
                visina_etaze = visina_etaze.Replace(",", ".")
            End If
            If Mid(brojcanica.ToString, 2, 1) = "," Then
                Xtocka1 = Xtocka1.Replace(".", ",")
                Ytocka1 = Ytocka1.Replace(".", ",")
                Ztocka1 = Ztocka1.Replace(".", ",")
                Xtocka2 = Xtocka2.Replace(".", ",")
                Ytocka2 = Ytocka2.Replace(".", ",")
                Ztocka2 = Ztocka2.Replace(".", ",")
                Xfiksna_t_nivo = Xfiksna_t_nivo.Replace(".", ",")
                Yfiksna_t_nivo = Yfiksna_t_nivo.Replace(".", ",")
                Zfiksna_t_nivo = Zfiksna_t_nivo.Replace(".", ",")
                visina_etaze = visina_etaze.Replace(".", ",")
            End If
            Dim Xtoc1 As Double = Xtocka1
            Dim Ytoc1 As Double = Ytocka1
            Dim Ztoc1 As Double = Ztocka1
            Dim Xtoc2 As Double = Xtocka2
            Dim Ytoc2 As Double = Ytocka2
            Dim Ztoc2 As Double = Ztocka2
            Dim Xtfiks As Double = Xfiksna_t_nivo
            Dim Ytfiks As Double = Yfiksna_t_nivo
            Dim Ztfiks As Double = Zfiksna_t_nivo
            Dim xmax_g As Double = Xtoc2
            Dim xmin_g As Double = Xtoc1
            If Xtoc2 < xmin_g Then
                xmax_g = Xtoc1
                xmin_g = Xtoc2
            Else
                xmax_g = Xtoc2
                xmin_g = Xtoc1
            End If

            ' The same strict inside test as for a new level: a fixed point on the boundary line
            ' is rejected.
            If Xtfiks > xmin_g And Xtfiks < xmax_g Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If
            '************************************************************************************
            Dim ymax_g As Double = Ytoc2
            Dim ymin_g As Double = Ytoc1
            If Ytoc2 < ymin_g Then
                ymax_g = Ytoc1
                ymin_g = Ytoc2
            Else
                ymax_g = Ytoc2
                ymin_g = Ytoc1
            End If

            If Ytfiks > ymin_g And Ytfiks < ymax_g Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If
            '*********************************************************************************************
            Module1_WD.mypalleteWD.ListView1.Items(ind_public).SubItems(1).Text = Me.TextBox1.Text
            ' Both columns of row ind_public are set before the drawing is touched. The height
            ' column takes the NumericUpDown text without the separator swap.
            Module1_WD.mypalleteWD.ListView1.Items(ind_public).SubItems(2).Text = Me.NumericUpDown1.Value.ToString

            Using doc.LockDocument()
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    'Create a selection filter for circles
                    Dim arrObjectId As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                    Dim oFilterType(1) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                    oFilterType.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "Circle,"), 0)
                    oFilterType.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 1)
                    Dim oSelFilter As Autodesk.AutoCAD.EditorInput.SelectionFilter
                    oSelFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(oFilterType)

                    ' Every circle carrying SolvoZa_INFO XData gets the same element replaced, so
                    ' all carriers keep the same lists.
                    Dim ed_res As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(oSelFilter)
                    If ed_res.Status = PromptStatus.OK Then
                        Dim ss As SelectionSet = ed_res.Value
                        arrObjectId = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(ss.GetObjectIds)
                        For Each oObjId As Object In arrObjectId
                            Dim oEnt As Entity = CType(trans.GetObject(oObjId, OpenMode.ForRead), Entity)
                            Dim iIndexXdata As Integer = 0
                            Dim oRb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = oEnt.GetXDataForApplication("SolvoZa_INFO")
                            ' Exiting here disposes the transaction uncommitted and leaves the
                            ' dialog open, as in the append path.
                            If oRb Is Nothing Then
                                trans.Dispose()
                                Exit Sub
                            Else
                                Dim naziv_netaNova_b As String = ""
                                Dim visina_etaze_b As String = ""
                                Dim Xtoc1_b As String = ""
                                Dim Ytoc1_b As String = ""
                                Dim Xtoc2_b As String = ""
                                Dim Ytoc2_b As String = ""
                                Dim Xfiks_b As String = ""
                                Dim Yfiks_b As String = ""
                                For Each oTV As TypedValue In oRb
                                    If iIndexXdata = 1 Then naziv_netaNova_b = oTV.Value.ToString 'naziv
                                    If iIndexXdata = 2 Then visina_etaze_b = oTV.Value.ToString
                                    If iIndexXdata = 3 Then Xtoc1_b = oTV.Value.ToString
                                    If iIndexXdata = 4 Then Ytoc1_b = oTV.Value.ToString
                                    If iIndexXdata = 5 Then Xtoc2_b = oTV.Value.ToString
                                    If iIndexXdata = 6 Then Ytoc2_b = oTV.Value.ToString
                                    If iIndexXdata = 7 Then Xfiks_b = oTV.Value.ToString
                                    If iIndexXdata = 8 Then Yfiks_b = oTV.Value.ToString
                                    iIndexXdata += 1
                                Next
                                ' The stored lists are brought to the current separator before
                                ' single elements are replaced, so old and new elements agree.
                                Dim brojcanica_b As Double = 0.6
                                If Mid(brojcanica_b.ToString, 2, 1) = "." Then
                                    naziv_netaNova_b = naziv_netaNova_b.Replace(",", ".")
                                    visina_etaze_b = visina_etaze_b.Replace(",", ".")
                                    Xtoc1_b = Xtoc1_b.Replace(",", ".")
                                    Ytoc1_b = Ytoc1_b.Replace(",", ".")
                                    Xtoc2_b = Xtoc2_b.Replace(",", ".")
                                    Ytoc2_b = Ytoc2_b.Replace(",", ".")
                                    Xfiks_b = Xfiks_b.Replace(",", ".")
                                    Yfiks_b = Yfiks_b.Replace(",", ".")
                                End If
                                If Mid(brojcanica_b.ToString, 2, 1) = "," Then
                                    naziv_netaNova_b = naziv_netaNova_b.Replace(".", ",")
                                    visina_etaze_b = visina_etaze_b.Replace(".", ",")
                                    Xtoc1_b = Xtoc1_b.Replace(".", ",")
                                    Ytoc1_b = Ytoc1_b.Replace(".", ",")
                                    Xtoc2_b = Xtoc2_b.Replace(".", ",")
                                    Ytoc2_b = Ytoc2_b.Replace(".", ",")
                                    Xfiks_b = Xfiks_b.Replace(".", ",")
                                    Yfiks_b = Yfiks_b.Replace(".", ",")
                                End If
                                Dim entCurve As DBObject = trans.GetObject(oEnt.ObjectId, OpenMode.ForWrite)
                                'Open the application registry table
                                Dim oRegATbl As RegAppTable
                                oRegATbl = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                                If oRegATbl.Has("SolvoZa_INFO") = False Then
                                    oRegATbl.UpgradeOpen()
                                    Dim oRegAppTblrec As New RegAppTableRecord
                                    oRegAppTblrec.Name = "SolvoZa_INFO"
                                    oRegATbl.Add(oRegAppTblrec)
                                    trans.AddNewlyCreatedDBObject(oRegAppTblrec, True)
                                End If
                                'naziv
                                '*************************************************************************************
                                Dim Lista_b() As String
                                ' Split, replace one element, and join again. With "A;B;C",
                                ' ind_public 1 and the name "X", the result is "A;X;C". If
                                ' ind_public is not below the element count, the assignment raises
                                ' an error that ends at Greska without a commit.
                                Lista_b = naziv_netaNova_b.Split(";"c)
                                Lista_b(ind_public) = Me.TextBox1.Text
                                ' This loop rejoins the elements with ';' in their original order,
                                ' the same result as String.Join.
                                For broj_n As Integer = 0 To UBound(Lista_b)
                                    If broj_n = 0 Then
                                        naziv_netaNova_b = Lista_b(broj_n)
                                    Else
                                        naziv_netaNova_b = naziv_netaNova_b & ";" & Lista_b(broj_n)
                                    End If
                                Next
                                'visina nivoa
                                Lista_b = visina_etaze_b.Split(";"c)
                                ' The height list takes the swapped height string, while the
                                ' ListView column above got the unswapped text.
                                Lista_b(ind_public) = visina_etaze
                                For broj_v As Integer = 0 To UBound(Lista_b)
                                    If broj_v = 0 Then
                                        visina_etaze_b = Lista_b(broj_v)
                                    Else
                                        visina_etaze_b = visina_etaze_b & ";" & Lista_b(broj_v)
                                    End If
                                Next
                                '*****************************************************************************
                                'x1 granica obuhvata
                                Lista_b = Xtoc1_b.Split(";"c)
                                ' The four boundary lists are updated with the same pattern, each
                                ' at index ind_public, so one level's corners stay at one position
                                ' across all lists.
                                Lista_b(ind_public) = Xtocka1
                                For broj_x1 As Integer = 0 To UBound(Lista_b)
                                    If broj_x1 = 0 Then
                                        Xtoc1_b = Lista_b(broj_x1)
                                    Else
                                        Xtoc1_b = Xtoc1_b & ";" & Lista_b(broj_x1)
                                    End If
                                Next
                                'y1 granica obuhvata
                                Lista_b = Ytoc1_b.Split(";"c)
                                Lista_b(ind_public) = Ytocka1
                                For broj_y1 As Integer = 0 To UBound(Lista_b)
                                    If broj_y1 = 0 Then
                                        Ytoc1_b = Lista_b(broj_y1)
                                    Else
                                        Ytoc1_b = Ytoc1_b & ";" & Lista_b(broj_y1)
                                    End If
                                Next
                                'x2 granica obuhvata
                                Lista_b = Xtoc2_b.Split(";"c)
                                Lista_b(ind_public) = Xtocka2
                                For broj_x2 As Integer = 0 To UBound(Lista_b)
                                    If broj_x2 = 0 Then
                                        Xtoc2_b = Lista_b(broj_x2)
                                    Else
                                        Xtoc2_b = Xtoc2_b & ";" & Lista_b(broj_x2)
                                    End If
                                Next
                                'y2 granica obuhvata
                                Lista_b = Ytoc2_b.Split(";"c)
                                Lista_b(ind_public) = Ytocka2
                                For broj_y2 As Integer = 0 To UBound(Lista_b)
                                    If broj_y2 = 0 Then
                                        Ytoc2_b = Lista_b(broj_y2)
                                    Else
                                        Ytoc2_b = Ytoc2_b & ";" & Lista_b(broj_y2)
                                    End If
                                Next
                                'x fiksna tocka nivo
                                Lista_b = Xfiks_b.Split(";"c)
                                ' The fixed point's X and Y lists are updated the same way. Z is
                                ' not stored in XData.
                                Lista_b(ind_public) = Xfiksna_t_nivo
                                For broj_xf As Integer = 0 To UBound(Lista_b)
                                    If broj_xf = 0 Then
                                        Xfiks_b = Lista_b(broj_xf)
                                    Else
                                        Xfiks_b = Xfiks_b & ";" & Lista_b(broj_xf)
                                    End If
                                Next
                                'y fiksna tocka nivo
                                Lista_b = Yfiks_b.Split(";"c)
                                Lista_b(ind_public) = Yfiksna_t_nivo
                                For broj_yf As Integer = 0 To UBound(Lista_b)
                                    If broj_yf = 0 Then
                                        Yfiks_b = Lista_b(broj_yf)
                                    Else
                                        Yfiks_b = Yfiks_b & ";" & Lista_b(broj_yf)
                                    End If
                                Next
                                '*****************************************************************************
                                Dim oType(15) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                                ' The buffer is rebuilt in the same slot order as when the circle
                                ' was created. Slots 9 to 15 are reset to "0".
                                oType.SetValue(New TypedValue(1001, "SolvoZa_INFO"), 0)
                                oType.SetValue(New TypedValue(1000, naziv_netaNova_b), 1) 'naziv
                                oType.SetValue(New TypedValue(1000, visina_etaze_b), 2) 'visina
                                oType.SetValue(New TypedValue(1000, Xtoc1_b), 3) 'Xtoc1
                                oType.SetValue(New TypedValue(1000, Ytoc1_b), 4) 'Ytoc1
                                oType.SetValue(New TypedValue(1000, Xtoc2_b), 5) 'Xtoc2
                                oType.SetValue(New TypedValue(1000, Ytoc2_b), 6) 'Ytoc2
                                oType.SetValue(New TypedValue(1000, Xfiks_b), 7) 'XfiksnaNivo
                                oType.SetValue(New TypedValue(1000, Yfiks_b), 8) 'YfiksnaNivo
                                oType.SetValue(New TypedValue(1000, "0"), 9)
                                oType.SetValue(New TypedValue(1000, "0"), 10)
                                oType.SetValue(New TypedValue(1000, "0"), 11)
                                oType.SetValue(New TypedValue(1000, "0"), 12)
                                oType.SetValue(New TypedValue(1000, "0"), 13)
                                oType.SetValue(New TypedValue(1000, "0"), 14)
                                oType.SetValue(New TypedValue(1000, "0"), 15)
                                Dim AppValue As New ResultBuffer(oType)
                                entCurve.XData = AppValue
                            End If
                        Next
                    End If
                    ' All replaced lists on all circles are committed together.
                    trans.Commit()
                    trans.Dispose()
                End Using
            End Using
        End If
        ' Only a run that passes every check, without an error, reaches this line and hides the
        ' dialog.
        Me.Hide()
        Exit Sub
' Reached only through On Error GoTo. After Ispuni_Listview the sub ends and the dialog stays
' visible.
Greska:
        MsgBox(Err.Description, , Naziv_aplikacije)
        ' The list rows are changed before the transaction starts, so after a failure this refill
        ' is what brings them back in line with what the drawing holds.
        Ispuni_Listview()
    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' Shown is raised only the first time the form is displayed. The later Show calls after Hide
    ''' keep the images and position set here.
    ''' </summary>
    Private Sub Form1_Nivo_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim myimage2 As System.Drawing.Image = My.Resources.potvrdi
        ' The resized images give the confirm and close buttons icons, set in code when the form
        ' is first shown.
        Me.Button3.Image = ResizeImageForButton(myimage2, Me.Button3, 30)
        Me.Button3.ImageAlign = ContentAlignment.MiddleCenter
        Me.Button3.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim myimage3 As System.Drawing.Image = My.Resources.zatvori
        Me.Button2.Image = ResizeImageForButton(myimage3, Me.Button2, 30)
        Me.Button2.ImageAlign = ContentAlignment.MiddleCenter
        Me.Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        ' Finds the screen that holds the palette, so the dialog is centred on the same monitor.
        Dim myform_screen1 As Screen = Screen.FromControl(Module1_WD.mypalleteWD)
        Dim allScreens As Screen() = Screen.AllScreens
        For Each myscreen As Screen In allScreens
            ' Screens are matched by their ToString text.
            If myscreen.ToString = myform_screen1.ToString Then
                Me.StartPosition = FormStartPosition.Manual
                ' The '/' operator divides as Double and the result is converted to Integer. For a
                ' working area 1040 high and a form 300 high, this gives 520 - 150 = 370.
                Dim h_screen As Integer = myscreen.WorkingArea.Height / 2 - Me.Height / 2
                Dim w_screen As Integer = myscreen.WorkingArea.Width / 2 - Me.Width / 2
                ' The offset is added to the screen's WorkingArea origin, so the position lands on
                ' that screen's working area in multi-screen setups and beside a docked taskbar.
                Me.Location = myscreen.WorkingArea.Location + New Point(w_screen, h_screen)
                Exit For
            End If
        Next
        ' Removing the control box leaves Button2 and Button3 as the only ways to dismiss the
        ' dialog, and both of them hide the form.
        Me.ControlBox = False
    End Sub
End Class
