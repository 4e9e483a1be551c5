Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput

Partial Public Class Form_brojac1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts the selected network into frm_b_pub.DataGridView1 and shows it. The steps are: check
    ''' the installation type, pick the label prefix, let the user select, and read every entity
    ''' once for endpoints, lengths and block keys. Then each line end is walked to decide its LUK,
    ''' T komad, X komad and Redukcija entries, and all lists are merged into grid rows keyed by
    ''' label.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' One installation type must be chosen. RadioButton3, 4 and 5 decide which of the SAN, TEH
        ' and HID layers take part and which label prefix is used. This check runs before the grid
        ' is cleared and the form is hidden.
        If RadioButton3.Checked = False And RadioButton4.Checked = False And RadioButton5.Checked = False Then
            ' Turns a selection of tagged lines and blocks into a material table and changes no
            ' entity; the results go only to frm_b_pub.DataGridView1. Button2_Click holds two
            ' near-copies of one pipeline: RadioButton2 measures lines in space, and RadioButton1
            ' measures them in plan and adds a fixed length per VERTIKALA or PROMJENA_VISINE
            ' block. RadioButton3 to 5 act in both copies as a layer filter and as the choice of
            ' label prefix. In each copy, the first pass fills parallel lists of endpoints, ids
            ' and sizes, and the second pass uses them up by nulling ids, so the passes must run
            ' in that order over one set of lists. lezi_na_cijevi is called only from the second
            ' passes, to decide whether a lone line end is a T komad on another line.
            MsgBox("Odaberite vrstu vodovoda!", , Naziv_aplikacije)
            ' Returning here leaves the grid and this form as they were, because the clearing and
            ' hiding come after this check. The user can choose a type and press again.
            Exit Sub
        End If
        ' The grid is emptied before anything is written. The row-filling code relies on this,
        ' because it writes each newly added row at index i9, counting from 0.
        frm_b_pub.DataGridView1.Rows.Clear()
        ' The form is hidden before the selection prompt. No path through this handler shows it
        ' again, including the early exits and the Greska block.
        Me.Hide()
        ' From here on, a runtime error (a size that CDbl cannot read, an index past the end of a
        ' list, a failed grid write) ends the count at Greska with a message.
        On Error GoTo Greska
        ' sloj, sloj_tel and sloj_hid hold the prefixes for the SAN, TEH and HID types. Only
        ' sloj_tip, copied from one of them below, appears in the row labels. Both branches read
        ' it, so the prefix chosen here applies to every row except the fixture rows, which have
        ' fixed labels.
        Dim sloj As String = "d"

        Dim sloj_tel As String = "d"
        Dim sloj_hid As String = "d"
        Dim sloj_tip As String = "d"

        ' For each installation type, the label prefix is "d" when the matching
        ' CIJEV_SUFIKS_PROFILA_* value is "d", and "fi" for any other value. It sits between the
        ' row word and the size, as in "CIJEV d25" or "LUK fi32".
        If CIJEV_SUFIKS_PROFILA_SAN = "d" Then
            sloj = "d"
        Else
            sloj = "fi"
        End If
        If CIJEV_SUFIKS_PROFILA_TEH = "d" Then
            sloj_tel = "d"
        Else
            sloj_tel = "fi"
        End If
        If CIJEV_SUFIKS_PROFILA_HID = "d" Then
            sloj_hid = "d"
        Else
            sloj_hid = "fi"
        End If
        ' If more than one of the three is checked, the later test wins: RadioButton5 over
        ' RadioButton4 over RadioButton3.
        If RadioButton3.Checked = True Then sloj_tip = sloj
        If RadioButton4.Checked = True Then sloj_tip = sloj_tel
        If RadioButton5.Checked = True Then sloj_tip = sloj_hid

        ' This branch measures pipe length in three dimensions from the line coordinates. The
        ' RadioButton1 branch below repeats the same counting with plan lengths. A change to the
        ' shared rules has to be made in both branches.
        If RadioButton2.Checked = True Then

            Dim alltxt As String

            Dim doc As Document
            Dim db As Database
            Dim ed As Bricscad.EditorInput.Editor
            Dim ppo As Bricscad.EditorInput.PromptPointOptions

            Dim values() As TypedValue
            Dim filter As Bricscad.EditorInput.SelectionFilter
            Dim res As PromptSelectionResult

            Dim rbfBitransom As Teigha.DatabaseServices.ResultBuffer

            ' cijev_x_a receives the sizes of all ends met at one point, split from cijev_HIV or
            ' cijev_HIV4 at ";". Its UBound is the number of ends there minus one, and that is
            ' what the fitting rules test: 1 for a LUK, 2 for a T komad, 3 for an X komad.
            Dim cijev_x_a() As String
            ' cijev_HIV and qedc describe the start point of the line being walked. cijev_HIV
            ' holds the sizes of all ends claimed there, joined with ";", and qedc holds how many
            ' of those ends belong to other lines. Both are reset for every entity at the top of
            ' the second pass.
            Dim cijev_HIV As String = ""
            Dim qedc As Integer

            ' i9 has two roles in turn. It is the loop counter of the reducer table lookup in the
            ' second pass, and later the index of the next grid row. The reset to 0 before row
            ' filling is what turns it from one into the other.
            Dim i9 As Integer
            ' During row filling, i flags whether a row with the wanted label already exists: 1
            ' means the value was merged into that row, 0 means a new row must be opened.
            Dim i As Integer

            Dim idc As Integer
            ' hidra and wcs, like most block lists here, are tallies. Each matching block adds the
            ' value 1, and only Count reaches the grid. vodomjer instead keeps each block's size
            ' as a number, so its rows can be split by size.
            Dim hidra As New List(Of Double)
            Dim wcs As New List(Of Double)
            Dim vodomjer As New List(Of Double)

            ' vrsta_lista keeps the size text of each VENTIL block, one entry per block. Repeated
            ' sizes become one row whose count is the number of entries.
            Dim vrsta_lista As New List(Of String)
            Dim pisoar_lista As New List(Of Double)
            Dim bidet_lista As New List(Of Double)
            Dim tus_lista As New List(Of Double)
            Dim kade_lista As New List(Of Double)
            Dim jakuzzi_lista As New List(Of Double)
            Dim umivaonik_lista As New List(Of Double)
            Dim ves_masina_lista As New List(Of Double)
            Dim sud_masina_lista As New List(Of Double)
            Dim sudoper_lista As New List(Of Double)
            Dim trocadero_lista As New List(Of Double)
            Dim holender_lista As New List(Of Double)
            Dim bojler_lista As New List(Of Double)

            Dim alltxt1 As String
            ' cijev_dh and cijev_dg hold the larger and the smaller size of the pair being
            ' reduced. Every reducer label is built as cijev_dh + "/" + cijev_dg, larger first,
            ' which is also the order of every pair in the reducer table.
            Dim cijev_dg As String
            Dim cijev_dh As String
            ' xzd indexes lista4 while reducers are added for the smaller ends of a T komad or X
            ' komad. It runs from 0 to 1 for three ends and from 0 to 2 for four.
            Dim xzd As Integer

            ' cijev_HIV4 and qedc4 are the end-point counterparts of cijev_HIV and qedc. They are
            ' kept apart so that both ends of one line can be classified during a single visit,
            ' without the start-point results mixing into the end-point ones.
            Dim cijev_HIV4 As String = ""
            Dim qedc4 As Integer

            Dim cijev_gr2 As New List(Of String)
            Dim udalj2 As New List(Of Double)

            ' i92 is reused as well. It is the scan index over lista_id, then the found flag of
            ' the reducer lookup between the two scans, and during row filling the index over each
            ' output list. Each new role starts only after the previous loop over i92 has
            ' finished.
            Dim i92 As Integer
            Dim nizx As ObjectIdCollection
            Dim trans As Transaction
            Dim bt As BlockTable
            Dim btr As BlockTableRecord

            Dim obj As Object
            Dim ent As Entity

            ' The six coordinates are overwritten for each line. They serve only the zero-length
            ' test and the length arithmetic of the current line, so no value carries over from
            ' one line to the next.
            Dim startpointX As Double = 0
            Dim startpointY As Double = 0
            Dim startpointZ As Double = 0
            Dim endpointX As Double = 0
            Dim endpointY As Double = 0
            Dim endpointZ As Double = 0
            Dim l As Line

            ' cijevc is only ever 0.6, so that its text shows the decimal separator of the current
            ' culture.
            Dim cijevc As Double

            ' lezi_na_cijevi walks pomocna_lista_x two entries at a time, as the start and end of
            ' one line. The list is never shrunk or reordered, and claiming a point changes only
            ' lista_id. So a line whose ends are all claimed still counts as a span in that test.
            Dim pomocna_lista_x As New List(Of Point3d)
            Dim lista_id As New List(Of ObjectId)
            Dim cijev_tocke As New List(Of String)
            Dim pomocna_lista_x3 As New List(Of String)
            Dim pomocna_lista_x4 As New List(Of String)
            ' These four lists are the output of the second pass. Each entry is one fitting,
            ' holding a size text, or the larger/smaller text for a reducer. Repeated entries are
            ' how several equal fittings are counted; the row-filling loops turn the repeats into
            ' counts per label.
            Dim redukcija_lista As New List(Of String)
            Dim cijev_lista As New List(Of String)
            Dim t_lista As New List(Of String)
            Dim x_lista As New List(Of String)
            Dim dimenzije_d1 As New List(Of String)
            Dim dimenzije_d2 As New List(Of String)

            ' Reducer table. dimenzije_d1 and dimenzije_d2 are parallel lists, and entry i is one
            ' reducer from dimenzije_d1(i) down to dimenzije_d2(i), always larger first. There are
            ' 23 pairs, from 25/20 up to 110/90. Items must be added to both lists in step, or
            ' every pair after the gap shifts. The lookup compares text, so sizes must be written
            ' exactly as they appear in the XData. The chain rules further down only produce pairs
            ' that are in this table.
            dimenzije_d1.Add("25")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("32")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("32")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("40")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("40")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("40")
            dimenzije_d2.Add("32")
            ' 50 reduces directly to every smaller size from 20 to 40. No chain is needed from 50
            ' or any smaller size.
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("32")
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("40")
            ' 63 has direct pairs down to 25 but not to 20. 63 to 20 is entered further down as
            ' the chain 63/25 and 25/20.
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("32")
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("40")
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("50")
            ' 75 pairs reach only 40, 50 and 63. 75 down to 20, 25 or 32 is entered as a chain
            ' through 40.
            dimenzije_d1.Add("75")
            dimenzije_d2.Add("40")
            dimenzije_d1.Add("75")
            dimenzije_d2.Add("50")
            dimenzije_d1.Add("75")
            dimenzije_d2.Add("63")
            ' 90 pairs reach 50, 63 and 75. Smaller targets are entered as chains through 50.
            dimenzije_d1.Add("90")
            dimenzije_d2.Add("50")
            dimenzije_d1.Add("90")
            dimenzije_d2.Add("63")
            dimenzije_d1.Add("90")
            dimenzije_d2.Add("75")
            ' 110 pairs reach 63, 75 and 90. 110 down to 50 or less chains through 63, and 110 to
            ' 20 also passes through 25.
            dimenzije_d1.Add("110")
            dimenzije_d2.Add("63")
            dimenzije_d1.Add("110")
            dimenzije_d2.Add("75")
            dimenzije_d1.Add("110")
            dimenzije_d2.Add("90")

            alltxt = Timedate()

            ' The document that is active at the click is the one counted. Its editor asks for the
            ' selection, and its database supplies the transaction for both passes.
            doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            ed = doc.Editor
            db = doc.Database

            ppo = New Bricscad.EditorInput.PromptPointOptions("")
            ' The selection filter keeps only entities that carry XData registered to "SolvoZa" and
            ' are either a block reference (INSERT) or a line. The "<or" and "or>" entries bracket
            ' the two type tests, and the application-name test outside them applies to both.
            values = New TypedValue(4) {}
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"), 0)
            values.SetValue(New TypedValue(DxfCode.Operator, "<or"), 1)
            values.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 2)
            values.SetValue(New TypedValue(DxfCode.Start, "Line,"), 3)
            values.SetValue(New TypedValue(DxfCode.Operator, "or>"), 4)
            filter = New Bricscad.EditorInput.SelectionFilter(values)
            ' The editor drops entities that fail the filter, so both passes meet only block
            ' references and lines carrying "SolvoZa" data. If the user cancels, the status is not
            ' OK and both passes are skipped.
            res = ed.GetSelection(filter)

            ' When the selection is cancelled or empty, no transaction is started and every list
            ' stays empty. The empty check after this block then leaves without filling the grid.
            If res.Status = PromptStatus.OK Then

                nizx = New ObjectIdCollection()

                ' This collection fixes the order in which both passes walk the entities. The
                ' order decides which line claims a shared point first, and with it which size
                ' text is listed first there. It does not change how many ends meet at that point.
                nizx = New ObjectIdCollection(res.Value.GetObjectIds())

                ' One transaction serves both passes. If a runtime error stops the count midway,
                ' it is still the top transaction when Greska looks for one to dispose.
                trans = db.TransactionManager.StartTransaction

                bt = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                btr = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' First pass: each selected entity is read once. Lines record both endpoints and
                ' their length, and block references are only tallied by key. Junctions cannot be
                ' worked out in this pass, because the second pass needs the endpoints of every
                ' selected line, including lines that come later in the selection.
                For Each obj In nizx

                    ' Each selected id is opened for read once per pass, and nothing is written to
                    ' these entities. The cast holds because the filter admits only lines and
                    ' block references.
                    ent = CType(trans.GetObject(obj, OpenMode.ForRead), Entity)

                    ' Layer filter: entities on the SAN, TEH or HID layers are dropped unless
                    ' their installation type is the one chosen. Entities on any other layer pass
                    ' whatever type is chosen. The test runs before the type check, so it applies
                    ' to lines and blocks alike.
                    If RadioButton3.Checked = False Then
                        ' Example: with only RadioButton4 checked, a line on SolvoZa_SAN_TL_VOD is
                        ' skipped and a line on SolvoZa_TEH_TL_VOD goes on. A line on any layer
                        ' outside these seven names also goes on, whichever type is checked.
                        If ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton4.Checked = False Then
                        If ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton5.Checked = False Then
                        If ent.Layer = "SolvoZa_HID_VOD" Then
                            Continue For
                        End If
                    End If

                    ' Lines feed the length lists and the endpoint lists. A block reference fails
                    ' this test and is handled by the block test further down.
                    If TypeOf (ent) Is Teigha.DatabaseServices.Line Then

                        l = CType(ent, Teigha.DatabaseServices.Line)

                        ' A line without "SolvoZa" XData ends the whole command. The transaction is
                        ' disposed without commit, the grid stays cleared and no dialog is shown.
                        rbfBitransom = l.GetXDataForApplication("SolvoZa")
                        If (rbfBitransom Is Nothing) Then
                            trans.Dispose()
                            Exit Sub
                        End If

                        ' Every slot starts as "0". A buffer with fewer than five entries leaves
                        ' the size key at "0", and the line is then counted under size 0, for
                        ' example as "CIJEV d0", and its ends join at that size.
                        Dim vrsta_vacc As String = "0"
                        Dim kolicina_vacc As String = "0"

                        Dim unesi_zac As String = "0"
                        Dim tip_razvoda_vacc As String = "0"
                        Dim vrsta_proiz_cacc As String = "0"
                        Dim debljina_cacc As String = "0"
                        Dim cijev_dg_acc As String = "0"
                        Dim cijev_dh_acc As String = "0"
                        Dim mat_dg_acc As String = "0"
                        Dim mat_dh_acc As String = "0"

                        Dim grupaa As String = "0"
                        Dim tipa As String = "0"
                        Dim veli_al As String = "0"
                        Dim veli_az As String = "0"
                        Dim dodatak_a As String = "0"
                        Dim dodatak_b As String = "0"

                        ' XData fields are taken purely by their position in the buffer, and the
                        ' variable names only label the slots. For lines, only position 4
                        ' (vrsta_proiz_cacc) is used further on, as the size key of the pipe. A
                        ' shorter buffer leaves the remaining fields at "0", and entries after
                        ' position 15 are ignored.
                        Dim indeks As Integer = 0
                        ' Each value is turned into text with ToString, whatever its DXF code. It
                        ' lands in its slot by position alone, so inserting or removing one entry
                        ' in the stored buffer shifts every later field into the wrong variable.
                        For Each reba As TypedValue In rbfBitransom
                            If indeks = 0 Then vrsta_vacc = reba.Value.ToString
                            If indeks = 1 Then kolicina_vacc = reba.Value.ToString
                            If indeks = 2 Then unesi_zac = reba.Value.ToString
                            If indeks = 3 Then tip_razvoda_vacc = reba.Value.ToString
                            If indeks = 4 Then vrsta_proiz_cacc = reba.Value.ToString
                            If indeks = 5 Then debljina_cacc = reba.Value.ToString
                            If indeks = 6 Then cijev_dg_acc = reba.Value.ToString
                            If indeks = 7 Then cijev_dh_acc = reba.Value.ToString
                            If indeks = 8 Then mat_dg_acc = reba.Value.ToString
                            If indeks = 9 Then mat_dh_acc = reba.Value.ToString
                            If indeks = 10 Then grupaa = reba.Value.ToString
                            If indeks = 11 Then tipa = reba.Value.ToString
                            If indeks = 12 Then veli_al = reba.Value.ToString
                            If indeks = 13 Then veli_az = reba.Value.ToString
                            If indeks = 14 Then dodatak_a = reba.Value.ToString
                            If indeks = 15 Then dodatak_b = reba.Value.ToString
                            indeks += 1
                        Next
                        ' CStr(0.6) gives "0.6" or "0,6" depending on the current culture, so its
                        ' second character is the decimal separator in use. Every field is
                        ' rewritten to that separator before CDbl reads it. For example, a stored
                        ' "2.5" becomes "2,5" under a comma culture and still parses as 2.5.
                        alltxt1 = CStr(0.6)
                        ed = doc.Editor
                        ' Under a dot culture every comma becomes a dot, so a stored "2,5" reads
                        ' as "2.5". If the second character is neither a dot nor a comma, both
                        ' blocks are skipped and the fields stay as stored.
                        If Mid(alltxt1, 2, 1) = "." Then
                            vrsta_vacc = vrsta_vacc.Replace(",", ".")
                            kolicina_vacc = kolicina_vacc.Replace(",", ".")
                            unesi_zac = unesi_zac.Replace(",", ".")
                            tip_razvoda_vacc = tip_razvoda_vacc.Replace(",", ".")
                            vrsta_proiz_cacc = vrsta_proiz_cacc.Replace(",", ".")
                            debljina_cacc = debljina_cacc.Replace(",", ".")
                            cijev_dg_acc = cijev_dg_acc.Replace(",", ".")
                            cijev_dh_acc = cijev_dh_acc.Replace(",", ".")
                            mat_dg_acc = mat_dg_acc.Replace(",", ".")
                            mat_dh_acc = mat_dh_acc.Replace(",", ".")
                            grupaa = grupaa.Replace(",", ".")
                            tipa = tipa.Replace(",", ".")
                            veli_al = veli_al.Replace(",", ".")
                            veli_az = veli_az.Replace(",", ".")
                            dodatak_a = dodatak_a.Replace(",", ".")
                            dodatak_b = dodatak_b.Replace(",", ".")
                        End If
                        If Mid(alltxt1, 2, 1) = "," Then
                            vrsta_vacc = vrsta_vacc.Replace(".", ",")
                            kolicina_vacc = kolicina_vacc.Replace(".", ",")
                            unesi_zac = unesi_zac.Replace(".", ",")
                            tip_razvoda_vacc = tip_razvoda_vacc.Replace(".", ",")
                            vrsta_proiz_cacc = vrsta_proiz_cacc.Replace(".", ",")
                            debljina_cacc = debljina_cacc.Replace(".", ",")
                            cijev_dg_acc = cijev_dg_acc.Replace(".", ",")
                            cijev_dh_acc = cijev_dh_acc.Replace(".", ",")
                            mat_dg_acc = mat_dg_acc.Replace(".", ",")
                            mat_dh_acc = mat_dh_acc.Replace(".", ",")
                            grupaa = grupaa.Replace(".", ",")
                            tipa = tipa.Replace(".", ",")
                            veli_al = veli_al.Replace(".", ",")
                            veli_az = veli_az.Replace(".", ",")
                            dodatak_a = dodatak_a.Replace(".", ",")
                            dodatak_b = dodatak_b.Replace(".", ",")
                        End If

                        ' These copies feed only the zero-length test below. The length is
                        ' computed from coordinates read again after the endpoint lists are
                        ' filled.
                        startpointX = l.StartPoint.X
                        startpointY = l.StartPoint.Y
                        startpointZ = l.StartPoint.Z
                        endpointX = l.EndPoint.X
                        endpointY = l.EndPoint.Y
                        endpointZ = l.EndPoint.Z

                        ' Zero-length lines are left out entirely: they record no endpoints and no
                        ' length. The second pass skips them with the same exact test, which keeps
                        ' both passes working on the same set of lines.
                        If startpointX = endpointX And startpointY = endpointY And startpointZ = endpointZ Then
                            Continue For
                        End If

                        ' Three parallel lists with two entries per line, added in the same order.
                        ' The start point goes at an even index and the end point at the next odd
                        ' index, each with the line's ObjectId and its size text. The second pass
                        ' walks all three by one shared index and marks a claimed entry by setting
                        ' its lista_id slot to Null. The three lists must always grow together.
                        pomocna_lista_x.Add(l.StartPoint)
                        ' Both entries of a line carry the same ObjectId. In the second pass this
                        ' is how a line recognises its own two ends among all the others.
                        lista_id.Add(l.ObjectId)
                        cijev_tocke.Add(vrsta_proiz_cacc)
                        pomocna_lista_x.Add(l.EndPoint)
                        lista_id.Add(l.ObjectId)
                        cijev_tocke.Add(vrsta_proiz_cacc)

                        startpointX = l.StartPoint.X
                        endpointX = l.EndPoint.X
                        startpointY = l.StartPoint.Y
                        endpointY = l.EndPoint.Y
                        startpointZ = l.StartPoint.Z
                        endpointZ = l.EndPoint.Z

                        ' This is the length in three dimensions, Z included. Example: from
                        ' (0,0,0) to (300,400,1200) the distance is sqrt(300² + 400² + 1200²) =
                        ' 1300, and times 0.01 that is 13.00. Each line is rounded to two decimals
                        ' on its own, so a table total is a sum of rounded values.
                        Dim e1 As Double = startpointX - endpointX
                        Dim e2 As Double = startpointY - endpointY
                        Dim e3 As Double = startpointZ - endpointZ

                        Dim eHelp As Double = 2
                        Dim pot_e1 As Double = Math.Pow(e1, eHelp)
                        Dim pot_e2 As Double = Math.Pow(e2, eHelp)
                        Dim pot_e3 As Double = Math.Pow(e3, eHelp)
                        Dim subtotal As Double = pot_e1 + pot_e2 + pot_e3

                        Dim udalj As Double = Math.Sqrt(subtotal)

                        Dim dec_inc As Double = udalj * 0.01
                        ' With two digits, Math.Round rounds a tie to the even digit, so an exact
                        ' 1.125 becomes 1.12 and 1.375 becomes 1.38.
                        Dim tlocr2a As Double = Math.Round(dec_inc, 2)

                        ' udalj2 and cijev_gr2 are parallel: entry i is the rounded length of one
                        ' line and its size key. They are later summed into the "CIJEV" row of
                        ' that size.
                        udalj2.Add(tlocr2a)
                        cijev_gr2.Add(vrsta_proiz_cacc)

                    End If

                    ' Block references are only counted by their key. They never enter the
                    ' endpoint lists, so a block placed at a joint does not change which fitting
                    ' the joint gets.
                    If TypeOf (ent) Is Teigha.DatabaseServices.BlockReference Then

                        Dim blokref As Teigha.DatabaseServices.BlockReference = CType(ent, Teigha.DatabaseServices.BlockReference)

                        Dim rbfBiB As Teigha.DatabaseServices.ResultBuffer
                        ' The block is asked for the data of the same application that the
                        ' selection filter required.
                        rbfBiB = blokref.GetXDataForApplication("SolvoZa")

                        If (rbfBiB Is Nothing) Then
                            ' A block reference without "SolvoZa" XData ends the whole command in
                            ' the same way as a line without it.
                            trans.Dispose()
                            Exit Sub
                        End If

                        ' As with lines, every slot starts at "0". A block whose buffer is too
                        ' short to hold a key ends with key "0" and matches none of the key tests
                        ' below, so it adds nothing.
                        Dim vrsta_v As String = "0"
                        Dim kolicina_v As String = "0"

                        Dim unesi_z As String = "0"
                        Dim tip_razvoda_v As String = "0"
                        Dim vrsta_proiz_c As String = "0"
                        Dim debljina_c As String = "0"
                        Dim cijev_dg_ac As String = "0"
                        Dim cijev_dh_ac As String = "0"
                        Dim mat_dg_ac As String = "0"
                        Dim mat_dh_ac As String = "0"

                        Dim grupaba As String = "0"
                        Dim tipaba As String = "0"
                        Dim veli_al1 As String = "0"
                        Dim veli_az1 As String = "0"
                        Dim dodatak_a1 As String = "0"
                        Dim dodatak_b1 As String = "0"

                        Dim brojaka As Integer = 0
                        ' Block references use a different order from lines. Here position 2 is
                        ' the element key (vrsta_proiz_c) and position 4 is unesi_z, the size used
                        ' for VENTIL and VODOMJER rows. The two read loops cannot be swapped for
                        ' one another.
                        For Each rea As TypedValue In rbfBiB
                            ' In the buffer Form_VRSTA_SAN writes, position 0 is the application
                            ' name, position 2 the kind and position 3 a count. The tallies below
                            ' read only the kind, so each block adds one whatever count it stores.
                            If brojaka = 0 Then vrsta_v = rea.Value.ToString
                            If brojaka = 1 Then kolicina_v = rea.Value.ToString
                            If brojaka = 2 Then vrsta_proiz_c = rea.Value.ToString
                            If brojaka = 3 Then tip_razvoda_v = rea.Value.ToString
                            If brojaka = 4 Then unesi_z = rea.Value.ToString
                            If brojaka = 5 Then debljina_c = rea.Value.ToString
                            If brojaka = 6 Then cijev_dg_ac = rea.Value.ToString
                            If brojaka = 7 Then cijev_dh_ac = rea.Value.ToString
                            If brojaka = 8 Then mat_dg_ac = rea.Value.ToString
                            If brojaka = 9 Then mat_dh_ac = rea.Value.ToString
                            If brojaka = 10 Then grupaba = rea.Value.ToString
                            If brojaka = 11 Then tipaba = rea.Value.ToString
                            If brojaka = 12 Then veli_al1 = rea.Value.ToString
                            If brojaka = 13 Then veli_az1 = rea.Value.ToString
                            If brojaka = 14 Then dodatak_a1 = rea.Value.ToString
                            If brojaka = 15 Then dodatak_b1 = rea.Value.ToString

                            brojaka += 1
                        Next

                        ' Separator detection works the same way as for lines, here through
                        ' cijevc.ToString.
                        cijevc = 0.6
                        ed = doc.Editor
                        If Mid(cijevc.ToString, 2, 1) = "." Then
                            vrsta_v = vrsta_v.Replace(",", ".")
                            kolicina_v = kolicina_v.Replace(",", ".")
                            unesi_z = unesi_z.Replace(",", ".")
                            tip_razvoda_v = tip_razvoda_v.Replace(",", ".")
                            vrsta_proiz_c = vrsta_proiz_c.Replace(",", ".")
                            debljina_c = debljina_c.Replace(",", ".")
                            cijev_dg_ac = cijev_dg_ac.Replace(",", ".")
                            cijev_dh_ac = cijev_dh_ac.Replace(",", ".")
                            mat_dg_ac = mat_dg_ac.Replace(",", ".")
                            mat_dh_ac = mat_dh_ac.Replace(",", ".")
                            grupaba = grupaba.Replace(",", ".")
                            tipaba = tipaba.Replace(",", ".")
                            veli_al1 = veli_al1.Replace(",", ".")
                            veli_az1 = veli_az1.Replace(",", ".")
                            dodatak_a1 = dodatak_a1.Replace(",", ".")
                            dodatak_b1 = dodatak_b1.Replace(",", ".")
                        End If
                        If Mid(cijevc.ToString, 2, 1) = "," Then
                            vrsta_v = vrsta_v.Replace(".", ",")
                            kolicina_v = kolicina_v.Replace(".", ",")
                            unesi_z = unesi_z.Replace(".", ",")
                            tip_razvoda_v = tip_razvoda_v.Replace(".", ",")
                            vrsta_proiz_c = vrsta_proiz_c.Replace(".", ",")
                            debljina_c = debljina_c.Replace(".", ",")
                            cijev_dg_ac = cijev_dg_ac.Replace(".", ",")
                            cijev_dh_ac = cijev_dh_ac.Replace(".", ",")
                            mat_dg_ac = mat_dg_ac.Replace(".", ",")
                            mat_dh_ac = mat_dh_ac.Replace(".", ",")
                            grupaba = grupaba.Replace(".", ",")
                            tipaba = tipaba.Replace(".", ",")
                            veli_al1 = veli_al1.Replace(".", ",")
                            veli_az1 = veli_az1.Replace(".", ",")
                            dodatak_a1 = dodatak_a1.Replace(".", ",")
                            dodatak_b1 = dodatak_b1.Replace(".", ",")
                        End If

                        ' Each block matches at most one key. A block with any other key adds
                        ' nothing. VENTIL and VODOMJER keep unesi_z so that their rows are split
                        ' by size. The other lists only need their Count.
                        If vrsta_proiz_c = "VENTIL" Then
                            ' VENTIL sizes are kept as text. "25" and "25.0" therefore end up in
                            ' two separate rows.
                            vrsta_lista.Add(unesi_z)
                        End If
                        If vrsta_proiz_c = "HIDRANT" Then
                            ' The stored value 1 is never read. Only hidra.Count is written to the
                            ' grid.
                            hidra.Add(1)
                        End If
                        If vrsta_proiz_c = "VODOMJER" Then
                            ' vodomjer is a List(Of Double), so unesi_z is converted to a number
                            ' on Add. A value that does not parse ends the count at Greska.
                            vodomjer.Add(unesi_z)
                        End If
                        ' Key tests compare the whole text exactly, so a key with a trailing space
                        ' or any other spelling is counted nowhere. The thirteen fixture keys are
                        ' the same words Form_VRSTA_SAN offers as kinds, so a kind set there is
                        ' counted here.
                        If vrsta_proiz_c = "WC" Then
                            wcs.Add(1)
                        End If
                        If vrsta_proiz_c = "PISOAR" Then
                            pisoar_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "BIDE" Then
                            bidet_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "TUS" Then
                            tus_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "KADA" Then
                            kade_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "JAKUZZI" Then
                            jakuzzi_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "UMIVAONIK" Then
                            umivaonik_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "VES_MASINA" Then
                            ves_masina_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "SUD_MASINA" Then
                            sud_masina_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "SUDOPER" Then
                            sudoper_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "TROCADERO" Then
                            trocadero_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "HOLENDER" Then
                            holender_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "BOJLER" Then
                            bojler_lista.Add(1)
                        End If

                    End If
                Next

                ' Second pass: the fitting at each line end is worked out. Only lines take part.
                ' The endpoint lists from the first pass are used up as points get claimed, so
                ' this pass must not be run twice over the same lists.
                For Each obj In nizx

                    ' Both counters and both size strings are reset for every entity, so a line
                    ' never inherits the previous line's values. A block reference passes through
                    ' with them reset and adds nothing.
                    qedc = 0
                    qedc4 = 0

                    cijev_HIV = ""
                    cijev_HIV4 = ""

                    ' The entity is opened again through the same transaction. What the first pass
                    ' learned reaches this pass only through the shared lists.
                    ent = CType(trans.GetObject(obj, OpenMode.ForRead), Entity)

                    ' These tests must stay identical to the ones in the first pass. A line that
                    ' passed here without having been recorded there would have no own entries in
                    ' lista_id.
                    If RadioButton3.Checked = False Then
                        If ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton4.Checked = False Then
                        If ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton5.Checked = False Then
                        If ent.Layer = "SolvoZa_HID_VOD" Then
                            Continue For
                        End If
                    End If

                    ' Block references drop out here. Only lines take part in the endpoint walk.
                    If TypeOf (ent) Is Teigha.DatabaseServices.Line Then

                        l = CType(ent, Teigha.DatabaseServices.Line)

                        ' As in the first pass, these copies serve only the zero-length test.
                        startpointX = l.StartPoint.X
                        startpointY = l.StartPoint.Y
                        startpointZ = l.StartPoint.Z
                        endpointX = l.EndPoint.X
                        endpointY = l.EndPoint.Y
                        endpointZ = l.EndPoint.Z

                        ' A zero-length line has no entries in lista_id. Without this skip it
                        ' would still claim the other ends lying on its single point and classify
                        ' that joint with its own size missing.
                        If startpointX = endpointX And startpointY = endpointY And startpointZ = endpointZ Then
                            Continue For
                        End If

                        ' Start-point scan. It gathers every recorded endpoint that lies exactly
                        ' on this line's start point and is still unclaimed. Each one adds its
                        ' size to cijev_HIV, and its lista_id slot is set to ObjectId.Null. The
                        ' line's own start entry is claimed too but does not raise qedc, so qedc
                        ' ends up as the number of other line ends at this point. Example: a start
                        ' point shared with two other lines gives three sizes in list order, such
                        ' as "32;25;25", and qedc = 2.
                        For i92 = 0 To lista_id.Count - 1
                            ' These are the line's own entries. Only the one equal to the start
                            ' point is claimed here. The end entry has other coordinates, because
                            ' zero-length lines were skipped, so it stays for the end-point scan.
                            ' If another line has already claimed this point, the own entry is
                            ' Null, fails this test, and is skipped in the Else branch. cijev_HIV
                            ' then stays empty and nothing is added for this point.
                            If lista_id(i92) = l.ObjectId Then

                                ' The three nested tests are an exact Point3d match, axis by axis.
                                ' A mismatch on any axis leaves the slot as it is.
                                If l.StartPoint.X = pomocna_lista_x.Item(i92).X Then
                                    If l.StartPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                        If l.StartPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                            ' Claiming the own start entry keeps a later line from
                                            ' counting this end as one of its neighbours.
                                            lista_id(i92) = ObjectId.Null

                                            ' Sizes join cijev_HIV in list order, so the own size
                                            ' is not always first. The rules below pick the larger
                                            ' or largest size by value, and the order only decides
                                            ' which text a label takes when sizes are equal.
                                            If cijev_HIV = "" Then
                                                cijev_HIV = cijev_tocke.Item(i92)
                                            Else
                                                cijev_HIV = cijev_HIV + ";" + cijev_tocke.Item(i92)
                                            End If
                                        End If
                                    End If
                                End If

                            Else
                                ' A slot that an earlier scan has already claimed is ignored, even
                                ' when its point matches.
                                If lista_id.Item(i92) = ObjectId.Null Then
                                Else

                                    ' Coordinates are compared with exact Double equality and no
                                    ' tolerance. Two ends that differ by any amount, however
                                    ' small, count as separate points. A joint only counts when
                                    ' both lines end on exactly the same coordinates.
                                    If l.StartPoint.X = pomocna_lista_x.Item(i92).X Then
                                        If l.StartPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                            If l.StartPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                                ' qedc counts only ends of other lines. While the
                                                ' own end was still unclaimed, cijev_HIV holds qedc
                                                ' + 1 sizes, which is what the UBound tests below
                                                ' expect.
                                                qedc = qedc + 1  ' ako unutar niza nadje polje u nizu sa vrijednoscu !Null

                                                If cijev_HIV = "" Then
                                                    cijev_HIV = cijev_tocke.Item(i92)
                                                Else
                                                    cijev_HIV = cijev_HIV + ";" + cijev_tocke.Item(i92)
                                                End If

                                                ' Setting the slot to Null is what makes each
                                                ' junction count only once. The first line that
                                                ' reaches a point claims every end lying there. When
                                                ' the other lines reach the same point later they
                                                ' find nothing left and add no fitting for it. The
                                                ' claim lasts for the rest of the pass, across the
                                                ' end-point scan below and across all later lines.
                                                lista_id.Item(i92) = ObjectId.Null

                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Next i92

                        ' qedc = 0 means no other unclaimed line end lies at this point. cijev_HIV
                        ' then holds at most the line's own size, and that size is entered into
                        ' t_lista as it is where the point lies on another line between its ends (a
                        ' branch). An empty cijev_HIV, meaning the point was claimed earlier, adds
                        ' nothing.
                        If qedc = 0 Then
                            If cijev_HIV = "" Then
                            Else
                                ' A single size confirms that only the own end lies here, and
                                ' lezi_na_cijevi then decides. An end in open space, or one that
                                ' touches no counted line between its ends, adds nothing. Example:
                                ' a size 20 line ending at (4,0,0) on a counted line from (0,0,0)
                                ' to (10,0,0) adds T komad 20.
                                If InStr(1, cijev_HIV, ";") = 0 And lezi_na_cijevi(l.StartPoint, pomocna_lista_x) Then
                                    ' The T komad takes the size of the line that ends here, not
                                    ' the size of the line it lands on.
                                    t_lista.Add(cijev_HIV)
                                End If
                            End If
                        End If

                        ' qedc = 1 means two line ends meet. cijev_HIV must hold exactly two sizes
                        ' (UBound 1), otherwise nothing is added. Equal sizes give one LUK of that
                        ' size. Unequal sizes give one LUK of the larger size plus the reducers
                        ' from the larger down to the smaller. Example: "32;20" gives LUK 32 and
                        ' Redukcija 32/20.
                        If qedc = 1 Then

                            If InStr(1, cijev_HIV, ";") = 0 Then

                            Else

                                ' Splitting at ";" gives one piece per end claimed at this point.
                                cijev_x_a = cijev_HIV.Split(";"c)

                                ' The rule needs exactly two pieces. Any other count adds nothing
                                ' at this point.
                                If UBound(cijev_x_a) = 1 Then

                                    ' The sizes are compared as numbers, so "25" and "25.0" count
                                    ' as equal, and the text of the first one goes into the label.
                                    ' CDbl reads the text with the current culture, which is why
                                    ' the fields were rewritten to the culture's decimal separator
                                    ' earlier.
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) Then

                                        ' One LUK is added per joint, labelled with the text of
                                        ' the first size found.
                                        cijev_lista.Add(cijev_x_a(0))
                                    Else
                                        ' These two assignments are placeholders. The comparison
                                        ' below sets both in every case.
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        ' Whatever order the two ends were found in, cijev_dh
                                        ' becomes the larger size and cijev_dg the smaller. The
                                        ' table lookup below expects the larger size first,
                                        ' because every pair in dimenzije_d1/dimenzije_d2 is
                                        ' stored that way.
                                        If CDbl(cijev_x_a(0)) > CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(0)
                                            cijev_dg = cijev_x_a(1)
                                        Else
                                            cijev_dh = cijev_x_a(1)
                                            cijev_dg = cijev_x_a(0)
                                        End If

                                        cijev_lista.Add(cijev_dh)
                                        ' From here on i92 is reused as a found flag: 0 means no
                                        ' reducer has been added yet for this pair. This works
                                        ' only because the start-point scan, which used i92 as its
                                        ' loop counter, has finished. The end-point scan further
                                        ' down starts its own loop over i92.
                                        i92 = 0

                                        ' Direct reducer lookup. The pair is compared as text with
                                        ' each table entry, so "63" matches but "63.0" does not. A
                                        ' match adds one reducer labelled larger/smaller, for
                                        ' example 50/32.
                                        For i9 = 0 To dimenzije_d1.Count - 1
                                            ' Both halves must hold at the same index i9. 63
                                            ' matching one entry and 25 matching another does not
                                            ' count.
                                            If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                        Next

                                        ' These pairs have no single reducer in the table, so a
                                        ' chain of reducers is entered instead. Each step of every
                                        ' chain is itself a pair from the table. Example: 110 down
                                        ' to 20 adds 110/63, 63/25 and 25/20, which are three
                                        ' separate reducer entries.
                                        If i92 = 0 Then
                                            ' 110 to 20 takes three steps, because neither 110/20
                                            ' nor 63/20 is in the table.
                                            If cijev_dh = "110" And cijev_dg = "20" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                            ' For 110 down to 25, 32, 40 or 50, one stop at 63 is
                                            ' enough, because 63 has a direct pair to each of
                                            ' them.
                                            If cijev_dh = "110" And cijev_dg = "25" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "32" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "40" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/40")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "50" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/50")
                                                i92 = 1
                                            End If
                                            ' The 90 chains stop at 50, which reaches 20, 25, 32
                                            ' and 40 directly.
                                            If cijev_dh = "90" And cijev_dg = "20" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "25" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "32" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "40" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/40")
                                                i92 = 1
                                            End If
                                            ' The 75 chains stop at 40, which reaches 20, 25 and
                                            ' 32 directly.
                                            If cijev_dh = "75" And cijev_dg = "20" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "25" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "32" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/32")
                                                i92 = 1
                                            End If
                                            ' 63 to 20 is entered as 63/25 followed by 25/20.
                                            If cijev_dh = "63" And cijev_dg = "20" Then
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                        End If

                                        ' A pair found neither in the table nor among the chains
                                        ' still gets one reducer labelled larger/smaller, for
                                        ' example 125/110. A change of size at a joint is
                                        ' therefore never left out of the reducer count.
                                        If i92 = 0 Then
                                            ' Pairs such as 125 and 110, or a size stored as
                                            ' "63.0", end up here. The label then uses both texts
                                            ' as they are.
                                            redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                            i92 = 1
                                        End If

                                    End If

                                End If
                            End If

                        End If

                        ' qedc = 2 means three line ends meet, and exactly three sizes are needed.
                        ' If all three are equal, one T komad of that size is added. Otherwise one
                        ' T komad of the largest size is added, and for each of the other two
                        ' ends, the reducers from the largest size down to that end's size.
                        ' Example: "63;40;32" gives T komad 63 plus Redukcija 63/40 and 63/32.
                        If qedc = 2 Then

                            If InStr(1, cijev_HIV, ";") = 0 Then

                            Else
                                cijev_x_a = cijev_HIV.Split(";"c)

                                ' Three pieces are needed: the own size and two others.
                                If UBound(cijev_x_a) = 2 Then

                                    ' CDbl reads each piece. A piece that is not a number sends
                                    ' control to Greska and ends the whole count with a message.
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) Then

                                        t_lista.Add(cijev_x_a(0))
                                    Else
                                        ' lista4 holds Double values, so each smaller size is
                                        ' converted to a number when queued and back to text when
                                        ' read into cijev_dg. Whole sizes such as 32 come back as
                                        ' "32" and still match the table text.
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        ' Placeholders. At least one of the three tests below
                                        ' always passes, because some size is never smaller than
                                        ' the other two.
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        ' Each test takes an end whose size is not smaller than
                                        ' the other two as cijev_dh and queues the remaining sizes
                                        ' in lista4. The loop below reads only the first queued
                                        ' sizes, and one as large as cijev_dh gets no reducer.
                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) Then
                                            ' On ties more than one test passes: cijev_dh keeps
                                            ' the last passing size, and lista4 grows past two
                                            ' entries. Example "63;63;40": two tests pass and
                                            ' lista4 becomes 63, 40, 63, 40. The loop reads 63,
                                            ' which adds nothing, and 40, which adds Redukcija
                                            ' 63/40.
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                        End If

                                        ' The T komad is counted under the largest size at the
                                        ' joint.
                                        t_lista.Add(cijev_dh)
                                        xzd = 0

                                        ' One round per smaller end: xzd runs 0 and 1 over the
                                        ' first two queued sizes.
                                        Do
                                            ' Reading index 0 and 1 relies on lista4 holding at
                                            ' least two sizes, which every passing test above
                                            ' ensures.
                                            cijev_dg = lista4.Item(xzd)

                                            ' The flag is set anew in each round. Without this, a
                                            ' reducer found for the first end would also block the
                                            ' fallback for the second.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            ' cijev_dg is text rebuilt from a Double, for example
                                            ' "40", while cijev_dh is the stored text. Both must
                                            ' read exactly as in the table to match.
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            ' The chains are the same as for two ends; only the
                                            ' pair changes from round to round.
                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            ' The fallback keeps an unknown pair counted, as it
                                            ' does for two ends.
                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' After two rounds xzd is 2 and the loop ends. Sizes
                                            ' that ties added beyond index 1 are never read.
                                            xzd = xzd + 1
                                        Loop Until xzd > 1

                                    End If
                                End If
                            End If 'If InStr
                        End If 'qedc =2
                        ' Three or more other ends. Only the case of exactly four sizes (UBound 3)
                        ' adds anything. If all four are equal, one X komad of that size is added.
                        ' Otherwise an X komad of the largest size is added, plus reducers from it
                        ' down to each of the other three. A point where five or more line ends
                        ' meet is still claimed above, but adds no fitting at all.
                        If qedc >= 3 Then

                            If InStr(1, cijev_HIV, ";") = 0 Then

                            Else

                                cijev_x_a = cijev_HIV.Split(";"c)

                                ' qedc is at least 3 here. Only qedc = 3 with the own size present
                                ' gives four pieces and reaches the rules below.
                                If UBound(cijev_x_a) = 3 Then
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(3)) Then

                                        ' An X komad of four equal sizes takes the text of the
                                        ' first piece.
                                        x_lista.Add(cijev_x_a(0))
                                    Else
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        ' Example "63;63;40;32": the first two tests pass, and
                                        ' lista4 holds 63, 40, 32 twice. The three rounds add
                                        ' Redukcija 63/40 and 63/32, while the 63 adds nothing.
                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        ' The fourth test queues the others as 1, 2, 0 rather than
                                        ' 0, 1, 2. This changes only the order in which reducers
                                        ' are listed, not which ones are added.
                                        If CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(0)) Then
                                            cijev_dh = cijev_x_a(3)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(0))
                                        End If

                                        ' The X komad is counted under the largest of the four
                                        ' sizes.
                                        x_lista.Add(cijev_dh)
                                        xzd = 0

                                        ' Three queued sizes: xzd runs 0 to 2.
                                        Do
                                            ' lista4 holds at least three sizes here, one full set
                                            ' per passing test.
                                            cijev_dg = lista4.Item(xzd)

                                            ' An end as large as cijev_dh starts as found and adds
                                            ' no reducer.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' Three rounds cover the three smaller ends. Extra
                                            ' entries left by ties stay unread.
                                            xzd = xzd + 1
                                        Loop Until xzd > 2
                                    End If
                                End If
                            End If 'If inStr
                        End If ' qedc >=3

                        ' End-point scan. It follows the same claiming rules as the start-point
                        ' scan but collects into cijev_HIV4 and qedc4. It runs after the start
                        ' point has been classified, so ends claimed there are already Null and
                        ' cannot be counted twice. The fitting and reducer rules that follow
                        ' mirror the start-point ones.
                        For i92 = 0 To lista_id.Count - 1

                            ' The own end entry sits at the odd index of this line's pair. It
                            ' still holds this line's id unless another line claimed this point
                            ' earlier.
                            If lista_id(i92) = l.ObjectId Then

                                If l.EndPoint.X = pomocna_lista_x.Item(i92).X Then
                                    If l.EndPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                        If l.EndPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                            ' The own end is claimed without raising qedc4.
                                            lista_id(i92) = ObjectId.Null

                                            If cijev_HIV4 = "" Then
                                                cijev_HIV4 = cijev_tocke.Item(i92)
                                            Else
                                                cijev_HIV4 = cijev_HIV4 + ";" + cijev_tocke.Item(i92)
                                            End If

                                        End If
                                    End If
                                End If

                            Else

                                ' A slot claimed by any earlier scan, including this line's own
                                ' start-point scan, is passed over.
                                If lista_id.Item(i92) = ObjectId.Null Then
                                Else

                                    If l.EndPoint.X = pomocna_lista_x.Item(i92).X Then
                                        If l.EndPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                            If l.EndPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                                ' Like qedc, qedc4 counts only the ends of other
                                                ' lines.
                                                qedc4 = qedc4 + 1

                                                If cijev_HIV4 = "" Then
                                                    cijev_HIV4 = cijev_tocke.Item(i92)
                                                Else
                                                    cijev_HIV4 = cijev_HIV4 + ";" + cijev_tocke.Item(i92)
                                                End If

                                                ' Claiming here keeps later lines from handling this
                                                ' joint again.
                                                lista_id.Item(i92) = ObjectId.Null
                                            End If
                                        End If
                                    End If

                                End If

                            End If
                        Next i92

                        ' Same rule as qedc = 0 at the start point: only a lone own size is
                        ' entered into t_lista.
                        If qedc4 = 0 Then
                            If cijev_HIV4 = "" Then
                            Else
                                ' The same test as at the start point: a lone end counts as a T
                                ' komad only when it lies between the ends of a counted line.
                                If InStr(1, cijev_HIV4, ";") = 0 And lezi_na_cijevi(l.EndPoint, pomocna_lista_x) Then
                                    t_lista.Add(cijev_HIV4)
                                End If
                            End If
                        End If

                        ' Two ends meet at the end point. The rule mirrors qedc = 1 at the start
                        ' point: one LUK of the larger size, plus reducers when the sizes differ.
                        If qedc4 = 1 Then
                            If InStr(1, cijev_HIV4, ";") = 0 Then
                            Else

                                ' One piece per end claimed at the end point.
                                cijev_x_a = cijev_HIV4.Split(";"c)

                                ' Exactly two pieces are needed, as at the start point.
                                If UBound(cijev_x_a) = 1 Then

                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) Then

                                        cijev_lista.Add(cijev_x_a(0))
                                    Else
                                        ' Placeholders in reverse order. The comparison below
                                        ' overwrites both.
                                        cijev_dh = cijev_x_a(1)
                                        cijev_dg = cijev_x_a(0)

                                        ' The larger size again becomes cijev_dh, so the table
                                        ' lookup sees the pair larger first.
                                        If CDbl(cijev_x_a(0)) > CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(0)
                                            cijev_dg = cijev_x_a(1)
                                        Else
                                            cijev_dh = cijev_x_a(1)
                                            cijev_dg = cijev_x_a(0)
                                        End If

                                        ' The LUK goes under the larger size, as at the start
                                        ' point.
                                        cijev_lista.Add(cijev_dh)
                                        xzd = 0

                                        ' As at the start point, i92 now serves as the found flag;
                                        ' the end-point scan loop has finished.
                                        i92 = 0
                                        ' The same text lookup as at the start point. At most one
                                        ' table entry can match, because each pair appears once.
                                        For i9 = 0 To dimenzije_d1.Count - 1
                                            If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                        Next

                                        ' The same chains as at the start point.
                                        If i92 = 0 Then
                                            If cijev_dh = "110" And cijev_dg = "20" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "25" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "32" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "40" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/40")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "50" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/50")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "20" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "25" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "32" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "40" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/40")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "20" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "25" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "32" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "63" And cijev_dg = "20" Then
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                        End If

                                        ' An unknown pair again gets one larger/smaller reducer.
                                        If i92 = 0 Then
                                            redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                            i92 = 1
                                        End If

                                    End If
                                End If
                            End If
                        End If 'qedc4 = 1

                        ' Three ends meet at the end point, the same rule as qedc = 2 at the start
                        ' point.
                        If qedc4 = 2 Then

                            If InStr(1, cijev_HIV4, ";") = 0 Then
                            Else

                                cijev_x_a = cijev_HIV4.Split(";"c)

                                ' Three pieces at the end point: the own size and two others.
                                If UBound(cijev_x_a) = 2 Then
                                    ' Three equal sizes give one T komad under the first text.
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) Then

                                        t_lista.Add(cijev_x_a(0))
                                    Else
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        ' Ties behave as at the start point: the last passing test
                                        ' sets cijev_dh, and lista4 may hold four sizes, of which
                                        ' the loop reads two.
                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) Then
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                        End If

                                        ' The T komad goes under the largest size.
                                        t_lista.Add(cijev_dh)

                                        xzd = 0
                                        Do

                                            cijev_dg = lista4.Item(xzd)

                                            ' The found flag is reset in each round, so each
                                            ' smaller end is judged on its own.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' Two rounds, one for each smaller end.
                                            xzd = xzd + 1
                                        Loop Until xzd > 1
                                    End If
                                End If
                            End If 'cijev hiv j
                        End If

                        ' Four ends meet at the end point, the same rule as at the start point.
                        ' Five or more ends add no fitting.
                        If qedc4 >= 3 Then
                            If InStr(1, cijev_HIV4, ";") = 0 Then
                            Else

                                cijev_x_a = cijev_HIV4.Split(";"c)

                                ' Four pieces are needed. A fifth end leaves this joint without a
                                ' fitting.
                                If UBound(cijev_x_a) = 3 Then
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(3)) Then

                                        x_lista.Add(cijev_x_a(0))
                                    Else
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        ' As at the start point, the fourth test queues the others
                                        ' in the order 1, 2, 0.
                                        If CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(0)) Then
                                            cijev_dh = cijev_x_a(3)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(0))
                                        End If

                                        ' The X komad goes under the largest size.
                                        x_lista.Add(cijev_dh)
                                        xzd = 0

                                        Do
                                            cijev_dg = lista4.Item(xzd)
                                            ' An end equal to the largest size adds no reducer.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' Three rounds, one for each smaller end.
                                            xzd = xzd + 1
                                        Loop Until xzd > 2
                                    End If
                                End If
                            End If ' cijev hiv
                        End If 'qedc3

                    End If

                Next
                ' Commit closes the transaction after both passes. From here on the grid is filled
                ' from the lists alone, and no entity is opened again.
                trans.Commit()

                If Not trans Is Nothing Then
                    trans.Dispose()
                End If

            End If

            ' Nothing was counted, which includes a cancelled selection, so the handler leaves
            ' without showing the dialog. This form was already hidden at the top.
            If udalj2.Count = 0 And cijev_lista.Count = 0 And t_lista.Count = 0 And x_lista.Count = 0 And redukcija_lista.Count = 0 Then
                ' All sixteen block lists must be empty too. A selection holding only WC blocks
                ' still opens the dialog, with a single WC row.
                If vrsta_lista.Count = 0 And hidra.Count = 0 And vodomjer.Count = 0 And wcs.Count = 0 And pisoar_lista.Count = 0 And bidet_lista.Count = 0 And tus_lista.Count = 0 And kade_lista.Count = 0 And jakuzzi_lista.Count = 0 And umivaonik_lista.Count = 0 And ves_masina_lista.Count = 0 And sud_masina_lista.Count = 0 And sudoper_lista.Count = 0 And trocadero_lista.Count = 0 And holender_lista.Count = 0 And bojler_lista.Count = 0 Then
                    ' The grid was cleared at the top, so it stays empty.
                    Exit Sub
                End If
            End If

            ' i9 is the index that the next Rows.Add creates. It starts at 0 because the grid was
            ' cleared at the top. Every Add in the rest of this branch is followed by i9 + 1, and
            ' the writes after it use i9 to reach the row just added.
            i9 = 0
            ' i is the row-found flag. It is reset again inside every loop below.
            i = 0
            ' Pipe rows are keyed by their label text. If the size already has a row, the length
            ' is added to it, otherwise a new row is opened. Example with prefix "d": lines of
            ' 5.00 and 2.35 with size 25 give one row "CIJEV d25" holding 7.35.
            For i92 = 0 To udalj2.Count - 1
                i = 0

                ' The search does not stop at the first match. Labels stay unique because a row is
                ' opened only when no match was found, so at most one row is ever updated.
                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' The merge compares the cell text with the rebuilt label, so each category's
                    ' label must be built the same way every time. Labels of different categories
                    ' never match, because each starts with its own word.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "CIJEV " + sloj_tip + cijev_gr2.Item(i92) Then
                        ' Cells(1) holds the Double written when the row was opened. The
                        ' late-bound += adds the next rounded length to it.
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += udalj2.Item(i92)
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    ' Rows.Add appends at the end, which is index i9, because every earlier Add
                    ' advanced i9 by one and nothing else adds rows.
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "CIJEV " + sloj_tip + cijev_gr2.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = udalj2.Item(i92)
                    i9 = i9 + 1
                End If

            Next

            ' LUK, T komad, X komad, Redukcija and VENTIL rows count one per list entry and merge
            ' by label in the same way. Example: redukcija_lista holding 110/63, 63/25, 25/20 and
            ' 63/25 gives rows with 110/63 = 1, 63/25 = 2 and 25/20 = 1.
            For i92 = 0 To cijev_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' LUK labels carry the size text as stored, so "25" and "25.0" open separate
                    ' rows.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "LUK " + sloj_tip + cijev_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "LUK " + sloj_tip + cijev_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next
            ' t_lista mixes tees from three-end joints with lone ends lying on a line. Both count
            ' in the same row for a given size.
            For i92 = 0 To t_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "T komad " + sloj_tip + t_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "T komad " + sloj_tip + t_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            ' X komad rows count only joints where exactly four ends meet.
            For i92 = 0 To x_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "X komad " + sloj_tip + x_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "X komad " + sloj_tip + x_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            ' Reducer labels read like "Redukcija d63/25": the prefix stands before the larger
            ' size only.
            For i92 = 0 To redukcija_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "Redukcija " + sloj_tip + redukcija_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "Redukcija " + sloj_tip + redukcija_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            ' VENTIL rows carry the block's position-4 text, so a VENTIL block with a short buffer
            ' is counted under size 0.
            For i92 = 0 To vrsta_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "VENTIL " + sloj_tip + vrsta_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "VENTIL " + sloj_tip + vrsta_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            ' The label uses CStr of the Double. A size stored as "20" shows as "20", and a
            ' decimal one is printed with the current culture's separator.
            For i92 = 0 To vodomjer.Count - 1
                i = 0
                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' The VODOMJER label is rebuilt from the Double in every comparison. The same
                    ' conversion on both sides keeps the merge consistent.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "VODOMJER " + sloj_tip + CStr(vodomjer.Item(i92)) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "VODOMJER " + sloj_tip + CStr(vodomjer.Item(i92))
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            ' Fixture rows have fixed labels without the prefix and hold the number of blocks
            ' found. Each is added at most once, so no search for an existing row is needed.
            If hidra.Count > 0 Then
                ' Rows.Add still comes before the writes at i9, following the same index rule as
                ' above.
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "HIDRANT"
                ' The count written is hidra.Count, one per HIDRANT block.
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = hidra.Count
                i9 = i9 + 1
            End If
            If wcs.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "WC"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = wcs.Count
                i9 = i9 + 1
            End If
            If pisoar_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "PISOAR"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = pisoar_lista.Count
                i9 = i9 + 1
            End If
            If bidet_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "BIDE"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = bidet_lista.Count
                i9 = i9 + 1
            End If
            If tus_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "TUS"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = tus_lista.Count
                i9 = i9 + 1
            End If
            If kade_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "KADA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = kade_lista.Count
                i9 = i9 + 1
            End If
            If jakuzzi_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "JAKUZZI"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = jakuzzi_lista.Count
                i9 = i9 + 1
            End If
            If umivaonik_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "UMIVAONIK"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = umivaonik_lista.Count
                i9 = i9 + 1
            End If
            ' Here the row label differs from the XData key. VES_MASINA blocks are shown as
            ' "PERILICA RUBLJA", SUD_MASINA as "PERILICA SUDA" and HOLENDER as "HOLENDER SLAVINA".
            If ves_masina_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "PERILICA RUBLJA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = ves_masina_lista.Count
                i9 = i9 + 1
            End If
            If sud_masina_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "PERILICA SUDA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = sud_masina_lista.Count
                i9 = i9 + 1
            End If
            If sudoper_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "SUDOPER"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = sudoper_lista.Count
                i9 = i9 + 1
            End If
            If trocadero_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "TROCADERO"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = trocadero_lista.Count
                i9 = i9 + 1
            End If
            If holender_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "HOLENDER SLAVINA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = holender_lista.Count
                i9 = i9 + 1
            End If
            If bojler_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "BOJLER"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = bojler_lista.Count
                i9 = i9 + 1
            End If

            ' The counted table is shown modally through the host application, as the last step of
            ' this branch.
            Bricscad.ApplicationServices.Application.ShowModalDialog(frm_b_pub)

        End If

        ' Plan-length branch. It uses the same selection, layer filter, junction scan and row
        ' filling as the RadioButton2 branch, with three differences. Line length ignores Z.
        ' VERTIKALA and PROMJENA_VISINE blocks are collected. Those blocks get a fixed length per
        ' block from NumericUpDown1 and NumericUpDown2.
        If RadioButton1.Checked = True Then
            Dim alltxt As String

            Dim doc As Document
            Dim db As Database
            Dim ed As Bricscad.EditorInput.Editor
            Dim ppo As Bricscad.EditorInput.PromptPointOptions

            Dim values() As TypedValue
            Dim filter As Bricscad.EditorInput.SelectionFilter
            Dim res As PromptSelectionResult

            Dim rbfBitransom As Teigha.DatabaseServices.ResultBuffer

            Dim cijev_x_a() As String
            Dim cijev_HIV As String = ""
            Dim qedc As Integer

            Dim i9 As Integer
            Dim i As Integer

            Dim idc As Integer

            ' These block lists and the row rules below are copies of those in the RadioButton2
            ' branch. A change to a key, a list or a label there has to be made here as well.
            Dim hidra As New List(Of Double)
            Dim wcs As New List(Of Double)
            Dim vodomjer As New List(Of Double)

            Dim vrsta_lista As New List(Of String)
            Dim pisoar_lista As New List(Of Double)
            Dim bidet_lista As New List(Of Double)
            Dim tus_lista As New List(Of Double)
            Dim kade_lista As New List(Of Double)
            Dim jakuzzi_lista As New List(Of Double)
            Dim umivaonik_lista As New List(Of Double)
            Dim ves_masina_lista As New List(Of Double)
            Dim sud_masina_lista As New List(Of Double)
            Dim sudoper_lista As New List(Of Double)
            Dim trocadero_lista As New List(Of Double)
            Dim holender_lista As New List(Of Double)
            Dim bojler_lista As New List(Of Double)

            ' vertikala and promjena_visine hold size text only. A block of size "32" therefore
            ' merges into the CIJEV row whose label ends in "32".
            Dim vertikala As New List(Of String)
            Dim promjena_visine As New List(Of String)

            ' lista_cijev_m and lista_cijev take the roles of udalj2 and cijev_gr2 in the other
            ' branch, holding plan lengths instead.
            Dim lista_cijev_m As New List(Of Double)
            Dim lista_cijev As New List(Of String)

            Dim alltxt1 As String
            Dim cijev_dg As String
            Dim cijev_dh As String
            Dim xzd As Integer

            Dim cijev_HIV4 As String = ""
            Dim qedc4 As Integer

            Dim i92 As Integer
            Dim nizx As ObjectIdCollection
            Dim trans As Transaction
            Dim bt As BlockTable
            Dim btr As BlockTableRecord

            Dim obj As Object
            Dim ent As Entity

            Dim startpointX As Double = 0
            Dim startpointY As Double = 0
            Dim startpointZ As Double = 0
            Dim endpointX As Double = 0
            Dim endpointY As Double = 0
            Dim endpointZ As Double = 0
            Dim l As Line

            Dim cijevc As Double

            ' The endpoint lists keep full 3D points even though length here ignores Z. Joints
            ' therefore still need equal Z on both ends, and two ends above the same plan point at
            ' different heights count as separate points.
            Dim pomocna_lista_x As New List(Of Point3d)
            Dim lista_id As New List(Of ObjectId)
            Dim cijev_tocke As New List(Of String)
            Dim redukcija_lista As New List(Of String)
            Dim cijev_lista As New List(Of String)
            Dim t_lista As New List(Of String)
            Dim x_lista As New List(Of String)
            Dim dimenzije_d1 As New List(Of String)
            Dim dimenzije_d2 As New List(Of String)

            ' This second copy of the reducer table must be kept equal to the first one. Otherwise
            ' the two modes count different reducers for the same drawing.
            dimenzije_d1.Add("25")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("32")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("32")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("40")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("40")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("40")
            dimenzije_d2.Add("32")
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("20")
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("32")
            dimenzije_d1.Add("50")
            dimenzije_d2.Add("40")
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("25")
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("32")
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("40")
            dimenzije_d1.Add("63")
            dimenzije_d2.Add("50")
            dimenzije_d1.Add("75")
            dimenzije_d2.Add("40")
            dimenzije_d1.Add("75")
            dimenzije_d2.Add("50")
            dimenzije_d1.Add("75")
            dimenzije_d2.Add("63")
            dimenzije_d1.Add("90")
            dimenzije_d2.Add("50")
            dimenzije_d1.Add("90")
            dimenzije_d2.Add("63")
            dimenzije_d1.Add("90")
            dimenzije_d2.Add("75")
            dimenzije_d1.Add("110")
            dimenzije_d2.Add("63")
            dimenzije_d1.Add("110")
            dimenzije_d2.Add("75")
            dimenzije_d1.Add("110")
            dimenzije_d2.Add("90")

            alltxt = Timedate()

            ' The same document, editor and database as in the other branch.
            doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            ed = doc.Editor
            db = doc.Database

            ppo = New Bricscad.EditorInput.PromptPointOptions("")
            ' The same filter as in the other branch. A change to one must be made to both.
            values = New TypedValue(4) {}
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"), 0)
            values.SetValue(New TypedValue(DxfCode.Operator, "<or"), 1)
            values.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 2)
            values.SetValue(New TypedValue(DxfCode.Start, "Line,"), 3)
            values.SetValue(New TypedValue(DxfCode.Operator, "or>"), 4)
            filter = New Bricscad.EditorInput.SelectionFilter(values)
            res = ed.GetSelection(filter)

            ' A cancelled or empty selection skips both passes. The empty check below then ends
            ' the handler without a dialog.
            If res.Status = PromptStatus.OK Then

                nizx = New ObjectIdCollection()

                nizx = New ObjectIdCollection(res.Value.GetObjectIds())

                ' One transaction again serves both passes of this branch.
                trans = db.TransactionManager.StartTransaction

                bt = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                btr = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' First pass, the same as in the RadioButton2 branch: it records endpoints,
                ' lengths and block keys.
                For Each obj In nizx

                    ' Opened for read only, as in the other branch.
                    ent = CType(trans.GetObject(obj, OpenMode.ForRead), Entity)

                    ' This layer filter must match the one in the second pass of this branch.
                    If RadioButton3.Checked = False Then
                        If ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton4.Checked = False Then
                        If ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton5.Checked = False Then
                        If ent.Layer = "SolvoZa_HID_VOD" Then
                            Continue For
                        End If
                    End If

                    ' Lines are measured in plan here. Block references go to the test further
                    ' down.
                    If TypeOf (ent) Is Teigha.DatabaseServices.Line Then

                        l = CType(ent, Teigha.DatabaseServices.Line)

                        ' A missing "SolvoZa" XData ends the command here too, with no commit and no
                        ' dialog.
                        rbfBitransom = l.GetXDataForApplication("SolvoZa")
                        ' The transaction is disposed before leaving, so nothing stays open after
                        ' this early exit.
                        If (rbfBitransom Is Nothing) Then
                            trans.Dispose()
                            Exit Sub
                        End If

                        ' Every slot starts at "0", so a short buffer counts the line under size
                        ' 0.
                        Dim vrsta_vacc As String = "0"
                        Dim kolicina_vacc As String = "0"

                        Dim unesi_zac As String = "0"
                        Dim tip_razvoda_vacc As String = "0"
                        Dim vrsta_proiz_cacc As String = "0"
                        Dim debljina_cacc As String = "0"
                        Dim cijev_dg_acc As String = "0"
                        Dim cijev_dh_acc As String = "0"
                        Dim mat_dg_acc As String = "0"
                        Dim mat_dh_acc As String = "0"

                        Dim grupaa As String = "0"
                        Dim tipa As String = "0"
                        Dim veli_al As String = "0"
                        Dim veli_az As String = "0"
                        Dim dodatak_a As String = "0"
                        Dim dodatak_b As String = "0"

                        ' Same positional reading as for lines in the RadioButton2 branch. Only
                        ' position 4 is used, as the size key.
                        Dim indeks As Integer = 0
                        ' Values are taken by position only, whatever their DXF code.
                        For Each reba As TypedValue In rbfBitransom
                            If indeks = 0 Then vrsta_vacc = reba.Value.ToString
                            If indeks = 1 Then kolicina_vacc = reba.Value.ToString
                            If indeks = 2 Then unesi_zac = reba.Value.ToString
                            If indeks = 3 Then tip_razvoda_vacc = reba.Value.ToString
                            If indeks = 4 Then vrsta_proiz_cacc = reba.Value.ToString
                            If indeks = 5 Then debljina_cacc = reba.Value.ToString
                            If indeks = 6 Then cijev_dg_acc = reba.Value.ToString
                            If indeks = 7 Then cijev_dh_acc = reba.Value.ToString
                            If indeks = 8 Then mat_dg_acc = reba.Value.ToString
                            If indeks = 9 Then mat_dh_acc = reba.Value.ToString
                            If indeks = 10 Then grupaa = reba.Value.ToString
                            If indeks = 11 Then tipa = reba.Value.ToString
                            If indeks = 12 Then veli_al = reba.Value.ToString
                            If indeks = 13 Then veli_az = reba.Value.ToString
                            If indeks = 14 Then dodatak_a = reba.Value.ToString
                            If indeks = 15 Then dodatak_b = reba.Value.ToString
                            indeks += 1
                        Next
                        ' The fields are rewritten to the current culture's decimal separator so
                        ' that the CDbl calls further on can read them.
                        alltxt1 = CStr(0.6)
                        ed = doc.Editor
                        ' A stored "2,5" becomes "2.5" under a dot culture. It stays "2,5" under a
                        ' comma culture, where CDbl reads it as 2.5.
                        If Mid(alltxt1, 2, 1) = "." Then
                            vrsta_vacc = vrsta_vacc.Replace(",", ".")
                            kolicina_vacc = kolicina_vacc.Replace(",", ".")
                            unesi_zac = unesi_zac.Replace(",", ".")
                            tip_razvoda_vacc = tip_razvoda_vacc.Replace(",", ".")
                            vrsta_proiz_cacc = vrsta_proiz_cacc.Replace(",", ".")
                            debljina_cacc = debljina_cacc.Replace(",", ".")
                            cijev_dg_acc = cijev_dg_acc.Replace(",", ".")
                            cijev_dh_acc = cijev_dh_acc.Replace(",", ".")
                            mat_dg_acc = mat_dg_acc.Replace(",", ".")
                            mat_dh_acc = mat_dh_acc.Replace(",", ".")
                            grupaa = grupaa.Replace(",", ".")
                            tipa = tipa.Replace(",", ".")
                            veli_al = veli_al.Replace(",", ".")
                            veli_az = veli_az.Replace(",", ".")
                            dodatak_a = dodatak_a.Replace(",", ".")
                            dodatak_b = dodatak_b.Replace(",", ".")
                        End If
                        If Mid(alltxt1, 2, 1) = "," Then
                            vrsta_vacc = vrsta_vacc.Replace(".", ",")
                            kolicina_vacc = kolicina_vacc.Replace(".", ",")
                            unesi_zac = unesi_zac.Replace(".", ",")
                            tip_razvoda_vacc = tip_razvoda_vacc.Replace(".", ",")
                            vrsta_proiz_cacc = vrsta_proiz_cacc.Replace(".", ",")
                            debljina_cacc = debljina_cacc.Replace(".", ",")
                            cijev_dg_acc = cijev_dg_acc.Replace(".", ",")
                            cijev_dh_acc = cijev_dh_acc.Replace(".", ",")
                            mat_dg_acc = mat_dg_acc.Replace(".", ",")
                            mat_dh_acc = mat_dh_acc.Replace(".", ",")
                            grupaa = grupaa.Replace(".", ",")
                            tipa = tipa.Replace(".", ",")
                            veli_al = veli_al.Replace(".", ",")
                            veli_az = veli_az.Replace(".", ",")
                            dodatak_a = dodatak_a.Replace(".", ",")
                            dodatak_b = dodatak_b.Replace(".", ",")
                        End If

                        ' These copies serve only the zero-length test.
                        startpointX = l.StartPoint.X
                        startpointY = l.StartPoint.Y
                        startpointZ = l.StartPoint.Z
                        endpointX = l.EndPoint.X
                        endpointY = l.EndPoint.Y
                        endpointZ = l.EndPoint.Z

                        ' Zero-length lines are skipped here and in the second pass with the same
                        ' exact test.
                        If startpointX = endpointX And startpointY = endpointY And startpointZ = endpointZ Then
                            Continue For
                        End If

                        ' The start point goes at an even index and the end point at the next odd
                        ' index. All three lists grow together.
                        pomocna_lista_x.Add(l.StartPoint)
                        lista_id.Add(l.ObjectId)
                        cijev_tocke.Add(vrsta_proiz_cacc)
                        pomocna_lista_x.Add(l.EndPoint)
                        lista_id.Add(l.ObjectId)
                        cijev_tocke.Add(vrsta_proiz_cacc)

                        ' Plan length, with Z ignored. Example: from (0,0,0) to (300,400,1200)
                        ' this gives sqrt(300² + 400²) = 500, times 0.01 = 5.00, where the
                        ' RadioButton2 branch gives 13.00. A line that only rises in Z passes the
                        ' zero-length test above but adds 0 here. Height is counted through the
                        ' VERTIKALA and PROMJENA_VISINE blocks instead.
                        Dim e1x As Double = l.StartPoint.X - l.EndPoint.X
                        Dim e2y As Double = l.StartPoint.Y - l.EndPoint.Y

                        ' Example: from (0,0,0) to (3,4,7), the plan distance is 5 before scaling
                        ' and 0.05 after.
                        Dim ukupno As Double = Math.Sqrt(e1x ^ 2 + e2y ^ 2)
                        ukupno = ukupno * 0.01

                        Dim cijev_d1 = ukupno
                        ' Each line is rounded to two decimals on its own, with ties going to the
                        ' even digit.
                        Dim t_d1 = Math.Round(cijev_d1, 2)
                        ' lista_cijev_m and lista_cijev are parallel, with one rounded plan length
                        ' and size key per line.
                        lista_cijev_m.Add(t_d1)
                        lista_cijev.Add(vrsta_proiz_cacc)

                    End If

                    ' Block references are tallied by key, as in the other branch.
                    If TypeOf (ent) Is Teigha.DatabaseServices.BlockReference Then

                        Dim blokref As Teigha.DatabaseServices.BlockReference = CType(ent, Teigha.DatabaseServices.BlockReference)

                        Dim rbfBiB As Teigha.DatabaseServices.ResultBuffer
                        rbfBiB = blokref.GetXDataForApplication("SolvoZa")

                        ' A block without the data ends the command in the same way as a line
                        ' without it: no commit and no dialog.
                        If (rbfBiB Is Nothing) Then
                            trans.Dispose()
                            Exit Sub
                        End If

                        ' All slots start at "0". A buffer too short to hold a key leaves it at
                        ' "0", which matches no key.
                        Dim vrsta_v As String = "0"
                        Dim kolicina_v As String = "0"
                        Dim unesi_z As String = "0"
                        Dim tip_razvoda_v As String = "0"
                        Dim vrsta_proiz_c As String = "0"
                        Dim debljina_c As String = "0"
                        Dim cijev_dg_ac As String = "0"
                        Dim cijev_dh_ac As String = "0"
                        Dim mat_dg_ac As String = "0"
                        Dim mat_dh_ac As String = "0"

                        Dim grupaba As String = "0"
                        Dim tipaba As String = "0"
                        Dim veli_al1 As String = "0"
                        Dim veli_az1 As String = "0"
                        Dim dodatak_a1 As String = "0"
                        Dim dodatak_b1 As String = "0"

                        ' Block fields are in block order: position 2 is the key and position 4
                        ' the size.
                        Dim brojaka As Integer = 0
                        ' Block order again: position 2 is the key, and position 4 is the size
                        ' stored with it.
                        For Each rea As TypedValue In rbfBiB
                            If brojaka = 0 Then vrsta_v = rea.Value.ToString
                            If brojaka = 1 Then kolicina_v = rea.Value.ToString
                            If brojaka = 2 Then vrsta_proiz_c = rea.Value.ToString
                            If brojaka = 3 Then tip_razvoda_v = rea.Value.ToString
                            If brojaka = 4 Then unesi_z = rea.Value.ToString
                            If brojaka = 5 Then debljina_c = rea.Value.ToString
                            If brojaka = 6 Then cijev_dg_ac = rea.Value.ToString
                            If brojaka = 7 Then cijev_dh_ac = rea.Value.ToString
                            If brojaka = 8 Then mat_dg_ac = rea.Value.ToString
                            If brojaka = 9 Then mat_dh_ac = rea.Value.ToString
                            If brojaka = 10 Then grupaba = rea.Value.ToString
                            If brojaka = 11 Then tipaba = rea.Value.ToString
                            If brojaka = 12 Then veli_al1 = rea.Value.ToString
                            If brojaka = 13 Then veli_az1 = rea.Value.ToString
                            If brojaka = 14 Then dodatak_a1 = rea.Value.ToString
                            If brojaka = 15 Then dodatak_b1 = rea.Value.ToString
                            brojaka += 1
                        Next

                        ' cijevc gives the separator test its culture-formatted text.
                        cijevc = 0.6
                        ed = doc.Editor
                        If Mid(cijevc.ToString, 2, 1) = "." Then
                            vrsta_v = vrsta_v.Replace(",", ".")
                            kolicina_v = kolicina_v.Replace(",", ".")
                            unesi_z = unesi_z.Replace(",", ".")
                            tip_razvoda_v = tip_razvoda_v.Replace(",", ".")
                            vrsta_proiz_c = vrsta_proiz_c.Replace(",", ".")
                            debljina_c = debljina_c.Replace(",", ".")
                            cijev_dg_ac = cijev_dg_ac.Replace(",", ".")
                            cijev_dh_ac = cijev_dh_ac.Replace(",", ".")
                            mat_dg_ac = mat_dg_ac.Replace(",", ".")
                            mat_dh_ac = mat_dh_ac.Replace(",", ".")
                            grupaba = grupaba.Replace(",", ".")
                            tipaba = tipaba.Replace(",", ".")
                            veli_al1 = veli_al1.Replace(",", ".")
                            veli_az1 = veli_az1.Replace(",", ".")
                            dodatak_a1 = dodatak_a1.Replace(",", ".")
                            dodatak_b1 = dodatak_b1.Replace(",", ".")
                        End If
                        If Mid(cijevc.ToString, 2, 1) = "," Then
                            vrsta_v = vrsta_v.Replace(".", ",")
                            kolicina_v = kolicina_v.Replace(".", ",")
                            unesi_z = unesi_z.Replace(".", ",")
                            tip_razvoda_v = tip_razvoda_v.Replace(".", ",")
                            vrsta_proiz_c = vrsta_proiz_c.Replace(".", ",")
                            debljina_c = debljina_c.Replace(".", ",")
                            cijev_dg_ac = cijev_dg_ac.Replace(".", ",")
                            cijev_dh_ac = cijev_dh_ac.Replace(".", ",")
                            mat_dg_ac = mat_dg_ac.Replace(".", ",")
                            mat_dh_ac = mat_dh_ac.Replace(".", ",")
                            grupaba = grupaba.Replace(".", ",")
                            tipaba = tipaba.Replace(".", ",")
                            veli_al1 = veli_al1.Replace(".", ",")
                            veli_az1 = veli_az1.Replace(".", ",")
                            dodatak_a1 = dodatak_a1.Replace(".", ",")
                            dodatak_b1 = dodatak_b1.Replace(".", ",")
                        End If

                        ' VENTIL sizes stay text, one entry per block.
                        If vrsta_proiz_c = "VENTIL" Then
                            vrsta_lista.Add(unesi_z)
                        End If
                        If vrsta_proiz_c = "HIDRANT" Then
                            hidra.Add(1)
                        End If
                        If vrsta_proiz_c = "VODOMJER" Then
                            ' The size is converted to a Double on Add. Text that is not a number
                            ' sends control to Greska.
                            vodomjer.Add(unesi_z)
                        End If
                        If vrsta_proiz_c = "WC" Then
                            ' Fixture tallies add 1 per block, and only their Count is used.
                            wcs.Add(1)
                        End If
                        If vrsta_proiz_c = "PISOAR" Then
                            pisoar_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "BIDE" Then
                            bidet_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "TUS" Then
                            tus_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "KADA" Then
                            kade_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "JAKUZZI" Then
                            jakuzzi_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "UMIVAONIK" Then
                            umivaonik_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "VES_MASINA" Then
                            ves_masina_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "SUD_MASINA" Then
                            sud_masina_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "SUDOPER" Then
                            sudoper_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "TROCADERO" Then
                            trocadero_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "HOLENDER" Then
                            holender_lista.Add(1)
                        End If
                        If vrsta_proiz_c = "BOJLER" Then
                            bojler_lista.Add(1)
                        End If

                        ' Only this branch collects these two keys. Each block adds one entry
                        ' holding its size from unesi_z. The length itself comes from the form
                        ' when the rows are filled.
                        If vrsta_proiz_c = "VERTIKALA" Then
                            ' VERTIKALA blocks pass the layer filter first, so one on an excluded
                            ' installation layer adds nothing.
                            vertikala.Add(unesi_z)
                        End If
                        If vrsta_proiz_c = "PROMJENA_VISINE" Then
                            ' PROMJENA_VISINE blocks are kept in the same way, each with its own
                            ' size text.
                            promjena_visine.Add(unesi_z)
                        End If

                    End If
                Next

                ' Second pass, the same as in the RadioButton2 branch. Each point is claimed once
                ' and classified by how many other line ends meet there.
                For Each obj In nizx

                    ' Counters and size strings are cleared for each entity, as in the other
                    ' branch.
                    qedc = 0
                    qedc4 = 0

                    cijev_HIV = ""
                    cijev_HIV4 = ""

                    ' The entity is reopened through the same transaction. Only the shared lists
                    ' carry the first-pass results.
                    ent = CType(trans.GetObject(obj, OpenMode.ForRead), Entity)

                    ' These filters must stay identical to the first pass of this branch.
                    If RadioButton3.Checked = False Then
                        If ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton4.Checked = False Then
                        If ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD" Then
                            Continue For
                        End If
                    End If
                    If RadioButton5.Checked = False Then
                        If ent.Layer = "SolvoZa_HID_VOD" Then
                            Continue For
                        End If
                    End If

                    ' Only lines walk their ends; blocks are finished after the first pass.
                    If TypeOf (ent) Is Teigha.DatabaseServices.Line Then

                        l = CType(ent, Teigha.DatabaseServices.Line)

                        startpointX = l.StartPoint.X
                        startpointY = l.StartPoint.Y
                        startpointZ = l.StartPoint.Z
                        endpointX = l.EndPoint.X
                        endpointY = l.EndPoint.Y
                        endpointZ = l.EndPoint.Z

                        ' The same skip as in the first pass, so a zero-length line takes no part
                        ' in any joint.
                        If startpointX = endpointX And startpointY = endpointY And startpointZ = endpointZ Then
                            Continue For
                        End If

                        ' Start-point scan. It claims every unclaimed end at this line's start
                        ' point, and only ends of other lines raise qedc.
                        For i92 = 0 To lista_id.Count - 1
                            ' These are the line's own entries. Only the one at the start point
                            ' matches below.
                            If lista_id(i92) = l.ObjectId Then

                                If l.StartPoint.X = pomocna_lista_x.Item(i92).X Then
                                    If l.StartPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                        If l.StartPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                            ' The own start is claimed without raising qedc.
                                            lista_id(i92) = ObjectId.Null

                                            If cijev_HIV = "" Then
                                                cijev_HIV = cijev_tocke.Item(i92)
                                            Else
                                                cijev_HIV = cijev_HIV + ";" + cijev_tocke.Item(i92)
                                            End If
                                        End If
                                    End If
                                End If

                            Else
                                ' Slots that are already claimed are passed over.
                                If lista_id.Item(i92) = ObjectId.Null Then
                                Else

                                    If l.StartPoint.X = pomocna_lista_x.Item(i92).X Then
                                        If l.StartPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                            If l.StartPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                                ' Another line's end at the same point: it is
                                                ' counted and its size appended.
                                                qedc = qedc + 1  ' ako unutar niza nadje polje u nizu sa vrijednoscu !Null

                                                If cijev_HIV = "" Then
                                                    cijev_HIV = cijev_tocke.Item(i92)
                                                Else
                                                    cijev_HIV = cijev_HIV + ";" + cijev_tocke.Item(i92)
                                                End If

                                                ' The point is claimed, so a later line reaching it
                                                ' adds no second fitting.
                                                lista_id.Item(i92) = ObjectId.Null

                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Next i92

                        ' A lone own size at a free point on another line is entered into
                        ' t_lista, and an empty cijev_HIV adds nothing.
                        If qedc = 0 Then
                            If cijev_HIV = "" Then
                            Else
                                ' A lone end lying between the ends of a counted line counts as a
                                ' T komad of its own size. A loose end adds nothing.
                                If InStr(1, cijev_HIV, ";") = 0 And lezi_na_cijevi(l.StartPoint, pomocna_lista_x) Then
                                    t_lista.Add(cijev_HIV)
                                End If
                            End If
                        End If

                        ' Two ends meet: equal sizes give one LUK, unequal sizes give a LUK of the
                        ' larger size plus reducers down to the smaller.
                        If qedc = 1 Then

                            If InStr(1, cijev_HIV, ";") = 0 Then

                            Else

                                ' One piece per end at the start point.
                                cijev_x_a = cijev_HIV.Split(";"c)

                                ' Two pieces are needed for a LUK.
                                If UBound(cijev_x_a) = 1 Then

                                    ' Equal by value: one LUK under the first text.
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) Then

                                        cijev_lista.Add(cijev_x_a(0))
                                    Else
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        ' The larger value becomes cijev_dh, so the table sees the
                                        ' larger size first.
                                        If CDbl(cijev_x_a(0)) > CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(0)
                                            cijev_dg = cijev_x_a(1)
                                        Else
                                            cijev_dh = cijev_x_a(1)
                                            cijev_dg = cijev_x_a(0)
                                        End If

                                        ' The LUK goes under the larger size.
                                        cijev_lista.Add(cijev_dh)
                                        ' i92 is reused as the found flag, because the start-point
                                        ' scan loop has already ended.
                                        i92 = 0

                                        ' A direct text match against each table pair.
                                        For i9 = 0 To dimenzije_d1.Count - 1
                                            If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                        Next

                                        ' The chains for pairs missing from the table each use
                                        ' only pairs that are in the table.
                                        If i92 = 0 Then
                                            ' The chain lookup for pairs missing from the table.
                                            If cijev_dh = "110" And cijev_dg = "20" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "25" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "32" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "40" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/40")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "50" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/50")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "20" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "25" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "32" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "40" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/40")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "20" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "25" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "32" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "63" And cijev_dg = "20" Then
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                        End If

                                        ' An unknown pair still gets one larger/smaller reducer.
                                        If i92 = 0 Then
                                            ' The fallback reducer, labelled larger/smaller.
                                            redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                            i92 = 1
                                        End If

                                    End If

                                End If
                            End If

                        End If

                        ' Three ends meet: one T komad of the largest size, plus reducers down to
                        ' each of the other two sizes when they differ.
                        If qedc = 2 Then

                            If InStr(1, cijev_HIV, ";") = 0 Then

                            Else
                                cijev_x_a = cijev_HIV.Split(";"c)

                                ' Three pieces: the own size and two others.
                                If UBound(cijev_x_a) = 2 Then

                                    ' All three equal: one T komad.
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) Then

                                        t_lista.Add(cijev_x_a(0))
                                    Else
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        ' Example "40;63;63": the second and third tests both
                                        ' pass, and cijev_dh is 63. The first two queued sizes are
                                        ' 40 and 63, which gives Redukcija 63/40 only.
                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) Then
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                        End If

                                        ' The T komad goes under the largest size.
                                        t_lista.Add(cijev_dh)
                                        xzd = 0

                                        Do
                                            cijev_dg = lista4.Item(xzd)

                                            ' An equal end skips the reducer, and the flag is
                                            ' reset for every round.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' Two rounds for the two smaller ends.
                                            xzd = xzd + 1
                                        Loop Until xzd > 1

                                    End If
                                End If
                            End If 'If InStr
                        End If 'qedc =2
                        ' Exactly four ends give an X komad. Five or more ends add nothing,
                        ' although they are claimed.
                        If qedc >= 3 Then

                            If InStr(1, cijev_HIV, ";") = 0 Then

                            Else

                                cijev_x_a = cijev_HIV.Split(";"c)

                                ' Four pieces: the own size and three others.
                                If UBound(cijev_x_a) = 3 Then
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(3)) Then

                                        ' All four equal: one X komad.
                                        x_lista.Add(cijev_x_a(0))
                                    Else
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        ' The fourth test queues the others in the order 1, 2, 0.
                                        If CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(0)) Then
                                            cijev_dh = cijev_x_a(3)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(0))
                                        End If

                                        ' The X komad goes under the largest size.
                                        x_lista.Add(cijev_dh)
                                        xzd = 0

                                        Do
                                            cijev_dg = lista4.Item(xzd)

                                            ' The flag is set per round, as for the T komad.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' Three rounds for the three smaller ends.
                                            xzd = xzd + 1
                                        Loop Until xzd > 2
                                    End If
                                End If
                            End If 'If inStr
                        End If ' qedc >=3

                        ' End-point scan. It runs after the start point was classified, so ends
                        ' claimed there stay Null and are not counted again.
                        For i92 = 0 To lista_id.Count - 1

                            ' The own end entry, unless it was claimed earlier.
                            If lista_id(i92) = l.ObjectId Then

                                If l.EndPoint.X = pomocna_lista_x.Item(i92).X Then
                                    If l.EndPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                        If l.EndPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                            ' The own end is claimed without raising qedc4.
                                            lista_id(i92) = ObjectId.Null

                                            If cijev_HIV4 = "" Then
                                                cijev_HIV4 = cijev_tocke.Item(i92)
                                            Else
                                                cijev_HIV4 = cijev_HIV4 + ";" + cijev_tocke.Item(i92)
                                            End If

                                        End If
                                    End If
                                End If

                            Else

                                ' Claimed slots, including those from this line's start scan, are
                                ' skipped.
                                If lista_id.Item(i92) = ObjectId.Null Then
                                Else

                                    If l.EndPoint.X = pomocna_lista_x.Item(i92).X Then
                                        If l.EndPoint.Y = pomocna_lista_x.Item(i92).Y Then
                                            If l.EndPoint.Z = pomocna_lista_x.Item(i92).Z Then

                                                ' Another line's end at the end point.
                                                qedc4 = qedc4 + 1

                                                If cijev_HIV4 = "" Then
                                                    cijev_HIV4 = cijev_tocke.Item(i92)
                                                Else
                                                    cijev_HIV4 = cijev_HIV4 + ";" + cijev_tocke.Item(i92)
                                                End If

                                                ' Claimed here, so later lines find nothing left at
                                                ' this point.
                                                lista_id.Item(i92) = ObjectId.Null
                                            End If
                                        End If
                                    End If

                                End If

                            End If
                        Next i92

                        ' Same end-point rules as in the RadioButton2 branch.
                        If qedc4 = 0 Then
                            If cijev_HIV4 = "" Then
                            Else
                                ' The end-point version of the lone-end tee test.
                                If InStr(1, cijev_HIV4, ";") = 0 And lezi_na_cijevi(l.EndPoint, pomocna_lista_x) Then
                                    t_lista.Add(cijev_HIV4)
                                End If
                            End If
                        End If

                        ' Two ends meet at the end point: a LUK, plus reducers if the sizes
                        ' differ.
                        If qedc4 = 1 Then
                            If InStr(1, cijev_HIV4, ";") = 0 Then
                            Else

                                cijev_x_a = cijev_HIV4.Split(";"c)

                                If UBound(cijev_x_a) = 1 Then

                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) Then

                                        cijev_lista.Add(cijev_x_a(0))
                                    Else
                                        ' Placeholders; both are overwritten below.
                                        cijev_dh = cijev_x_a(1)
                                        cijev_dg = cijev_x_a(0)

                                        If CDbl(cijev_x_a(0)) > CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(0)
                                            cijev_dg = cijev_x_a(1)
                                        Else
                                            cijev_dh = cijev_x_a(1)
                                            cijev_dg = cijev_x_a(0)
                                        End If

                                        cijev_lista.Add(cijev_dh)
                                        xzd = 0

                                        ' i92 becomes the found flag now that the scan loop has
                                        ' ended.
                                        i92 = 0
                                        For i9 = 0 To dimenzije_d1.Count - 1
                                            If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                        Next

                                        ' Chains for pairs missing from the table.
                                        If i92 = 0 Then
                                            If cijev_dh = "110" And cijev_dg = "20" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "25" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "32" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "40" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/40")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "110" And cijev_dg = "50" Then
                                                redukcija_lista.Add("110/63")
                                                redukcija_lista.Add("63/50")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "20" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "25" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "32" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "90" And cijev_dg = "40" Then
                                                redukcija_lista.Add("90/50")
                                                redukcija_lista.Add("50/40")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "20" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/20")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "25" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/25")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "75" And cijev_dg = "32" Then
                                                redukcija_lista.Add("75/40")
                                                redukcija_lista.Add("40/32")
                                                i92 = 1
                                            End If
                                            If cijev_dh = "63" And cijev_dg = "20" Then
                                                redukcija_lista.Add("63/25")
                                                redukcija_lista.Add("25/20")
                                                i92 = 1
                                            End If
                                        End If

                                        ' The fallback reducer.
                                        If i92 = 0 Then
                                            redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                            i92 = 1
                                        End If

                                    End If
                                End If
                            End If
                        End If 'qedc4 = 1

                        ' Three ends at the end point: a T komad and its reducers.
                        If qedc4 = 2 Then

                            If InStr(1, cijev_HIV4, ";") = 0 Then
                            Else

                                cijev_x_a = cijev_HIV4.Split(";"c)

                                If UBound(cijev_x_a) = 2 Then
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) Then

                                        t_lista.Add(cijev_x_a(0))
                                    Else
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        ' Ties are handled as at the start point.
                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) Then
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                        End If

                                        ' The T komad goes under the largest size.
                                        t_lista.Add(cijev_dh)

                                        xzd = 0
                                        Do

                                            cijev_dg = lista4.Item(xzd)

                                            ' The found flag is reset in each round.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' Two rounds.
                                            xzd = xzd + 1
                                        Loop Until xzd > 1
                                    End If
                                End If
                            End If 'cijev hiv j
                        End If

                        ' Four ends at the end point.
                        If qedc4 >= 3 Then
                            If InStr(1, cijev_HIV4, ";") = 0 Then
                            Else

                                cijev_x_a = cijev_HIV4.Split(";"c)

                                If UBound(cijev_x_a) = 3 Then
                                    If CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) = CDbl(cijev_x_a(3)) Then

                                        x_lista.Add(cijev_x_a(0))
                                    Else
                                        Dim lista4 As New List(Of Double)

                                        lista4.Clear()
                                        cijev_dh = cijev_x_a(0)
                                        cijev_dg = cijev_x_a(1)

                                        If CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(0)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(0)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(1)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(1)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        If CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(0)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(2)) >= CDbl(cijev_x_a(3)) Then
                                            cijev_dh = cijev_x_a(2)
                                            lista4.Add(cijev_x_a(0))
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(3))
                                        End If
                                        ' The fourth test queues the others in the order 1, 2, 0.
                                        If CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(1)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(2)) And CDbl(cijev_x_a(3)) >= CDbl(cijev_x_a(0)) Then
                                            cijev_dh = cijev_x_a(3)
                                            lista4.Add(cijev_x_a(1))
                                            lista4.Add(cijev_x_a(2))
                                            lista4.Add(cijev_x_a(0))
                                        End If

                                        ' The X komad goes under the largest size.
                                        x_lista.Add(cijev_dh)
                                        xzd = 0

                                        Do
                                            cijev_dg = lista4.Item(xzd)
                                            ' An equal end skips its reducer.
                                            If CDbl(cijev_dg) = CDbl(cijev_dh) Then i92 = 1 Else i92 = 0
                                            For i9 = 0 To dimenzije_d1.Count - 1
                                                If cijev_dh = dimenzije_d1.Item(i9) And cijev_dg = dimenzije_d2.Item(i9) Then
                                                    redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                    i92 = 1
                                                End If
                                            Next

                                            If i92 = 0 Then
                                                If cijev_dh = "110" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "110" And cijev_dg = "50" Then
                                                    redukcija_lista.Add("110/63")
                                                    redukcija_lista.Add("63/50")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "90" And cijev_dg = "40" Then
                                                    redukcija_lista.Add("90/50")
                                                    redukcija_lista.Add("50/40")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/20")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "25" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/25")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "75" And cijev_dg = "32" Then
                                                    redukcija_lista.Add("75/40")
                                                    redukcija_lista.Add("40/32")
                                                    i92 = 1
                                                End If
                                                If cijev_dh = "63" And cijev_dg = "20" Then
                                                    redukcija_lista.Add("63/25")
                                                    redukcija_lista.Add("25/20")
                                                    i92 = 1
                                                End If
                                            End If

                                            If i92 = 0 Then
                                                redukcija_lista.Add(cijev_dh + "/" + cijev_dg)
                                                i92 = 1
                                            End If
                                            ' Three rounds.
                                            xzd = xzd + 1
                                        Loop Until xzd > 2
                                    End If
                                End If
                            End If ' cijev hiv
                        End If 'qedc3

                    End If

                Next
                ' Commit, then dispose. The rows are then built from the lists only.
                trans.Commit()

                If Not trans Is Nothing Then
                    trans.Dispose()
                End If

            End If

            ' This empty check also looks at vertikala and promjena_visine. A selection that holds
            ' only those blocks therefore still fills the grid and opens the dialog.
            If lista_cijev_m.Count = 0 And cijev_lista.Count = 0 And t_lista.Count = 0 And x_lista.Count = 0 And redukcija_lista.Count = 0 And vertikala.Count = 0 And promjena_visine.Count = 0 Then
                ' The same sixteen block lists are checked as in the other branch.
                If vrsta_lista.Count = 0 And hidra.Count = 0 And vodomjer.Count = 0 And wcs.Count = 0 And pisoar_lista.Count = 0 And bidet_lista.Count = 0 And tus_lista.Count = 0 And kade_lista.Count = 0 And jakuzzi_lista.Count = 0 And umivaonik_lista.Count = 0 And ves_masina_lista.Count = 0 And sud_masina_lista.Count = 0 And sudoper_lista.Count = 0 And trocadero_lista.Count = 0 And holender_lista.Count = 0 And bojler_lista.Count = 0 Then
                    Exit Sub
                End If
            End If

            ' i9 indexes the next row created by Rows.Add, starting at 0 on the grid cleared at
            ' the top.
            i9 = 0
            ' i is the row-found flag.
            i = 0
            ' Row order in the dialog follows the order of these loops: plan lengths, vertical
            ' lengths, LUK, T komad, X komad, Redukcija, VENTIL, VODOMJER, then fixtures.
            For i92 = 0 To lista_cijev_m.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' Plan-length rows are matched by label in the same way as the 3D rows.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "CIJEV " + sloj_tip + lista_cijev.Item(i92) Then
                        ' The rounded plan length, a Double, is added to the cell.
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += lista_cijev_m(i92)
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "CIJEV " + sloj_tip + lista_cijev.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = lista_cijev_m(i92)
                    i9 = i9 + 1
                End If

            Next

            ' Each VERTIKALA block adds NumericUpDown1.Value to the pipe row of its size. The
            ' label is built exactly like the plan-length labels, so the value merges into the
            ' same "CIJEV" row. Example with prefix "d": plan lengths of 7.35 for size 25 plus two
            ' VERTIKALA blocks of size 25 with NumericUpDown1 at 3 give "CIJEV d25" = 13.35.
            For i92 = 0 To vertikala.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "CIJEV " + sloj_tip + vertikala.Item(i92) Then
                        ' NumericUpDown1.Value is a Decimal, and the late-bound += adds it to the
                        ' number already in the cell. Each VERTIKALA block adds the full value
                        ' once, whatever its drawn height.
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += NumericUpDown1.Value
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    ' If no plan length of this size exists, the vertical length opens the row
                    ' itself. One VERTIKALA of size 32 with NumericUpDown1 at 2.8 gives "CIJEV
                    ' d32" = 2.8.
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "CIJEV " + sloj_tip + vertikala.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = NumericUpDown1.Value
                    i9 = i9 + 1
                End If
            Next

            i = 0
            ' PROMJENA_VISINE blocks work the same way, with NumericUpDown2.Value as the length
            ' per block, also merged into the "CIJEV" row of their size.
            For i92 = 0 To promjena_visine.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "CIJEV " + sloj_tip + promjena_visine.Item(i92) Then
                        ' Each PROMJENA_VISINE block adds NumericUpDown2.Value. For example, three
                        ' blocks of size 25 with the value 0.5 add 1.5 to "CIJEV d25".
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += NumericUpDown2.Value
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    ' A new row is opened from the height-change length alone.
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "CIJEV " + sloj_tip + promjena_visine.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = NumericUpDown2.Value
                    i9 = i9 + 1
                End If

            Next

            ' LUK and the following fitting rows are merged by label, one count per list entry.
            For i92 = 0 To cijev_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' LUK rows, as in the other branch.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "LUK " + sloj_tip + cijev_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "LUK " + sloj_tip + cijev_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next
            For i92 = 0 To t_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' T komad rows, counting both three-end joints and lone ends.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "T komad " + sloj_tip + t_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "T komad " + sloj_tip + t_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            For i92 = 0 To x_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' X komad rows.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "X komad " + sloj_tip + x_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "X komad " + sloj_tip + x_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            For i92 = 0 To redukcija_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' Redukcija rows, one count per entry.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "Redukcija " + sloj_tip + redukcija_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "Redukcija " + sloj_tip + redukcija_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            For i92 = 0 To vrsta_lista.Count - 1
                i = 0

                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' VENTIL rows, keyed by size text.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "VENTIL " + sloj_tip + vrsta_lista.Item(i92) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "VENTIL " + sloj_tip + vrsta_lista.Item(i92)
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            ' The VODOMJER label is rebuilt with CStr of the stored Double, as in the other
            ' branch.
            For i92 = 0 To vodomjer.Count - 1
                i = 0
                For idc = 0 To frm_b_pub.DataGridView1.RowCount - 1
                    ' The VODOMJER label is built with CStr.
                    If frm_b_pub.DataGridView1.Rows.Item(idc).Cells(0).Value = "VODOMJER " + sloj_tip + CStr(vodomjer.Item(i92)) Then
                        frm_b_pub.DataGridView1.Rows.Item(idc).Cells(1).Value += 1
                        i = 1
                    End If
                Next idc
                If i = 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "VODOMJER " + sloj_tip + CStr(vodomjer.Item(i92))
                    frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = 1
                    i9 = i9 + 1
                End If
            Next

            ' Fixture rows, without a prefix.
            If hidra.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "HIDRANT"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = hidra.Count
                i9 = i9 + 1
            End If
            If wcs.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "WC"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = wcs.Count
                i9 = i9 + 1
            End If
            If pisoar_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "PISOAR"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = pisoar_lista.Count
                i9 = i9 + 1
            End If
            If bidet_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "BIDE"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = bidet_lista.Count
                i9 = i9 + 1
            End If
            If tus_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "TUS"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = tus_lista.Count
                i9 = i9 + 1
            End If
            If kade_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "KADA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = kade_lista.Count
                i9 = i9 + 1
            End If
            If jakuzzi_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "JAKUZZI"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = jakuzzi_lista.Count
                i9 = i9 + 1
            End If
            If umivaonik_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "UMIVAONIK"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = umivaonik_lista.Count
                i9 = i9 + 1
            End If
            ' Here too the row labels differ from the VES_MASINA, SUD_MASINA and HOLENDER keys.
            If ves_masina_lista.Count > 0 Then
                ' The label PERILICA RUBLJA is used for VES_MASINA blocks.
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "PERILICA RUBLJA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = ves_masina_lista.Count
                i9 = i9 + 1
            End If
            If sud_masina_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "PERILICA SUDA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = sud_masina_lista.Count
                i9 = i9 + 1
            End If
            If sudoper_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "SUDOPER"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = sudoper_lista.Count
                i9 = i9 + 1
            End If
            If trocadero_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "TROCADERO"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = trocadero_lista.Count
                i9 = i9 + 1
            End If
            If holender_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "HOLENDER SLAVINA"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = holender_lista.Count
                i9 = i9 + 1
            End If
            If bojler_lista.Count > 0 Then
                frm_b_pub.DataGridView1.Rows.Add()
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(0).Value = "BOJLER"
                frm_b_pub.DataGridView1.Rows.Item(i9).Cells(1).Value = bojler_lista.Count
                i9 = i9 + 1
            End If

            ' Shown modally, while this form stays hidden.
            Bricscad.ApplicationServices.Application.ShowModalDialog(frm_b_pub)

        End If

        ' Reached after either branch, and at once when neither RadioButton1 nor RadioButton2 is
        ' checked. It keeps normal runs out of the Greska block.
        Exit Sub
Greska:
        ' A transaction the error left open is aborted.
        Dim tr_greska As Transaction = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.TransactionManager.TopTransaction
        ' Disposing an uncommitted transaction aborts it. Nothing in this handler wrote to the
        ' drawing, so no change is lost. After Commit and Dispose there is no top transaction, and
        ' this step is skipped.
        If Not tr_greska Is Nothing Then tr_greska.Dispose()
        ' The message shows the error's own text. frm_b_pub is not shown, and its grid may hold
        ' rows written before the error.
        MsgBox(Err.Description, , Naziv_aplikacije)
    End Sub

    ''' <summary>
    ''' Whether the point lies on a counted line between its two ends. The list holds each line's
    ''' start and end point in turn. A line end that no other line end meets is a tee only there,
    ''' where a branch leaves a line that runs on.
    ''' </summary>
    Private Function lezi_na_cijevi(tocka As Point3d, tocke As List(Of Point3d)) As Boolean
        ' Pairs are read at k and k + 1 with k even, matching the start and end order in which the
        ' first passes appended them. Count - 2 stops at the last full pair, and an empty list
        ' returns False at once.
        For k As Integer = 0 To tocke.Count - 2 Step 2
            ' Example: for the line (0,0,0) to (10,0,0) and the point (4,0,0), a = (4,0,0) and b =
            ' (6,0,0). The cross product is zero and the dot product 24 is positive, so the result
            ' is True. For (12,0,0), b = (-2,0,0) and the dot product -8 fails.
            Dim a As Vector3d = tocke(k).GetVectorTo(tocka)
            ' The length of a × b equals the point's distance from the line times the line's
            ' length. The test therefore limits the distance itself, whatever the line's length,
            ' unlike the exact endpoint matching in Button2_Click.
            Dim b As Vector3d = tocka.GetVectorTo(tocke(k + 1))
            ' Off the line by less than 0.001 and strictly between its ends.
            If a.CrossProduct(b).Length < 0.001 * tocke(k).DistanceTo(tocke(k + 1)) And a.DotProduct(b) > 0 Then Return True
        Next
        ' A point that is an end of a pair gives a zero vector and a dot product of 0, so a line's
        ' own pair never returns True.
        Return False
    End Function
End Class
