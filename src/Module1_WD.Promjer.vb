Partial Module Module1_WD

    ''' <summary>
    ''' Runs one pick-and-show cycle for the Form_cijev dialog. The user picks a Line or a block
    ''' reference. A block is sorted into a kind by the xdata application names it carries. The
    ''' entity must lie on one of seven pipe layers and carry SolvoZa xdata; its stored diameter
    ''' then preselects a button in one of three groups. When the xdata marks two or three lines,
    ''' partner entities are found across the whole drawing by swapped code names, and their
    ''' diameters preselect the other groups. The picked and partner IDs and the line count stay in
    ''' module-level variables, and the transaction commits only after the dialog closes.
    ''' </summary>
    Public Sub specijevi()

        ' With On Error Resume Next, any statement that raises an error is skipped and execution
        ' continues with the next statement, so a failed call leaves its target variable as it
        ' was.
        On Error Resume Next


        ' These IDs are module-level and are only assigned when a matching entity is found, so
        ' they are cleared at the start. A Null ID 2 or 3 after the command means that line was
        ' not found in this run.
        LINIJA_ID_f_cijev_1 = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        ' ID 2 is assigned in both the two-line and the three-line branch, once for each partner
        ' match read.
        LINIJA_ID_f_cijev_2 = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        ' ID 3 is assigned only in the three-line branch, so for one- or two-line picks it always
        ' stays Null.
        LINIJA_ID_f_cijev_3 = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

        ' This runs before the prompt, so it also runs when the user cancels.
        Call KREIRAJ_POTREBNE_LEJERE()

        ' Every field starts as "0", so positions missing from a short xdata buffer still hold a
        ' defined value.
        Dim f_cijev_sifra As String = "0"
        Dim f_cijev_profil As String = "0"
        Dim f_cijev_fi_hl As String = "0"
        ' Position 4 holds the picked line's diameter as text. In the three-line case it is passed
        ' unchanged to postavi_promjer_linije.
        Dim f_cijev_fi_tl As String = "0"
        ' Position 5 holds the line-count marker. It also goes through the separator rewrite,
        ' which cannot change a marker word because such a word has no dot or comma.
        Dim f_cijev_fi_ht As String = "0"
        Dim f_cijev_izol_hl As String = "0"
        Dim f_cijev_izol_tl As String = "0"
        Dim f_cijev_izol_ht As String = "0"
        Dim f_cijev_brojcanik As String = "0"
        Dim f_cijev_visina_2 As String = "0"
        Dim f_cijev_bg_na_m As String = "0"
        Dim f_cijev_uk_humusiranje As String = "0"
        Dim f_cijev_vertikala_2 As String = "0"
        Dim f_cijev_duzina As String = "0"
        Dim f_cijev_fi_drena As String = "0"

        ' The active document is captured once for its editor and database. The partner searches
        ' later reach the editor again through MdiActiveDocument.
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Every object open, every RegApp table change and the final commit go through this
        ' database.
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        ' The leading vbLf puts the prompt on a fresh command line.
        Dim peo As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("" & vbLf & "Oznacite cijev/ ventil/ hidrant/ promjenu visine/ vertikalu :")
        ' This editor is used only for the single pick prompt; SelectAll is called through a fresh
        ' MdiActiveDocument lookup.
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor
        ' SetRejectMessage has to come before AddAllowedClass; the API raises an error when a
        ' class filter is added without a reject message.
        peo.SetRejectMessage("Niste oznacili dobar objekat:" & vbNewLine)
        ' exactMatch True accepts only Line and BlockReference themselves, not classes derived
        ' from them.
        peo.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Line), True)
        ' With both allowed classes and a reject message set, GetEntity does not return for any
        ' other entity type. The user is shown the message and asked again instead.
        peo.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference), True)
        ' per is declared Object, so status and objectid below are resolved at run time against
        ' the PromptEntityResult.
        Dim per As Object = ed.GetEntity(peo)
        ' The status is read from the late-bound result. Only OK leads to the transaction; every
        ' other status goes only to the layer check.
        Dim status As Object = per.status
        Select Case status
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.OK
                ' The Using block disposes the transaction on every way out, including each Exit
                ' Sub inside it. A transaction disposed without Commit is aborted.
                Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()

                    ' ObjectId.GetObject opens through the top transaction, so this call has to
                    ' stay inside the Using block.
                    Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = per.objectid.getobject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    ' A Line is classified at once. No xdata is checked for it, so any Line on a
                    ' pipe layer reaches the layer test with kind 0.
                    If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Line Then
                        ' Kind 0 makes the partner search below use SolvoZa_CIJEV.
                        PUBLIC_SPECCIJEVI_TIP_objekta = 0
                    End If

                    ' Block references are sorted by the SolvoZa application name their xdata
                    ' carries. SolvoZa_PROMJENA_VISINE gives kind 1. Otherwise SolvoZa_VERTIKALA,
                    ' SolvoZa_VENTIL or SolvoZa_VODOMJER, checked in that order, give kind 2. A block
                    ' with none of them ends the command.
                    If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                        ' Kind 1 is set before any xdata is read. It stays 1 when
                        ' SolvoZa_PROMJENA_VISINE xdata is found, and is replaced by 2 further
                        ' down otherwise.
                        PUBLIC_SPECCIJEVI_TIP_objekta = 1

                        Dim acRegAppTbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable
                        ' The table is opened for read and is upgraded to write only when a name
                        ' has to be added.
                        acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                        ' A missing name is registered in the RegApp table. The new record belongs
                        ' to the transaction and is kept only if the command reaches Commit.
                        If acRegAppTbl.Has("SolvoZa_PROMJENA_VISINE") = False Then

                            ' UpgradeOpen switches the table, already open for read, to write so a
                            ' record can be added. It is called only on the branch that adds one.
                            acRegAppTbl.UpgradeOpen()

                            ' The new record exists only in memory until it is added to the table
                            ' below.
                            Dim acRegAppTblRec As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                            ' The name has to be set before Add, because the table keys its
                            ' records by name.
                            acRegAppTblRec.Name = "SolvoZa_PROMJENA_VISINE"

                            ' Add places the record in the table and the database. The next line
                            ' then hands it to the transaction.
                            acRegAppTbl.Add(acRegAppTblRec)
                            ' Handing the new record to the transaction makes it part of the
                            ' commit or abort.
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                        End If

                        Dim eroce As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                        ' GetXDataForApplication returns Nothing when the entity has no xdata
                        ' under the given name, and every Is Nothing test in this method depends
                        ' on that.
                        eroce = ent.GetXDataForApplication("SolvoZa_PROMJENA_VISINE")

                        ' Nothing here means the block is not a height change, so the remaining
                        ' three names are tried in turn. Any buffer that is not Nothing ends the
                        ' chain at that level.
                        If (eroce Is Nothing) Then

                            ' This level's table handle is disposed and the table is opened again
                            ' for the next name. The next three levels repeat this open, register
                            ' and read pattern, using acRegAppTbl2 to acRegAppTbl4.
                            acRegAppTbl.Dispose()

                            Dim acRegAppTbl2 As Autodesk.AutoCAD.DatabaseServices.RegAppTable
                            ' The table is opened for read again at each level, so the upgrade
                            ' below happens only if that level's name is missing.
                            acRegAppTbl2 = acTrans.GetObject(acCurDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                            ' Registration comes before the read, so a name is added to the table
                            ' even when the block carries no xdata under it. Such an addition
                            ' lasts only if the run reaches Commit.
                            If acRegAppTbl2.Has("SolvoZa_VERTIKALA") = False Then

                                ' The table is upgraded only on this branch, in the same way as at
                                ' the first level.
                                acRegAppTbl2.UpgradeOpen()

                                Dim acRegAppTblRec2 As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                                acRegAppTblRec2.Name = "SolvoZa_VERTIKALA"

                                acRegAppTbl2.Add(acRegAppTblRec2)
                                ' The new record is handed to the transaction, like the one at the
                                ' first level.
                                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec2, True)

                            End If

                            Dim eroce2 As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                            ' If xdata is found under SolvoZa_VERTIKALA, the VENTIL and VODOMJER
                            ' checks are skipped and control goes straight to kind 2.
                            eroce2 = ent.GetXDataForApplication("SolvoZa_VERTIKALA")

                            If (eroce2 Is Nothing) Then

                                ' The second-level handle is disposed before the third open.
                                acRegAppTbl2.Dispose()

                                Dim acRegAppTbl3 As Autodesk.AutoCAD.DatabaseServices.RegAppTable
                                acRegAppTbl3 = acTrans.GetObject(acCurDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                If acRegAppTbl3.Has("SolvoZa_VENTIL") = False Then

                                    acRegAppTbl3.UpgradeOpen()

                                    Dim acRegAppTblRec3 As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                                    acRegAppTblRec3.Name = "SolvoZa_VENTIL"

                                    acRegAppTbl3.Add(acRegAppTblRec3)
                                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec3, True)

                                End If

                                Dim eroce3 As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                                ' This is the third name in the chain. It is reached only when
                                ' neither height-change xdata nor vertical xdata was found.
                                eroce3 = ent.GetXDataForApplication("SolvoZa_VENTIL")

                                If (eroce3 Is Nothing) Then

                                    ' The third-level handle is disposed before the fourth and
                                    ' last open.
                                    acRegAppTbl3.Dispose()

                                    Dim acRegAppTbl4 As Autodesk.AutoCAD.DatabaseServices.RegAppTable
                                    acRegAppTbl4 = acTrans.GetObject(acCurDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                    ' SolvoZa_VODOMJER is registered here if it is missing, before
                                    ' the entity is read for it.
                                    If acRegAppTbl4.Has("SolvoZa_VODOMJER") = False Then

                                        acRegAppTbl4.UpgradeOpen()

                                        Dim acRegAppTblRec4 As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                                        acRegAppTblRec4.Name = "SolvoZa_VODOMJER"

                                        acRegAppTbl4.Add(acRegAppTblRec4)
                                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec4, True)

                                    End If

                                    Dim eroce4 As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                                    ' This is the last name in the chain. Nothing here means the
                                    ' block matches none of the four names.
                                    eroce4 = ent.GetXDataForApplication("SolvoZa_VODOMJER")

                                    If (eroce4 Is Nothing) Then

                                        ' The last table handle is disposed before leaving. The
                                        ' transaction itself is ended by the Using block.
                                        acRegAppTbl4.Dispose()

                                        ' Leaving here ends the Using block without Commit, so the
                                        ' transaction is aborted and any names registered above
                                        ' are dropped. The INT_GASI_LEJERE check after the block
                                        ' is not reached.
                                        Exit Sub

                                    End If

                                End If
                            End If

                            ' Reached when any one of SolvoZa_VERTIKALA, SolvoZa_VENTIL or
                            ' SolvoZa_VODOMJER xdata was found.
                            PUBLIC_SPECCIJEVI_TIP_objekta = 2

                        End If

                    End If

                    ' Lines and blocks are handled alike from here on, since only Entity members
                    ' are used.
                    Dim acLine As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
                    acLine = ent

                    ' Only these seven layers are handled. For any other layer nothing is shown,
                    ' and the transaction ends with the Using block without Commit.
                    If (acLine.Layer = "SolvoZa_SAN_HL_VOD") Or (acLine.Layer = "SolvoZa_TEH_HL_VOD") Or (acLine.Layer = "SolvoZa_HID_VOD") Or (acLine.Layer = "SolvoZa_SAN_TL_VOD") Or (acLine.Layer = "SolvoZa_TEH_TL_VOD") Or (acLine.Layer = "SolvoZa_SAN_CIR_VOD") Or (acLine.Layer = "SolvoZa_TEH_CIR_VOD") Then

                        Dim acRegAppTbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable
                        ' The RegApp table is opened once more here, because the block path may
                        ' have disposed its handles and the Line path never opened the table at
                        ' all.
                        acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                        ' SolvoZa is registered here even for an entity that turns out to lack its
                        ' xdata. In that case the abort below drops the new record.
                        If acRegAppTbl.Has("SolvoZa") = False Then

                            ' The upgrade happens only when the name has to be added, as in the
                            ' block checks above.
                            acRegAppTbl.UpgradeOpen()

                            Dim acRegAppTblRec As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                            acRegAppTblRec.Name = "SolvoZa"

                            acRegAppTbl.Add(acRegAppTblRec)
                            ' The record joins the transaction, so it lasts only if the dialog
                            ' path reaches Commit.
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                        End If

                        ' The counter always equals the position of the item being read, starting
                        ' at 0 for the application name.
                        Dim brojac_xData As Integer = 0

                        Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                        ' Every SolvoZa read in this method, for the picked entity and for each
                        ' partner, uses this same positional layout.
                        rb = ent.GetXDataForApplication("SolvoZa")
                        ' Without SolvoZa xdata the transaction is aborted and no dialog is shown.
                        If (rb Is Nothing) Then

                            acRegAppTbl.Dispose()
                            acTrans.Dispose()

                            Exit Sub

                        End If
                        ' The SolvoZa xdata is read by position. Item 0 is the application name and
                        ' is skipped here; items 1 to 15 fill the fields in the order declared
                        ' above, and any later items are ignored. A buffer with fewer items leaves
                        ' the rest at "0". Position 5 (f_cijev_fi_ht) holds the line-count marker
                        ' tested below, and position 4 (f_cijev_fi_tl) is the only diameter used
                        ' for any group.
                        For Each tv As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb

                            ' Each item's Value is an Object, and ToString formats a number with
                            ' the current culture. A real stored as 12.5 reads as "12,5" under a
                            ' comma culture and as "12.5" under a dot culture.
                            If brojac_xData = 1 Then
                                ' Position 1 is the code. Its first two characters are the prefix,
                                ' and the rest is the key shared with partner lines.
                                f_cijev_sifra = tv.Value.ToString
                            End If

                            If brojac_xData = 2 Then
                                f_cijev_profil = tv.Value.ToString
                            End If

                            If brojac_xData = 3 Then
                                f_cijev_fi_hl = tv.Value.ToString
                            End If

                            If brojac_xData = 4 Then
                                ' Whatever ToString gives here is what the exact size comparisons
                                ' later see. A real 25.0 formats as "25", so it still matches the
                                ' fixed button for 25.
                                f_cijev_fi_tl = tv.Value.ToString
                            End If

                            If brojac_xData = 5 Then
                                ' If position 5 holds a number instead of text, it yields a number
                                ' string that matches none of the three marker words, and the
                                ' count stays 1.
                                f_cijev_fi_ht = tv.Value.ToString
                            End If

                            If brojac_xData = 6 Then
                                f_cijev_izol_hl = tv.Value.ToString
                            End If

                            If brojac_xData = 7 Then
                                f_cijev_izol_tl = tv.Value.ToString
                            End If

                            If brojac_xData = 8 Then
                                f_cijev_izol_ht = tv.Value.ToString
                            End If

                            If brojac_xData = 9 Then
                                f_cijev_brojcanik = tv.Value.ToString
                            End If

                            If brojac_xData = 10 Then
                                f_cijev_visina_2 = tv.Value.ToString
                            End If

                            If brojac_xData = 11 Then
                                f_cijev_bg_na_m = tv.Value.ToString
                            End If

                            If brojac_xData = 12 Then
                                f_cijev_uk_humusiranje = tv.Value.ToString
                            End If

                            If brojac_xData = 13 Then
                                f_cijev_vertikala_2 = tv.Value.ToString
                            End If

                            If brojac_xData = 14 Then
                                f_cijev_duzina = tv.Value.ToString
                            End If

                            If brojac_xData = 15 Then
                                f_cijev_fi_drena = tv.Value.ToString
                            End If

                            ' The increment comes after all the tests, so position 0 matches none
                            ' of them and the application name is skipped.
                            brojac_xData = brojac_xData + 1

                        Next


                        ' The current culture's decimal separator is the second character of 0.6
                        ' formatted as text: "0.6" gives "." and "0,6" gives ",". Every field read
                        ' from xdata is then rewritten to use that separator, so "12,5" becomes
                        ' "12.5" under a dot culture and "12.5" becomes "12,5" under a comma
                        ' culture. The text fields go through the same rewrite, except that the
                        ' code f_cijev_sifra keeps its dots under a comma culture; a comma in it
                        ' still becomes a dot under a dot culture, and the partner key built from
                        ' f_cijev_sifra below uses that form.
                        Dim test2 As Double = 0.6
                        ' Mid counts from 1, so Mid(text, 2, 1) is the second character of the
                        ' formatted 0.6.
                        If Mid(test2.ToString, 2, 1) = "." Then

                            ' Under a dot culture the code is rewritten too. This is the form from
                            ' which the partner keys below are cut.
                            f_cijev_sifra = f_cijev_sifra.Replace(",", ".")
                            f_cijev_profil = f_cijev_profil.Replace(",", ".")
                            f_cijev_fi_hl = f_cijev_fi_hl.Replace(",", ".")
                            ' The rewrite lets the later implicit Decimal conversion of a free
                            ' value parse. It does not affect the exact size matches, because
                            ' those seven strings contain no separator.
                            f_cijev_fi_tl = f_cijev_fi_tl.Replace(",", ".")
                            f_cijev_fi_ht = f_cijev_fi_ht.Replace(",", ".")
                            f_cijev_izol_hl = f_cijev_izol_hl.Replace(",", ".")
                            f_cijev_izol_tl = f_cijev_izol_tl.Replace(",", ".")
                            f_cijev_izol_ht = f_cijev_izol_ht.Replace(",", ".")
                            f_cijev_brojcanik = f_cijev_brojcanik.Replace(",", ".")
                            f_cijev_visina_2 = f_cijev_visina_2.Replace(",", ".")
                            f_cijev_bg_na_m = f_cijev_bg_na_m.Replace(",", ".")
                            f_cijev_uk_humusiranje = f_cijev_uk_humusiranje.Replace(",", ".")
                            f_cijev_vertikala_2 = f_cijev_vertikala_2.Replace(",", ".")
                            f_cijev_duzina = f_cijev_duzina.Replace(",", ".")
                            f_cijev_fi_drena = f_cijev_fi_drena.Replace(",", ".")

                        End If

                        ' A culture whose separator is neither dot nor comma matches neither test.
                        ' Numbers read as reals already use that culture's separator, while text
                        ' values keep their own.
                        If Mid(test2.ToString, 2, 1) = "," Then

                            f_cijev_profil = f_cijev_profil.Replace(".", ",")
                            f_cijev_fi_hl = f_cijev_fi_hl.Replace(".", ",")
                            f_cijev_fi_tl = f_cijev_fi_tl.Replace(".", ",")
                            f_cijev_fi_ht = f_cijev_fi_ht.Replace(".", ",")
                            f_cijev_izol_hl = f_cijev_izol_hl.Replace(".", ",")
                            f_cijev_izol_tl = f_cijev_izol_tl.Replace(".", ",")
                            f_cijev_izol_ht = f_cijev_izol_ht.Replace(".", ",")
                            f_cijev_brojcanik = f_cijev_brojcanik.Replace(".", ",")
                            f_cijev_visina_2 = f_cijev_visina_2.Replace(".", ",")
                            f_cijev_bg_na_m = f_cijev_bg_na_m.Replace(".", ",")
                            f_cijev_uk_humusiranje = f_cijev_uk_humusiranje.Replace(".", ",")
                            f_cijev_vertikala_2 = f_cijev_vertikala_2.Replace(".", ",")
                            f_cijev_duzina = f_cijev_duzina.Replace(".", ",")
                            f_cijev_fi_drena = f_cijev_fi_drena.Replace(".", ",")

                        End If

                        ' The count defaults to 1. Only the DVIJE_LINIJE and TRI_LINIJE markers
                        ' raise it, and the partner searches run only for 2 or 3.
                        LINIJA_BR_f_cijev = 1
                        ' The picked entity is always stored as ID 1, whatever the count turns out
                        ' to be.
                        LINIJA_ID_f_cijev_1 = acLine.ObjectId

                        ' A new instance is built for each run and only configured here. It
                        ' becomes visible only at ShowModalDialog.
                        Dim Form_cijev_form As New Form_cijev

                        ' Single line. All three groups are disabled first, and then only the
                        ' group matching the layer is enabled again: supply and hydrant layers use
                        ' GroupBox1, circulation layers GroupBox2, and TL layers GroupBox3. Here
                        ' the group is chosen by layer, while the two- and three-line cases choose
                        ' by code prefix. A marker other than the three tested strings leaves the
                        ' count at 1 and the groups as the form designer set them, apart from the
                        ' final check.
                        If f_cijev_fi_ht = "JEDNA_LINIJA" Then

                            ' This restates the default set above for the single-line marker.
                            LINIJA_BR_f_cijev = 1

                            ' Each group is turned off together with each of its radio buttons.
                            ' Re-enabling therefore needs both steps, and the loops below switch
                            ' the buttons back on one by one.
                            Form_cijev_form.GroupBox1.Enabled = False
                            ' Controls lists only direct children. The exact type test skips every
                            ' other control type, including any class derived from RadioButton.
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox1.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = False
                                End If
                            Next
                            ' The free-value box is not a RadioButton, so the loop does not touch
                            ' it and it is switched on its own.
                            Form_cijev_form.NumericUpDown2.Enabled = False

                            ' The middle group is switched off in the same way as GroupBox1.
                            Form_cijev_form.GroupBox2.Enabled = False
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox2.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = False
                                End If
                            Next
                            Form_cijev_form.NumericUpDown3.Enabled = False

                            ' The third group is switched off last; the layer test below brings
                            ' one group back.
                            Form_cijev_form.GroupBox3.Enabled = False
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox3.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = False
                                End If
                            Next
                            Form_cijev_form.NumericUpDown4.Enabled = False


                            'CIJEVI VODA
                            If (acLine.Layer = "SolvoZa_SAN_HL_VOD") Or (acLine.Layer = "SolvoZa_TEH_HL_VOD") Or (acLine.Layer = "SolvoZa_HID_VOD") Then

                                ' The seven layers are distinct strings split three, two and two
                                ' across these tests, so exactly one group is re-enabled for a
                                ' single line.
                                Form_cijev_form.GroupBox1.Enabled = True
                                For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox1.Controls
                                    If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                        rad1.Enabled = True
                                    End If
                                Next
                                ' The free value for GroupBox1 is made editable together with its
                                ' buttons.
                                Form_cijev_form.NumericUpDown2.Enabled = True

                                ' Only these seven sizes have their own buttons. The test is an
                                ' exact string match, so "15.0" or " 15" goes to the free-value
                                ' branch.
                                If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                    ' The seven equality tests exclude each other, so at most one
                                    ' fixed button is checked here.
                                    If f_cijev_fi_tl = "15" Then
                                        ' Buttons 1 to 7 stand for 15, 20, 25, 32, 40, 50 and 63
                                        ' in that order. The same order holds for 9 to 15 and 17
                                        ' to 23. Buttons 8, 16 and 24 are the free-value choices
                                        ' paired with NumericUpDown2, 3 and 4.
                                        Form_cijev_form.RadioButton1.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "20" Then
                                        Form_cijev_form.RadioButton2.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "25" Then
                                        Form_cijev_form.RadioButton3.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "32" Then
                                        Form_cijev_form.RadioButton4.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "40" Then
                                        Form_cijev_form.RadioButton5.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "50" Then
                                        Form_cijev_form.RadioButton6.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "63" Then
                                        Form_cijev_form.RadioButton7.Checked = True
                                    End If
                                Else
                                    ' Example: "110" matches no fixed size, so RadioButton8 is
                                    ' checked and 110 is sent to NumericUpDown2 on the next line.
                                    Form_cijev_form.RadioButton8.Checked = True
                                    ' The string is converted to Decimal implicitly, and that
                                    ' conversion parses with the current culture; the separator
                                    ' rewrite above is what lets a value stored as "12,5" or
                                    ' "12.5" parse here. Text that is not a number, or a value
                                    ' outside the control's Minimum..Maximum, raises an error that
                                    ' On Error Resume Next skips. RadioButton8 then stays checked
                                    ' while NumericUpDown2 keeps its earlier value.
                                    Form_cijev_form.NumericUpDown2.Value = f_cijev_fi_tl
                                End If

                            End If

                            'CIRKULACIJA
                            If (acLine.Layer = "SolvoZa_SAN_CIR_VOD") Or (acLine.Layer = "SolvoZa_TEH_CIR_VOD") Then

                                ' Circulation layers use the middle group, the same group that an
                                ' HT code selects in the three-line case.
                                Form_cijev_form.GroupBox2.Enabled = True
                                For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox2.Controls
                                    If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                        rad1.Enabled = True
                                    End If
                                Next
                                ' NumericUpDown3 is the free-value box for the middle group.
                                Form_cijev_form.NumericUpDown3.Enabled = True

                                If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                    If f_cijev_fi_tl = "15" Then
                                        Form_cijev_form.RadioButton9.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "20" Then
                                        Form_cijev_form.RadioButton10.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "25" Then
                                        Form_cijev_form.RadioButton11.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "32" Then
                                        Form_cijev_form.RadioButton12.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "40" Then
                                        Form_cijev_form.RadioButton13.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "50" Then
                                        Form_cijev_form.RadioButton14.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "63" Then
                                        Form_cijev_form.RadioButton15.Checked = True
                                    End If
                                Else
                                    ' This is the free-value path for the middle group, with
                                    ' RadioButton16 and NumericUpDown3. A failed conversion leaves
                                    ' the box at its earlier value.
                                    Form_cijev_form.RadioButton16.Checked = True
                                    Form_cijev_form.NumericUpDown3.Value = f_cijev_fi_tl
                                End If


                            End If

                            If (acLine.Layer = "SolvoZa_SAN_TL_VOD") Or (acLine.Layer = "SolvoZa_TEH_TL_VOD") Then

                                ' TL layers use the third group, with buttons 17 to 24.
                                Form_cijev_form.GroupBox3.Enabled = True
                                For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox3.Controls
                                    If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                        rad1.Enabled = True
                                    End If
                                Next
                                ' NumericUpDown4 is the free-value box for the third group.
                                Form_cijev_form.NumericUpDown4.Enabled = True

                                If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                    If f_cijev_fi_tl = "15" Then
                                        Form_cijev_form.RadioButton17.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "20" Then
                                        Form_cijev_form.RadioButton18.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "25" Then
                                        Form_cijev_form.RadioButton19.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "32" Then
                                        Form_cijev_form.RadioButton20.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "40" Then
                                        Form_cijev_form.RadioButton21.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "50" Then
                                        Form_cijev_form.RadioButton22.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "63" Then
                                        Form_cijev_form.RadioButton23.Checked = True
                                    End If
                                Else
                                    Form_cijev_form.RadioButton24.Checked = True
                                    ' As in the other groups, a value that will not convert is
                                    ' skipped under Resume Next while RadioButton24 stays checked.
                                    Form_cijev_form.NumericUpDown4.Value = f_cijev_fi_tl
                                End If


                            End If

                        End If 'jedna linija

                        ' Two lines always enable GroupBox1 and GroupBox3 and disable GroupBox2,
                        ' whatever the layer. The picked line's own button is set below from its
                        ' code prefix.
                        If f_cijev_fi_ht = "DVIJE_LINIJE" Then

                            ' Two lines set the count that starts the partner search below. From
                            ' here on the layer is not consulted again for the groups.
                            LINIJA_BR_f_cijev = 2

                            Form_cijev_form.GroupBox1.Enabled = True
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox1.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = True
                                End If
                            Next
                            Form_cijev_form.NumericUpDown2.Enabled = True

                            ' The middle group is switched off for two lines, so only HL and TL
                            ' diameters can be shown in this case.
                            Form_cijev_form.GroupBox2.Enabled = False
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox2.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = False
                                End If
                            Next
                            Form_cijev_form.NumericUpDown3.Enabled = False

                            ' The third group receives a TL diameter, whether it belongs to the
                            ' picked line or to its partner.
                            Form_cijev_form.GroupBox3.Enabled = True
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox3.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = True
                                End If
                            Next
                            Form_cijev_form.NumericUpDown4.Enabled = True


                        End If 'dvije linije

                        ' Three lines enable all three groups. No button is checked here; the
                        ' picked line's own button is set before the partner searches below.
                        If f_cijev_fi_ht = "TRI_LINIJE" Then

                            ' Three lines start the search for two other codes.
                            LINIJA_BR_f_cijev = 3

                            Form_cijev_form.GroupBox1.Enabled = True
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox1.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = True
                                End If
                            Next
                            Form_cijev_form.NumericUpDown2.Enabled = True

                            ' Unlike the two-line case, the middle group is enabled here for the
                            ' HT line.
                            Form_cijev_form.GroupBox2.Enabled = True
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox2.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = True
                                End If
                            Next
                            Form_cijev_form.NumericUpDown3.Enabled = True


                            Form_cijev_form.GroupBox3.Enabled = True
                            For Each rad1 As Windows.Forms.Control In Form_cijev_form.GroupBox3.Controls
                                If rad1.GetType Is GetType(Windows.Forms.RadioButton) Then
                                    rad1.Enabled = True
                                End If
                            Next
                            Form_cijev_form.NumericUpDown4.Enabled = True

                        End If 'tri linije


                        'ucitaj aktivne druge dvije linije
                        If LINIJA_BR_f_cijev = 2 Then

                            ' The partner key is the picked code with its two-letter prefix
                            ' swapped: "HL123" becomes "TL123" and "TL123" becomes "HL123". Only
                            ' HL and TL are handled; any other prefix leaves the bare remainder
                            ' "123" as the key. Right needs a non-negative length, so the code
                            ' must be at least two characters long.
                            Dim zadnja_dva_druge_linije As String = Microsoft.VisualBasic.Right(f_cijev_sifra, f_cijev_sifra.Length - 2)
                            ' The two prefix tests exclude each other, so the key gets at most one
                            ' prefix in front of the unchanged remainder.
                            If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                zadnja_dva_druge_linije = "TL" & zadnja_dva_druge_linije
                            End If
                            If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                zadnja_dva_druge_linije = "HL" & zadnja_dva_druge_linije
                            End If

                            ' The picked line's own diameter is set from its prefix. An HT prefix
                            ' sets nothing in the two-line case, and a partner with an HT prefix
                            ' is not handled in the loop below either.
                            If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then

                                'AKO JE ZA HL LINIJU
                                If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                    If f_cijev_fi_tl = "15" Then
                                        Form_cijev_form.RadioButton1.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "20" Then
                                        Form_cijev_form.RadioButton2.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "25" Then
                                        Form_cijev_form.RadioButton3.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "32" Then
                                        Form_cijev_form.RadioButton4.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "40" Then
                                        Form_cijev_form.RadioButton5.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "50" Then
                                        Form_cijev_form.RadioButton6.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "63" Then
                                        Form_cijev_form.RadioButton7.Checked = True
                                    End If
                                Else
                                    ' An HL free value goes to RadioButton8 and NumericUpDown2, as
                                    ' in the single-line supply case.
                                    Form_cijev_form.RadioButton8.Checked = True
                                    Form_cijev_form.NumericUpDown2.Value = f_cijev_fi_tl
                                End If

                            End If
                            ' A TL code fills the third group. The key built above for this case
                            ' starts with HL.
                            If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then

                                If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                    If f_cijev_fi_tl = "15" Then
                                        Form_cijev_form.RadioButton17.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "20" Then
                                        Form_cijev_form.RadioButton18.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "25" Then
                                        Form_cijev_form.RadioButton19.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "32" Then
                                        Form_cijev_form.RadioButton20.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "40" Then
                                        Form_cijev_form.RadioButton21.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "50" Then
                                        Form_cijev_form.RadioButton22.Checked = True
                                    End If
                                    If f_cijev_fi_tl = "63" Then
                                        Form_cijev_form.RadioButton23.Checked = True
                                    End If

                                Else
                                    Form_cijev_form.RadioButton24.Checked = True
                                    Form_cijev_form.NumericUpDown4.Value = f_cijev_fi_tl
                                End If
                            End If


                            ' The collection starts empty and is replaced as a whole by the
                            ' selection's IDs when the search succeeds.
                            Dim drugaLinija_BR As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                            ' The upper bound of 1 gives the array two entries, indices 0 and 1,
                            ' one for each application name.
                            Dim drugaLinija_FILTAR(1) As Autodesk.AutoCAD.DatabaseServices.TypedValue

                            ' Partner lines are found by the registered application names on their
                            ' xdata, not by where they lie in the drawing. Group code 1001 in a
                            ' selection filter matches an entity that carries xdata under that
                            ' application name, and both entries of the array must match. Example:
                            ' picked code "HL123" on a pipe line selects entities that have xdata
                            ' under both "TL123" and "SolvoZa_CIJEV".
                            drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, zadnja_dva_druge_linije), 0)
                            ' The second name follows the picked object's kind. 0 is a Line, 1 is
                            ' a block with SolvoZa_PROMJENA_VISINE, and 2 is set for
                            ' SolvoZa_VERTIKALA, SolvoZa_VENTIL and SolvoZa_VODOMJER alike, so all three
                            ' search under SolvoZa_VERTIKALA.
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 0 Then
                                ' Kind 0 pairs the key with SolvoZa_CIJEV, so a picked Line finds
                                ' only partners that carry both names.
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_CIJEV"), 1)
                            End If
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 1 Then
                                ' Kind 1 pairs the key with SolvoZa_PROMJENA_VISINE, so a
                                ' height-change block is matched only with other height-change
                                ' entities.
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_PROMJENA_VISINE"), 1)
                            End If
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 2 Then
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_VERTIKALA"), 1)
                            End If

                            ' The filter is built from the array as it stands now. The third-line
                            ' search later builds a new filter after changing the array.
                            Dim drugaLinija_SELFILTAR As New Autodesk.AutoCAD.EditorInput.SelectionFilter(drugaLinija_FILTAR)

                            ' SelectAll searches the whole drawing, not only the visible area, and
                            ' returns a status other than OK when nothing matches.
                            Dim drugaLinija_ps As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(drugaLinija_SELFILTAR)

                            ' When nothing matches, the groups keep their earlier settings, and
                            ' the check at the end disables any group left without a checked
                            ' button.
                            If drugaLinija_ps.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                                ' Value is the selection set, and only its object IDs are used.
                                Dim SS_drugaLinija As Autodesk.AutoCAD.EditorInput.SelectionSet = drugaLinija_ps.Value

                                ' The IDs are copied into an ObjectIdCollection for the loop
                                ' below.
                                drugaLinija_BR = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(SS_drugaLinija.GetObjectIds())

                                ' Every match is processed in turn. If several entities carry the
                                ' same key, the last one's ID remains in LINIJA_ID_f_cijev_2, and
                                ' the last diameter read decides which button is checked.
                                For Each Dru_Li As Object In drugaLinija_BR

                                    ' Each match is opened through the current transaction, so it
                                    ' is released when that transaction ends. It is opened
                                    ' ForWrite although only its xdata is read.
                                    Dim us_Ent_DL As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(Dru_Li, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    Dim US_rb_DL As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                                    ' The partner's own SolvoZa xdata holds its code and diameter
                                    ' at the same positions as the picked entity's.
                                    US_rb_DL = us_Ent_DL.GetXDataForApplication("SolvoZa")
                                    ' A matched entity without SolvoZa xdata ends the whole command.
                                    ' The transaction is disposed without Commit, so it is
                                    ' aborted, the names registered earlier are dropped, and the
                                    ' dialog is never shown.
                                    If (US_rb_DL Is Nothing) Then

                                        acTrans.Dispose()

                                        Exit Sub

                                    End If

                                    ' Defaults are reset for each matched entity, so values from
                                    ' an earlier match do not carry over to a shorter buffer.
                                    Dim f_cijev_aplikacija_2 As String = "0"
                                    Dim f_cijev_sifra_2 As String = "0"
                                    Dim f_cijev_profil_2 As String = "0"
                                    Dim f_cijev_fi_hl_2 As String = "0"
                                    Dim f_cijev_fi_tl_2 As String = "0"
                                    Dim f_cijev_fi_ht_2 As String = "0"
                                    Dim f_cijev_izol_hl_2 As String = "0"
                                    Dim f_cijev_izol_tl_2 As String = "0"
                                    Dim f_cijev_izol_ht_2 As String = "0"
                                    Dim f_cijev_brojcanik_2 As String = "0"
                                    Dim f_cijev_visina_2_2 As String = "0"
                                    Dim f_cijev_bg_na_m_2 As String = "0"
                                    Dim f_cijev_uk_humusiranje_2 As String = "0"
                                    Dim f_cijev_vertikala_2_2 As String = "0"
                                    Dim f_cijev_duzina_2 As String = "0"
                                    Dim f_cijev_fi_drena_2 As String = "0"

                                    ' The counter restarts at 0 for each partner buffer.
                                    Dim brojac_xData_2 As Integer = 0

                                    ' Unlike the read of the picked entity, position 0 (the
                                    ' application name) is kept here. The field positions 1 to 15
                                    ' are the same.
                                    For Each tv_DL As Autodesk.AutoCAD.DatabaseServices.TypedValue In US_rb_DL

                                        If brojac_xData_2 = 0 Then
                                            f_cijev_aplikacija_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 1 Then
                                            f_cijev_sifra_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 2 Then
                                            f_cijev_profil_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 3 Then
                                            f_cijev_fi_hl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 4 Then
                                            f_cijev_fi_tl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 5 Then
                                            ' The partner's marker is read here but does not
                                            ' change the line count, which comes from the picked
                                            ' entity alone.
                                            f_cijev_fi_ht_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 6 Then
                                            f_cijev_izol_hl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 7 Then
                                            f_cijev_izol_tl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 8 Then
                                            f_cijev_izol_ht_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 9 Then
                                            f_cijev_brojcanik_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 10 Then
                                            f_cijev_visina_2_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 11 Then
                                            f_cijev_bg_na_m_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 12 Then
                                            f_cijev_uk_humusiranje_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 13 Then
                                            f_cijev_vertikala_2_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 14 Then
                                            f_cijev_duzina_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 15 Then
                                            f_cijev_fi_drena_2 = tv_DL.Value.ToString
                                        End If

                                        brojac_xData_2 = brojac_xData_2 + 1

                                    Next


                                    ' This is the same separator rewrite as for the picked entity,
                                    ' needed before the diameter is converted for NumericUpDown2
                                    ' or NumericUpDown4.
                                    Dim test3 As Double = 0.6
                                    If Mid(test3.ToString, 2, 1) = "." Then

                                        f_cijev_aplikacija_2 = f_cijev_aplikacija_2.Replace(",", ".")
                                        ' The partner's code also goes through the rewrite. Its
                                        ' first two characters are what the prefix tests below
                                        ' read.
                                        f_cijev_sifra_2 = f_cijev_sifra_2.Replace(",", ".")
                                        f_cijev_profil_2 = f_cijev_profil_2.Replace(",", ".")
                                        f_cijev_fi_hl_2 = f_cijev_fi_hl_2.Replace(",", ".")
                                        f_cijev_fi_tl_2 = f_cijev_fi_tl_2.Replace(",", ".")
                                        f_cijev_fi_ht_2 = f_cijev_fi_ht_2.Replace(",", ".")
                                        f_cijev_izol_hl_2 = f_cijev_izol_hl_2.Replace(",", ".")
                                        f_cijev_izol_tl_2 = f_cijev_izol_tl_2.Replace(",", ".")
                                        f_cijev_izol_ht_2 = f_cijev_izol_ht_2.Replace(",", ".")
                                        f_cijev_brojcanik_2 = f_cijev_brojcanik_2.Replace(",", ".")
                                        f_cijev_visina_2_2 = f_cijev_visina_2_2.Replace(",", ".")
                                        f_cijev_bg_na_m_2 = f_cijev_bg_na_m_2.Replace(",", ".")
                                        f_cijev_uk_humusiranje_2 = f_cijev_uk_humusiranje_2.Replace(",", ".")
                                        f_cijev_vertikala_2_2 = f_cijev_vertikala_2_2.Replace(",", ".")
                                        f_cijev_duzina_2 = f_cijev_duzina_2.Replace(",", ".")
                                        f_cijev_fi_drena_2 = f_cijev_fi_drena_2.Replace(",", ".")

                                    End If

                                    If Mid(test3.ToString, 2, 1) = "," Then

                                        f_cijev_aplikacija_2 = f_cijev_aplikacija_2.Replace(".", ",")
                                        ' Unlike the picked entity's code, the partner's code is
                                        ' rewritten under a comma culture as well. This cannot
                                        ' alter an HL, TL or HT prefix.
                                        f_cijev_sifra_2 = f_cijev_sifra_2.Replace(".", ",")
                                        f_cijev_profil_2 = f_cijev_profil_2.Replace(".", ",")
                                        f_cijev_fi_hl_2 = f_cijev_fi_hl_2.Replace(".", ",")
                                        f_cijev_fi_tl_2 = f_cijev_fi_tl_2.Replace(".", ",")
                                        f_cijev_fi_ht_2 = f_cijev_fi_ht_2.Replace(".", ",")
                                        f_cijev_izol_hl_2 = f_cijev_izol_hl_2.Replace(".", ",")
                                        f_cijev_izol_tl_2 = f_cijev_izol_tl_2.Replace(".", ",")
                                        f_cijev_izol_ht_2 = f_cijev_izol_ht_2.Replace(".", ",")
                                        f_cijev_brojcanik_2 = f_cijev_brojcanik_2.Replace(".", ",")
                                        f_cijev_visina_2_2 = f_cijev_visina_2_2.Replace(".", ",")
                                        f_cijev_bg_na_m_2 = f_cijev_bg_na_m_2.Replace(".", ",")
                                        f_cijev_uk_humusiranje_2 = f_cijev_uk_humusiranje_2.Replace(".", ",")
                                        f_cijev_vertikala_2_2 = f_cijev_vertikala_2_2.Replace(".", ",")
                                        f_cijev_duzina_2 = f_cijev_duzina_2.Replace(".", ",")
                                        f_cijev_fi_drena_2 = f_cijev_fi_drena_2.Replace(".", ",")

                                    End If

                                    ' This holds the partner from the last match only.
                                    LINIJA_ID_f_cijev_2 = us_Ent_DL.ObjectId

                                    'SAN, TEHNOLOGIJA, HID. VODOVOD, CIRKULACIJA, TANKA LINIJA
                                    If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra_2, 2) Then
                                        ' In the two-line case the partner's own prefix picks the
                                        ' group. HL fills GroupBox1, TL fills GroupBox3, and any
                                        ' other prefix sets nothing.
                                        If f_cijev_fi_tl_2 = "15" Or f_cijev_fi_tl_2 = "20" Or f_cijev_fi_tl_2 = "25" Or f_cijev_fi_tl_2 = "32" Or f_cijev_fi_tl_2 = "40" Or f_cijev_fi_tl_2 = "50" Or f_cijev_fi_tl_2 = "63" Then

                                            If f_cijev_fi_tl_2 = "15" Then
                                                Form_cijev_form.RadioButton1.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "20" Then
                                                Form_cijev_form.RadioButton2.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "25" Then
                                                Form_cijev_form.RadioButton3.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "32" Then
                                                Form_cijev_form.RadioButton4.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "40" Then
                                                Form_cijev_form.RadioButton5.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "50" Then
                                                Form_cijev_form.RadioButton6.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "63" Then
                                                Form_cijev_form.RadioButton7.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton8.Checked = True
                                            ' A partner's free value overwrites whatever
                                            ' NumericUpDown2 held, including a value set for the
                                            ' picked line if both carry HL.
                                            Form_cijev_form.NumericUpDown2.Value = f_cijev_fi_tl_2
                                        End If

                                    End If
                                    ' Example: a picked "HL123" with "25" and a partner "TL123"
                                    ' with "40" end with RadioButton3 and RadioButton21 checked.
                                    If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra_2, 2) Then
                                        If f_cijev_fi_tl_2 = "15" Or f_cijev_fi_tl_2 = "20" Or f_cijev_fi_tl_2 = "25" Or f_cijev_fi_tl_2 = "32" Or f_cijev_fi_tl_2 = "40" Or f_cijev_fi_tl_2 = "50" Or f_cijev_fi_tl_2 = "63" Then

                                            If f_cijev_fi_tl_2 = "15" Then
                                                Form_cijev_form.RadioButton17.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "20" Then
                                                Form_cijev_form.RadioButton18.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "25" Then
                                                Form_cijev_form.RadioButton19.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "32" Then
                                                Form_cijev_form.RadioButton20.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "40" Then
                                                Form_cijev_form.RadioButton21.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "50" Then
                                                Form_cijev_form.RadioButton22.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "63" Then
                                                Form_cijev_form.RadioButton23.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton24.Checked = True
                                            ' A TL partner's free value goes to NumericUpDown4,
                                            ' under the same Resume Next rule as the others.
                                            Form_cijev_form.NumericUpDown4.Value = f_cijev_fi_tl_2
                                        End If

                                    End If

                                Next

                            End If

                        End If 'dvije linije

                        'ucitaj aktivne druge dvije linije
                        If LINIJA_BR_f_cijev = 3 Then

                            ' The picked line's own diameter is set first, so it is kept even
                            ' when no partner is found.
                            Call postavi_promjer_linije(Form_cijev_form, f_cijev_sifra, f_cijev_fi_tl)

                            ' With three lines each prefix points to the other two: HL gives TL
                            ' and HT, TL gives HL and HT, HT gives HL and TL. Example: "HT45"
                            ' gives "HL45" for the first search and "TL45" for the second. A code
                            ' with none of these prefixes leaves both keys as the bare remainder.
                            Dim zadnja_dva_druge_linije As String = Microsoft.VisualBasic.Right(f_cijev_sifra, f_cijev_sifra.Length - 2)
                            ' Both keys start from the same remainder, and each prefix branch then
                            ' adds a different prefix to each.
                            Dim zadnja_dva_druge_linije_2 As String = Microsoft.VisualBasic.Right(f_cijev_sifra, f_cijev_sifra.Length - 2)

                            ' The three prefix tests exclude each other, so each key gains at most
                            ' one prefix.
                            If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                zadnja_dva_druge_linije = "TL" & zadnja_dva_druge_linije
                                zadnja_dva_druge_linije_2 = "HT" & zadnja_dva_druge_linije_2
                            End If
                            If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                zadnja_dva_druge_linije = "HL" & zadnja_dva_druge_linije
                                zadnja_dva_druge_linije_2 = "HT" & zadnja_dva_druge_linije_2
                            End If
                            ' HT is handled only in the three-line case; the two-line key swap
                            ' does not handle it.
                            If "HT" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                zadnja_dva_druge_linije = "HL" & zadnja_dva_druge_linije
                                zadnja_dva_druge_linije_2 = "TL" & zadnja_dva_druge_linije_2
                            End If

                            ' The three-line searches use their own collection and filter array.
                            ' The same array is refilled for the second search.
                            Dim drugaLinija_BR As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                            Dim drugaLinija_FILTAR(1) As Autodesk.AutoCAD.DatabaseServices.TypedValue

                            ' Slot 0 takes the first partner key. The second key is written into
                            ' the same slot after the first search.
                            drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, zadnja_dva_druge_linije), 0)
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 0 Then
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_CIJEV"), 1)
                            End If
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 1 Then
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_PROMJENA_VISINE"), 1)
                            End If
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 2 Then
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_VERTIKALA"), 1)
                            End If

                            Dim drugaLinija_SELFILTAR As New Autodesk.AutoCAD.EditorInput.SelectionFilter(drugaLinija_FILTAR)

                            ' This is the first of two searches across the whole drawing, for the
                            ' key in zadnja_dva_druge_linije.
                            Dim drugaLinija_ps As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(drugaLinija_SELFILTAR)

                            If drugaLinija_ps.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                                Dim SS_drugaLinija As Autodesk.AutoCAD.EditorInput.SelectionSet = drugaLinija_ps.Value

                                drugaLinija_BR = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(SS_drugaLinija.GetObjectIds())

                                ' Each match of the first key is read, and its diameter is placed
                                ' according to its own prefix.
                                For Each Dru_Li As Object In drugaLinija_BR

                                    Dim us_Ent_DL As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(Dru_Li, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    Dim US_rb_DL As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                                    US_rb_DL = us_Ent_DL.GetXDataForApplication("SolvoZa")
                                    ' A match without SolvoZa xdata ends the command here, before
                                    ' the second search runs.
                                    If (US_rb_DL Is Nothing) Then

                                        acTrans.Dispose()

                                        Exit Sub

                                    End If

                                    Dim f_cijev_aplikacija_2 As String = "0"
                                    Dim f_cijev_sifra_2 As String = "0"
                                    Dim f_cijev_profil_2 As String = "0"
                                    Dim f_cijev_fi_hl_2 As String = "0"
                                    Dim f_cijev_fi_tl_2 As String = "0"
                                    Dim f_cijev_fi_ht_2 As String = "0"
                                    Dim f_cijev_izol_hl_2 As String = "0"
                                    Dim f_cijev_izol_tl_2 As String = "0"
                                    Dim f_cijev_izol_ht_2 As String = "0"
                                    Dim f_cijev_brojcanik_2 As String = "0"
                                    Dim f_cijev_visina_2_2 As String = "0"
                                    Dim f_cijev_bg_na_m_2 As String = "0"
                                    Dim f_cijev_uk_humusiranje_2 As String = "0"
                                    Dim f_cijev_vertikala_2_2 As String = "0"
                                    Dim f_cijev_duzina_2 As String = "0"
                                    Dim f_cijev_fi_drena_2 As String = "0"

                                    Dim brojac_xData_2 As Integer = 0

                                    For Each tv_DL As Autodesk.AutoCAD.DatabaseServices.TypedValue In US_rb_DL

                                        ' As in the two-line loop, position 0 is kept in the _2
                                        ' fields.
                                        If brojac_xData_2 = 0 Then
                                            f_cijev_aplikacija_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 1 Then
                                            f_cijev_sifra_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 2 Then
                                            f_cijev_profil_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 3 Then
                                            f_cijev_fi_hl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 4 Then
                                            f_cijev_fi_tl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 5 Then
                                            f_cijev_fi_ht_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 6 Then
                                            f_cijev_izol_hl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 7 Then
                                            f_cijev_izol_tl_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 8 Then
                                            f_cijev_izol_ht_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 9 Then
                                            f_cijev_brojcanik_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 10 Then
                                            f_cijev_visina_2_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 11 Then
                                            f_cijev_bg_na_m_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 12 Then
                                            f_cijev_uk_humusiranje_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 13 Then
                                            f_cijev_vertikala_2_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 14 Then
                                            f_cijev_duzina_2 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_2 = 15 Then
                                            f_cijev_fi_drena_2 = tv_DL.Value.ToString
                                        End If

                                        brojac_xData_2 = brojac_xData_2 + 1

                                    Next


                                    Dim test3 As Double = 0.6
                                    If Mid(test3.ToString, 2, 1) = "." Then

                                        f_cijev_aplikacija_2 = f_cijev_aplikacija_2.Replace(",", ".")
                                        f_cijev_sifra_2 = f_cijev_sifra_2.Replace(",", ".")
                                        f_cijev_profil_2 = f_cijev_profil_2.Replace(",", ".")
                                        f_cijev_fi_hl_2 = f_cijev_fi_hl_2.Replace(",", ".")
                                        f_cijev_fi_tl_2 = f_cijev_fi_tl_2.Replace(",", ".")
                                        f_cijev_fi_ht_2 = f_cijev_fi_ht_2.Replace(",", ".")
                                        f_cijev_izol_hl_2 = f_cijev_izol_hl_2.Replace(",", ".")
                                        f_cijev_izol_tl_2 = f_cijev_izol_tl_2.Replace(",", ".")
                                        f_cijev_izol_ht_2 = f_cijev_izol_ht_2.Replace(",", ".")
                                        f_cijev_brojcanik_2 = f_cijev_brojcanik_2.Replace(",", ".")
                                        f_cijev_visina_2_2 = f_cijev_visina_2_2.Replace(",", ".")
                                        f_cijev_bg_na_m_2 = f_cijev_bg_na_m_2.Replace(",", ".")
                                        f_cijev_uk_humusiranje_2 = f_cijev_uk_humusiranje_2.Replace(",", ".")
                                        f_cijev_vertikala_2_2 = f_cijev_vertikala_2_2.Replace(",", ".")
                                        f_cijev_duzina_2 = f_cijev_duzina_2.Replace(",", ".")
                                        f_cijev_fi_drena_2 = f_cijev_fi_drena_2.Replace(",", ".")

                                    End If

                                    If Mid(test3.ToString, 2, 1) = "," Then

                                        f_cijev_aplikacija_2 = f_cijev_aplikacija_2.Replace(".", ",")
                                        f_cijev_sifra_2 = f_cijev_sifra_2.Replace(".", ",")
                                        f_cijev_profil_2 = f_cijev_profil_2.Replace(".", ",")
                                        f_cijev_fi_hl_2 = f_cijev_fi_hl_2.Replace(".", ",")
                                        f_cijev_fi_tl_2 = f_cijev_fi_tl_2.Replace(".", ",")
                                        f_cijev_fi_ht_2 = f_cijev_fi_ht_2.Replace(".", ",")
                                        f_cijev_izol_hl_2 = f_cijev_izol_hl_2.Replace(".", ",")
                                        f_cijev_izol_tl_2 = f_cijev_izol_tl_2.Replace(".", ",")
                                        f_cijev_izol_ht_2 = f_cijev_izol_ht_2.Replace(".", ",")
                                        f_cijev_brojcanik_2 = f_cijev_brojcanik_2.Replace(".", ",")
                                        f_cijev_visina_2_2 = f_cijev_visina_2_2.Replace(".", ",")
                                        f_cijev_bg_na_m_2 = f_cijev_bg_na_m_2.Replace(".", ",")
                                        f_cijev_uk_humusiranje_2 = f_cijev_uk_humusiranje_2.Replace(".", ",")
                                        f_cijev_vertikala_2_2 = f_cijev_vertikala_2_2.Replace(".", ",")
                                        f_cijev_duzina_2 = f_cijev_duzina_2.Replace(".", ",")
                                        f_cijev_fi_drena_2 = f_cijev_fi_drena_2.Replace(".", ",")

                                    End If

                                    ' In the three-line case the partner from the first search is
                                    ' also stored as ID 2.
                                    LINIJA_ID_f_cijev_2 = us_Ent_DL.ObjectId

                                    'SAN, TEHNOLOGIJA, HID. VODOVOD, CIRKULACIJA, TANKA LINIJA
                                    If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                        ' Inside this loop the picked line's button is set again
                                        ' from f_cijev_sifra and f_cijev_fi_tl, once per match.
                                        ' This gives the same choice that postavi_promjer_linije
                                        ' already made.
                                        If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                            If f_cijev_fi_tl = "15" Then
                                                Form_cijev_form.RadioButton1.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "20" Then
                                                Form_cijev_form.RadioButton2.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "25" Then
                                                Form_cijev_form.RadioButton3.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "32" Then
                                                Form_cijev_form.RadioButton4.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "40" Then
                                                Form_cijev_form.RadioButton5.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "50" Then
                                                Form_cijev_form.RadioButton6.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "63" Then
                                                Form_cijev_form.RadioButton7.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton8.Checked = True
                                            Form_cijev_form.NumericUpDown2.Value = f_cijev_fi_tl
                                        End If

                                    End If
                                    ' A picked TL code goes to the third group again, by the same
                                    ' rule as in the helper.
                                    If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                        If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                            If f_cijev_fi_tl = "15" Then
                                                Form_cijev_form.RadioButton17.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "20" Then
                                                Form_cijev_form.RadioButton18.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "25" Then
                                                Form_cijev_form.RadioButton19.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "32" Then
                                                Form_cijev_form.RadioButton20.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "40" Then
                                                Form_cijev_form.RadioButton21.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "50" Then
                                                Form_cijev_form.RadioButton22.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "63" Then
                                                Form_cijev_form.RadioButton23.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton24.Checked = True
                                            Form_cijev_form.NumericUpDown4.Value = f_cijev_fi_tl
                                        End If

                                    End If
                                    ' An HT code uses GroupBox2's buttons 9 to 15 and the free
                                    ' value in NumericUpDown3.
                                    If "HT" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                        ' A picked HT code goes to the middle group again, by the
                                        ' same rule as in the helper.
                                        If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                            If f_cijev_fi_tl = "15" Then
                                                Form_cijev_form.RadioButton9.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "20" Then
                                                Form_cijev_form.RadioButton10.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "25" Then
                                                Form_cijev_form.RadioButton11.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "32" Then
                                                Form_cijev_form.RadioButton12.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "40" Then
                                                Form_cijev_form.RadioButton13.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "50" Then
                                                Form_cijev_form.RadioButton14.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "63" Then
                                                Form_cijev_form.RadioButton15.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton16.Checked = True
                                            Form_cijev_form.NumericUpDown3.Value = f_cijev_fi_tl
                                        End If

                                    End If
                                    ' The partner's diameter goes to the group named by the
                                    ' partner's own code prefix, read from its xdata, not by the
                                    ' key it was searched with. The same rule holds for the HL, TL
                                    ' and HT checks that follow.
                                    If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra_2, 2) Then

                                        'isto
                                        If f_cijev_fi_tl_2 = "15" Or f_cijev_fi_tl_2 = "20" Or f_cijev_fi_tl_2 = "25" Or f_cijev_fi_tl_2 = "32" Or f_cijev_fi_tl_2 = "40" Or f_cijev_fi_tl_2 = "50" Or f_cijev_fi_tl_2 = "63" Then

                                            ' Example: a picked "HT45" with "32" and a first
                                            ' partner "HL45" with "20" end this loop with
                                            ' RadioButton12 and RadioButton2 checked.
                                            If f_cijev_fi_tl_2 = "15" Then
                                                Form_cijev_form.RadioButton1.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "20" Then
                                                Form_cijev_form.RadioButton2.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "25" Then
                                                Form_cijev_form.RadioButton3.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "32" Then
                                                Form_cijev_form.RadioButton4.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "40" Then
                                                Form_cijev_form.RadioButton5.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "50" Then
                                                Form_cijev_form.RadioButton6.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "63" Then
                                                Form_cijev_form.RadioButton7.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton8.Checked = True
                                            Form_cijev_form.NumericUpDown2.Value = f_cijev_fi_tl_2
                                        End If

                                    End If
                                    If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra_2, 2) Then

                                        'isto
                                        If f_cijev_fi_tl_2 = "15" Or f_cijev_fi_tl_2 = "20" Or f_cijev_fi_tl_2 = "25" Or f_cijev_fi_tl_2 = "32" Or f_cijev_fi_tl_2 = "40" Or f_cijev_fi_tl_2 = "50" Or f_cijev_fi_tl_2 = "63" Then

                                            If f_cijev_fi_tl_2 = "15" Then
                                                Form_cijev_form.RadioButton17.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "20" Then
                                                Form_cijev_form.RadioButton18.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "25" Then
                                                Form_cijev_form.RadioButton19.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "32" Then
                                                Form_cijev_form.RadioButton20.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "40" Then
                                                Form_cijev_form.RadioButton21.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "50" Then
                                                Form_cijev_form.RadioButton22.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "63" Then
                                                Form_cijev_form.RadioButton23.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton24.Checked = True
                                            Form_cijev_form.NumericUpDown4.Value = f_cijev_fi_tl_2
                                        End If

                                    End If
                                    If "HT" = Microsoft.VisualBasic.Left(f_cijev_sifra_2, 2) Then

                                        'ISTO
                                        If f_cijev_fi_tl_2 = "15" Or f_cijev_fi_tl_2 = "20" Or f_cijev_fi_tl_2 = "25" Or f_cijev_fi_tl_2 = "32" Or f_cijev_fi_tl_2 = "40" Or f_cijev_fi_tl_2 = "50" Or f_cijev_fi_tl_2 = "63" Then

                                            ' An HT partner fills the middle group, which only the
                                            ' three-line case enables.
                                            If f_cijev_fi_tl_2 = "15" Then
                                                Form_cijev_form.RadioButton9.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "20" Then
                                                Form_cijev_form.RadioButton10.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "25" Then
                                                Form_cijev_form.RadioButton11.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "32" Then
                                                Form_cijev_form.RadioButton12.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "40" Then
                                                Form_cijev_form.RadioButton13.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "50" Then
                                                Form_cijev_form.RadioButton14.Checked = True
                                            End If
                                            If f_cijev_fi_tl_2 = "63" Then
                                                Form_cijev_form.RadioButton15.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton16.Checked = True
                                            Form_cijev_form.NumericUpDown3.Value = f_cijev_fi_tl_2
                                        End If

                                    End If

                                Next

                            End If

                            'TREĆA LINIJA
                            drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, zadnja_dva_druge_linije_2), 0)
                            ' The filter array from the first search is reused. Slot 0 now gets
                            ' the third-line key, and slot 1 is written again with the same kind
                            ' name. This runs even when the first search found nothing.
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 0 Then
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_CIJEV"), 1)
                            End If
                            ' Kind 1 again uses SolvoZa_PROMJENA_VISINE for the second key.
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 1 Then
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_PROMJENA_VISINE"), 1)
                            End If
                            If PUBLIC_SPECCIJEVI_TIP_objekta = 2 Then
                                drugaLinija_FILTAR.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_VERTIKALA"), 1)
                            End If

                            ' The second search uses a new SelectionFilter built from the updated
                            ' array.
                            drugaLinija_SELFILTAR = New Autodesk.AutoCAD.EditorInput.SelectionFilter(drugaLinija_FILTAR)

                            ' drugaLinija_ps is reused, so the first search's result is gone after
                            ' this call.
                            drugaLinija_ps = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(drugaLinija_SELFILTAR)

                            If drugaLinija_ps.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                                Dim SS_drugaLinija_3 As Autodesk.AutoCAD.EditorInput.SelectionSet = drugaLinija_ps.Value

                                ' The collection is replaced, not added to, so the first search's
                                ' IDs are not read again.
                                drugaLinija_BR = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(SS_drugaLinija_3.GetObjectIds())

                                ' Each match of the second key is read the same way as in the
                                ' first loop, into the _3 fields.
                                For Each Dru_Li_3 As Object In drugaLinija_BR

                                    Dim us_Ent_DL_3 As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(Dru_Li_3, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    Dim US_rb_DL_3 As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                                    US_rb_DL_3 = us_Ent_DL_3.GetXDataForApplication("SolvoZa")
                                    ' A third-line match without SolvoZa xdata also ends the
                                    ' command. ID 2, already stored in the module-level variable,
                                    ' keeps its value.
                                    If (US_rb_DL_3 Is Nothing) Then

                                        acTrans.Dispose()

                                        Exit Sub

                                    End If

                                    Dim f_cijev_aplikacija_3 As String = "0"
                                    Dim f_cijev_sifra_3 As String = "0"
                                    Dim f_cijev_profil_3 As String = "0"
                                    Dim f_cijev_fi_hl_3 As String = "0"
                                    Dim f_cijev_fi_tl_3 As String = "0"
                                    Dim f_cijev_fi_ht_3 As String = "0"
                                    Dim f_cijev_izol_hl_3 As String = "0"
                                    Dim f_cijev_izol_tl_3 As String = "0"
                                    Dim f_cijev_izol_ht_3 As String = "0"
                                    Dim f_cijev_brojcanik_3 As String = "0"
                                    Dim f_cijev_visina_2_3 As String = "0"
                                    Dim f_cijev_bg_na_m_3 As String = "0"
                                    Dim f_cijev_uk_humusiranje_3 As String = "0"
                                    Dim f_cijev_vertikala_2_3 As String = "0"
                                    Dim f_cijev_duzina_3 As String = "0"
                                    Dim f_cijev_fi_drena_3 As String = "0"

                                    ' The counter for the third-line buffer starts at the
                                    ' application name, as in the other partner reads.
                                    Dim brojac_xData_3 As Integer = 0

                                    For Each tv_DL As Autodesk.AutoCAD.DatabaseServices.TypedValue In US_rb_DL_3

                                        If brojac_xData_3 = 0 Then
                                            f_cijev_aplikacija_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 1 Then
                                            f_cijev_sifra_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 2 Then
                                            f_cijev_profil_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 3 Then
                                            f_cijev_fi_hl_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 4 Then
                                            f_cijev_fi_tl_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 5 Then
                                            f_cijev_fi_ht_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 6 Then
                                            f_cijev_izol_hl_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 7 Then
                                            f_cijev_izol_tl_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 8 Then
                                            f_cijev_izol_ht_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 9 Then
                                            f_cijev_brojcanik_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 10 Then
                                            f_cijev_visina_2_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 11 Then
                                            f_cijev_bg_na_m_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 12 Then
                                            f_cijev_uk_humusiranje_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 13 Then
                                            f_cijev_vertikala_2_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 14 Then
                                            f_cijev_duzina_3 = tv_DL.Value.ToString
                                        End If

                                        If brojac_xData_3 = 15 Then
                                            f_cijev_fi_drena_3 = tv_DL.Value.ToString
                                        End If

                                        ' The third-line counter advances after the tests, the
                                        ' same way as the other two.
                                        brojac_xData_3 = brojac_xData_3 + 1

                                    Next


                                    Dim test3 As Double = 0.6
                                    If Mid(test3.ToString, 2, 1) = "." Then

                                        f_cijev_aplikacija_3 = f_cijev_aplikacija_3.Replace(",", ".")
                                        f_cijev_sifra_3 = f_cijev_sifra_3.Replace(",", ".")
                                        f_cijev_profil_3 = f_cijev_profil_3.Replace(",", ".")
                                        f_cijev_fi_hl_3 = f_cijev_fi_hl_3.Replace(",", ".")
                                        f_cijev_fi_tl_3 = f_cijev_fi_tl_3.Replace(",", ".")
                                        f_cijev_fi_ht_3 = f_cijev_fi_ht_3.Replace(",", ".")
                                        f_cijev_izol_hl_3 = f_cijev_izol_hl_3.Replace(",", ".")
                                        f_cijev_izol_tl_3 = f_cijev_izol_tl_3.Replace(",", ".")
                                        f_cijev_izol_ht_3 = f_cijev_izol_ht_3.Replace(",", ".")
                                        f_cijev_brojcanik_3 = f_cijev_brojcanik_3.Replace(",", ".")
                                        f_cijev_visina_2_3 = f_cijev_visina_2_3.Replace(",", ".")
                                        f_cijev_bg_na_m_3 = f_cijev_bg_na_m_3.Replace(",", ".")
                                        f_cijev_uk_humusiranje_3 = f_cijev_uk_humusiranje_3.Replace(",", ".")
                                        f_cijev_vertikala_2_3 = f_cijev_vertikala_2_3.Replace(",", ".")
                                        f_cijev_duzina_3 = f_cijev_duzina_3.Replace(",", ".")
                                        f_cijev_fi_drena_3 = f_cijev_fi_drena_3.Replace(",", ".")

                                    End If

                                    ' The same comma-culture rewrite as for the first partner, so
                                    ' the third line's code is rewritten as well.
                                    If Mid(test3.ToString, 2, 1) = "," Then

                                        f_cijev_aplikacija_3 = f_cijev_aplikacija_3.Replace(".", ",")
                                        f_cijev_sifra_3 = f_cijev_sifra_3.Replace(".", ",")
                                        f_cijev_profil_3 = f_cijev_profil_3.Replace(".", ",")
                                        f_cijev_fi_hl_3 = f_cijev_fi_hl_3.Replace(".", ",")
                                        f_cijev_fi_tl_3 = f_cijev_fi_tl_3.Replace(".", ",")
                                        f_cijev_fi_ht_3 = f_cijev_fi_ht_3.Replace(".", ",")
                                        f_cijev_izol_hl_3 = f_cijev_izol_hl_3.Replace(".", ",")
                                        f_cijev_izol_tl_3 = f_cijev_izol_tl_3.Replace(".", ",")
                                        f_cijev_izol_ht_3 = f_cijev_izol_ht_3.Replace(".", ",")
                                        f_cijev_brojcanik_3 = f_cijev_brojcanik_3.Replace(".", ",")
                                        f_cijev_visina_2_3 = f_cijev_visina_2_3.Replace(".", ",")
                                        f_cijev_bg_na_m_3 = f_cijev_bg_na_m_3.Replace(".", ",")
                                        f_cijev_uk_humusiranje_3 = f_cijev_uk_humusiranje_3.Replace(".", ",")
                                        f_cijev_vertikala_2_3 = f_cijev_vertikala_2_3.Replace(".", ",")
                                        f_cijev_duzina_3 = f_cijev_duzina_3.Replace(".", ",")
                                        f_cijev_fi_drena_3 = f_cijev_fi_drena_3.Replace(".", ",")

                                    End If

                                    ' This is set only when the second search matches; otherwise
                                    ' the Null from the start remains.
                                    LINIJA_ID_f_cijev_3 = us_Ent_DL_3.ObjectId

                                    'SAN, TEHNOLOGIJA, HID. VODOVOD, CIRKULACIJA, TANKA LINIJA
                                    If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                        ' The picked line's button is set yet again here, once per
                                        ' match of the second key.
                                        If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                            If f_cijev_fi_tl = "15" Then
                                                Form_cijev_form.RadioButton1.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "20" Then
                                                Form_cijev_form.RadioButton2.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "25" Then
                                                Form_cijev_form.RadioButton3.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "32" Then
                                                Form_cijev_form.RadioButton4.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "40" Then
                                                Form_cijev_form.RadioButton5.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "50" Then
                                                Form_cijev_form.RadioButton6.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "63" Then
                                                Form_cijev_form.RadioButton7.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton8.Checked = True
                                            Form_cijev_form.NumericUpDown2.Value = f_cijev_fi_tl
                                        End If

                                    End If
                                    If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                        If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                            If f_cijev_fi_tl = "15" Then
                                                Form_cijev_form.RadioButton17.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "20" Then
                                                Form_cijev_form.RadioButton18.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "25" Then
                                                Form_cijev_form.RadioButton19.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "32" Then
                                                Form_cijev_form.RadioButton20.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "40" Then
                                                Form_cijev_form.RadioButton21.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "50" Then
                                                Form_cijev_form.RadioButton22.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "63" Then
                                                Form_cijev_form.RadioButton23.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton24.Checked = True
                                            Form_cijev_form.NumericUpDown4.Value = f_cijev_fi_tl
                                        End If

                                    End If
                                    If "HT" = Microsoft.VisualBasic.Left(f_cijev_sifra, 2) Then
                                        If f_cijev_fi_tl = "15" Or f_cijev_fi_tl = "20" Or f_cijev_fi_tl = "25" Or f_cijev_fi_tl = "32" Or f_cijev_fi_tl = "40" Or f_cijev_fi_tl = "50" Or f_cijev_fi_tl = "63" Then

                                            If f_cijev_fi_tl = "15" Then
                                                Form_cijev_form.RadioButton9.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "20" Then
                                                Form_cijev_form.RadioButton10.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "25" Then
                                                Form_cijev_form.RadioButton11.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "32" Then
                                                Form_cijev_form.RadioButton12.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "40" Then
                                                Form_cijev_form.RadioButton13.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "50" Then
                                                Form_cijev_form.RadioButton14.Checked = True
                                            End If
                                            If f_cijev_fi_tl = "63" Then
                                                Form_cijev_form.RadioButton15.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton16.Checked = True
                                            Form_cijev_form.NumericUpDown3.Value = f_cijev_fi_tl
                                        End If

                                    End If

                                    ' The third line's own prefix picks its group, as for the
                                    ' first partner.
                                    If "HL" = Microsoft.VisualBasic.Left(f_cijev_sifra_3, 2) Then

                                        'isto
                                        If f_cijev_fi_tl_3 = "15" Or f_cijev_fi_tl_3 = "20" Or f_cijev_fi_tl_3 = "25" Or f_cijev_fi_tl_3 = "32" Or f_cijev_fi_tl_3 = "40" Or f_cijev_fi_tl_3 = "50" Or f_cijev_fi_tl_3 = "63" Then

                                            If f_cijev_fi_tl_3 = "15" Then
                                                Form_cijev_form.RadioButton1.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "20" Then
                                                Form_cijev_form.RadioButton2.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "25" Then
                                                Form_cijev_form.RadioButton3.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "32" Then
                                                Form_cijev_form.RadioButton4.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "40" Then
                                                Form_cijev_form.RadioButton5.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "50" Then
                                                Form_cijev_form.RadioButton6.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "63" Then
                                                Form_cijev_form.RadioButton7.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton8.Checked = True
                                            Form_cijev_form.NumericUpDown2.Value = f_cijev_fi_tl_3
                                        End If

                                    End If
                                    If "TL" = Microsoft.VisualBasic.Left(f_cijev_sifra_3, 2) Then

                                        'isto
                                        If f_cijev_fi_tl_3 = "15" Or f_cijev_fi_tl_3 = "20" Or f_cijev_fi_tl_3 = "25" Or f_cijev_fi_tl_3 = "32" Or f_cijev_fi_tl_3 = "40" Or f_cijev_fi_tl_3 = "50" Or f_cijev_fi_tl_3 = "63" Then

                                            If f_cijev_fi_tl_3 = "15" Then
                                                Form_cijev_form.RadioButton17.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "20" Then
                                                Form_cijev_form.RadioButton18.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "25" Then
                                                Form_cijev_form.RadioButton19.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "32" Then
                                                Form_cijev_form.RadioButton20.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "40" Then
                                                Form_cijev_form.RadioButton21.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "50" Then
                                                Form_cijev_form.RadioButton22.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "63" Then
                                                Form_cijev_form.RadioButton23.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton24.Checked = True
                                            Form_cijev_form.NumericUpDown4.Value = f_cijev_fi_tl_3
                                        End If

                                    End If
                                    ' Example: a picked "HL7" searches for "TL7" and "HT7". An
                                    ' "HT7" match with "90" checks RadioButton16 and sends 90 to
                                    ' NumericUpDown3.
                                    If "HT" = Microsoft.VisualBasic.Left(f_cijev_sifra_3, 2) Then

                                        'ISTO
                                        If f_cijev_fi_tl_3 = "15" Or f_cijev_fi_tl_3 = "20" Or f_cijev_fi_tl_3 = "25" Or f_cijev_fi_tl_3 = "32" Or f_cijev_fi_tl_3 = "40" Or f_cijev_fi_tl_3 = "50" Or f_cijev_fi_tl_3 = "63" Then

                                            If f_cijev_fi_tl_3 = "15" Then
                                                Form_cijev_form.RadioButton9.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "20" Then
                                                Form_cijev_form.RadioButton10.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "25" Then
                                                Form_cijev_form.RadioButton11.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "32" Then
                                                Form_cijev_form.RadioButton12.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "40" Then
                                                Form_cijev_form.RadioButton13.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "50" Then
                                                Form_cijev_form.RadioButton14.Checked = True
                                            End If
                                            If f_cijev_fi_tl_3 = "63" Then
                                                Form_cijev_form.RadioButton15.Checked = True
                                            End If
                                        Else
                                            Form_cijev_form.RadioButton16.Checked = True
                                            Form_cijev_form.NumericUpDown3.Value = f_cijev_fi_tl_3
                                        End If

                                    End If

                                Next

                            End If

                        End If 'tri linije

                        ' Groups that were enabled above but ended with no checked button are
                        ' disabled here. As a result, the dialog enables only groups that have a
                        ' diameter.
                        If Form_cijev_form.RadioButton1.Checked = False And Form_cijev_form.RadioButton2.Checked = False And Form_cijev_form.RadioButton3.Checked = False And Form_cijev_form.RadioButton4.Checked = False And Form_cijev_form.RadioButton5.Checked = False And Form_cijev_form.RadioButton6.Checked = False And Form_cijev_form.RadioButton7.Checked = False And Form_cijev_form.RadioButton8.Checked = False Then
                            ' Only the group's Enabled flag is cleared here. The radio buttons
                            ' inside keep the Enabled state set earlier.
                            Form_cijev_form.GroupBox1.Enabled = False
                        End If

                        If Form_cijev_form.RadioButton9.Checked = False And Form_cijev_form.RadioButton10.Checked = False And Form_cijev_form.RadioButton11.Checked = False And Form_cijev_form.RadioButton12.Checked = False And Form_cijev_form.RadioButton13.Checked = False And Form_cijev_form.RadioButton14.Checked = False And Form_cijev_form.RadioButton15.Checked = False And Form_cijev_form.RadioButton16.Checked = False Then
                            ' In the two-line case GroupBox2 is already off, so this test changes
                            ' nothing there.
                            Form_cijev_form.GroupBox2.Enabled = False
                        End If

                        If Form_cijev_form.RadioButton17.Checked = False And Form_cijev_form.RadioButton18.Checked = False And Form_cijev_form.RadioButton19.Checked = False And Form_cijev_form.RadioButton20.Checked = False And Form_cijev_form.RadioButton21.Checked = False And Form_cijev_form.RadioButton22.Checked = False And Form_cijev_form.RadioButton23.Checked = False And Form_cijev_form.RadioButton24.Checked = False Then
                            ' Example: a two-line pick "HL123" with "25" and no "TL123" partner
                            ' leaves GroupBox3 enabled with nothing checked. It is turned off
                            ' here, while GroupBox1 keeps RadioButton3.
                            Form_cijev_form.GroupBox3.Enabled = False
                        End If

                        ' ShowModalDialog blocks until the form closes. Commit follows only then,
                        ' so the transaction stays open while the dialog is shown.
                        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Form_cijev_form)
                        ' The form is disposed as soon as the dialog closes, so any value it holds
                        ' has to be taken while it is open.
                        Form_cijev_form.Dispose()


                        ' Commit keeps the application names registered earlier in this run.
                        acTrans.Commit()
                        ' Dispose after Commit ends the transaction before the Using block closes.
                        acTrans.Dispose()

                    End If

                End Using

                ' This runs after the transaction has ended; every Exit Sub path above skips it.
                If INT_GASI_LEJERE = 1 Then
                    ' INT_GASI_LEJERE is read here but not assigned anywhere in this method.
                    Call gasi_lejere()
                End If

            ' Cancel, Error and any other status take the same path. No transaction is started,
            ' and only the INT_GASI_LEJERE check runs.
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel
                If INT_GASI_LEJERE = 1 Then
                    Call gasi_lejere()
                End If

            ' An error from the prompt gets the same treatment as Cancel.
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.Error
                If INT_GASI_LEJERE = 1 Then
                    Call gasi_lejere()
                End If

            ' Any other status also runs only the layer check.
            Case Else
                If INT_GASI_LEJERE = 1 Then
                    Call gasi_lejere()
                End If

        End Select

    End Sub

    ' Checks the button for one line's diameter in the group named by its code prefix:
    ' HL uses buttons 1 to 8, HT 9 to 16 and TL 17 to 24, the last of each being the free value.
    Private Sub postavi_promjer_linije(ByVal forma As Form_cijev, ByVal sifra As String, ByVal promjer As String)
        ' tipke stays Nothing unless the code starts with HL, HT or TL. In that case the method
        ' returns without changing the form.
        Dim tipke() As Windows.Forms.RadioButton = Nothing
        ' This is the free-value box paired with the chosen buttons.
        Dim slobodna As Windows.Forms.NumericUpDown = Nothing
        If "HL" = Microsoft.VisualBasic.Left(sifra, 2) Then
            ' The order matters: indices 0 to 6 follow the sizes in promjeri below, and index 7 is
            ' the free-value button.
            tipke = New Windows.Forms.RadioButton() {forma.RadioButton1, forma.RadioButton2, forma.RadioButton3, forma.RadioButton4, forma.RadioButton5, forma.RadioButton6, forma.RadioButton7, forma.RadioButton8}
            slobodna = forma.NumericUpDown2
        End If
        ' HT maps to the middle group here, as in the three-line loops.
        If "HT" = Microsoft.VisualBasic.Left(sifra, 2) Then
            tipke = New Windows.Forms.RadioButton() {forma.RadioButton9, forma.RadioButton10, forma.RadioButton11, forma.RadioButton12, forma.RadioButton13, forma.RadioButton14, forma.RadioButton15, forma.RadioButton16}
            slobodna = forma.NumericUpDown3
        End If
        If "TL" = Microsoft.VisualBasic.Left(sifra, 2) Then
            tipke = New Windows.Forms.RadioButton() {forma.RadioButton17, forma.RadioButton18, forma.RadioButton19, forma.RadioButton20, forma.RadioButton21, forma.RadioButton22, forma.RadioButton23, forma.RadioButton24}
            ' NumericUpDown4 takes the free value for a TL code.
            slobodna = forma.NumericUpDown4
        End If
        ' A code such as "0", the default when the buffer is short, leaves by this exit.
        If tipke Is Nothing Then
            Exit Sub
        End If
        ' These are the seven sizes that have their own buttons, in button order.
        Dim promjeri() As String = {"15", "20", "25", "32", "40", "50", "63"}
        ' Array.IndexOf uses string equality, so the match is exact: "32" gives 3, while "32.0" or
        ' " 32" gives -1.
        Dim indeks As Integer = Array.IndexOf(promjeri, promjer)
        If indeks >= 0 Then
            ' Example: a code with "32" checks index 3, which is RadioButton4 for HL,
            ' RadioButton12 for HT and RadioButton20 for TL.
            tipke(indeks).Checked = True
        Else
            ' Index 7 is the free-value button of the chosen group.
            tipke(7).Checked = True
            ' This helper has no On Error statement of its own. A value that fails to convert, or
            ' is out of range, raises to specijevi, whose Resume Next continues after the Call;
            ' the free-value button is already checked by then.
            slobodna.Value = promjer
        End If
    End Sub

End Module
