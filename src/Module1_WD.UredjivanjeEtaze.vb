' Edits and reorders the levels listed in mypalleteWD.ListView1 together with the circle markers
' that store per-level data as "SolvoZa_INFO" extended data. WDCADCOM2 reads the selected row,
' copies that row's entries from each marker's semicolon-separated lists into frm_nivo and shows
' the form modally, without writing to the drawing. WDCADCOM3, compiled only when BRICSCAD is
' defined, moves the selected row up one place and swaps the matching entries in every marker's
' lists, so that list entry i keeps describing palette row i. Both run only while the palette is
' visible, call PROVJERI_POSTAVKE and KREIRAJ_POTREBNE_LEJERE first, run under On Error Resume
' Next, and call gasi_lejere at the end when INT_GASI_LEJERE is 1.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime

Partial Module Module1_WD

    ''' <summary>
    ''' Takes the row selected in the palette, rejects "Nivo0", fills frm_nivo from the row and from
    ''' the marker XData at the same index, then shows the form and returns once it is closed.
    ''' </summary>
    Public Sub WDCADCOM2()
        ' Gives keyboard focus to the main application window before any work; the same call runs
        ' again after the dialog closes.
        SetFocus(Application.MainWindow.Handle)
        If mypalleteWD.Visible Then
            ' From here on, a run-time error skips only the statement that raised it and execution
            ' carries on. The Err.Number check below depends on this to detect an empty selection,
            ' and a failed list lookup or number conversion further down simply leaves that
            ' control as it was.
            On Error Resume Next
            PROVJERI_POSTAVKE()

            KREIRAJ_POTREBNE_LEJERE()

            Dim index As Integer
            ' Err.Number is cleared first so the check below reacts only to the SelectedItems(0)
            ' lookup, which fails when no row is selected.
            Err.Number = 0
            index = mypalleteWD.ListView1.SelectedItems(0).Index
            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", MsgBoxStyle.OkOnly, Naziv_aplikacije)
                Exit Sub
            End If

            ' Column 1 holds the level name. The row named "Nivo0" cannot be edited here, so the
            ' method stops before any form field is touched.
            If mypalleteWD.ListView1.Items(index).SubItems(1).Text = "Nivo0" Then
                MsgBox("Nije moguće mijenjati Nivo0, potrebno je dodati vlastitu etažu!", MsgBoxStyle.OkOnly, Naziv_aplikacije)
                Exit Sub
            End If

            ' ind_public and Novi_nivo_int are module-level values. They are set here, before
            ' ShowModalDialog, so they hold this call's values while the form is open.
            ind_public = index

            Novi_nivo_int = 0
            ' All ten boxes are emptied first. A box that later gets no value, because no marker
            ' matched or a list has no entry at index, then shows empty text rather than text from
            ' an earlier call.
            frm_nivo.TextBox1.Text = ""
            frm_nivo.TextBox2.Text = ""
            frm_nivo.TextBox3.Text = ""
            frm_nivo.TextBox4.Text = ""
            frm_nivo.TextBox5.Text = ""
            frm_nivo.TextBox6.Text = ""
            frm_nivo.TextBox7.Text = ""
            frm_nivo.TextBox8.Text = ""
            frm_nivo.TextBox9.Text = ""
            frm_nivo.TextBox10.Text = ""


            frm_nivo.TextBox1.Text = mypalleteWD.ListView1.Items(index).SubItems(1).Text

            ' Column 2 holds the level height as text. It may have been stored with either "." or
            ' "," as its decimal mark.
            Dim visina As String = mypalleteWD.ListView1.Items(index).SubItems(2).Text

            ' Formatting 0.6 with the current culture gives "0.6" or "0,6", and its second
            ' character is that culture's decimal separator.
            Dim vrijednost As Double = 0.6
            Dim separator As String
            separator = Mid(vrijednost.ToString, 2, 1)


            ' Every "," or "." in the height is turned into the current separator so CDec can
            ' parse it. Under a "." culture, "3,20" becomes "3.20" and parses to 3.2; under a ","
            ' culture, "3.20" becomes "3,20".
            If separator = "." Then
                visina = visina.Replace(",", ".")
            End If

            If separator = "," Then
                visina = visina.Replace(".", ",")
            End If

            ' If CDec fails or the value is outside the control's Minimum to Maximum, the error is
            ' skipped and NumericUpDown1 keeps its previous value.
            frm_nivo.NumericUpDown1.Value = CDec(visina)


            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' The document is locked because this code runs from a palette rather than from a
            ' command. The Using block releases the lock on every exit path, including the Exit
            ' Sub inside the loop.
            Using doclock As DocumentLock = doc.LockDocument()


                Using trans As Transaction = db.TransactionManager.StartTransaction()


                    Dim ids As ObjectIdCollection
                    ids = New ObjectIdCollection()

                    ' The filter picks every circle in the drawing that carries "SolvoZa_INFO"
                    ' extended data. These circles are the level markers.
                    Dim acTypValAr(1) As TypedValue
                    ' DxfCode.Start takes a comma-separated list of entity type names, so this
                    ' matches circles only. The second filter entry further requires XData
                    ' registered under "SolvoZa_INFO".
                    acTypValAr.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 1)
                    Dim selFtr As New SelectionFilter(acTypValAr)


                    Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                    ' SelectAll searches the whole drawing without prompting the user. When
                    ' nothing matches, Status is not OK and the boxes stay as they were cleared
                    ' above.
                    Dim res As PromptSelectionResult = ed.SelectAll(selFtr)

                    If (res.Status = PromptStatus.OK) Then
                        Dim sSet As SelectionSet
                        sSet = res.Value

                        ids = New ObjectIdCollection(sSet.GetObjectIds())

                        ' Every marker writes to the same text boxes. With several markers, the
                        ' last one in selection-set order decides what the form shows.
                        For Each id As Object In ids

                            ' The markers are opened only for reading. This method never writes to
                            ' the drawing.
                            Dim ent As Entity = trans.GetObject(id, OpenMode.ForRead)

                            Dim posl As Integer = 0

                            Dim resultBuffer As ResultBuffer
                            resultBuffer = ent.GetXDataForApplication("SolvoZa_INFO")

                            ' Leaving here skips the remaining markers and the dialog, so the form
                            ' is not shown at all.
                            If resultBuffer Is Nothing Then
                                trans.Dispose()
                                Exit Sub
                            End If

                            Dim SolvoZa_INFO1 As String = ""
                            Dim naziv As String = ""
                            Dim SolvoZa_INFO2 As String = ""
                            Dim SolvoZa_INFO3 As String = ""
                            Dim SolvoZa_INFO4 As String = ""
                            Dim SolvoZa_INFO5 As String = ""
                            Dim SolvoZa_INFO6 As String = ""
                            Dim SolvoZa_INFO7 As String = ""


                            Dim arrSolvoZa_INFO() As String


                            ' The counter posl follows buffer order. Entry 0 is the application
                            ' name, entries 1 to 8 fill the eight strings, and any later entries,
                            ' such as the "0" padding that WDCADCOM3 writes, are ignored.
                            For Each tV As TypedValue In resultBuffer
                                If posl = 1 Then SolvoZa_INFO1 = tV.Value.ToString
                                If posl = 2 Then naziv = tV.Value.ToString
                                If posl = 3 Then SolvoZa_INFO2 = tV.Value.ToString
                                If posl = 4 Then SolvoZa_INFO3 = tV.Value.ToString
                                If posl = 5 Then SolvoZa_INFO4 = tV.Value.ToString
                                If posl = 6 Then SolvoZa_INFO5 = tV.Value.ToString
                                If posl = 7 Then SolvoZa_INFO6 = tV.Value.ToString
                                If posl = 8 Then SolvoZa_INFO7 = tV.Value.ToString

                                posl = posl + 1
                            Next tV

                            ' The same separator normalisation as for the height is applied to all
                            ' eight strings, so numeric list entries match the culture the form
                            ' will parse them with.
                            Dim vrijednost1 As Double = 0.6
                            Dim separator1 As String
                            separator1 = Mid(vrijednost1.ToString, 2, 1)


                            If separator1 = "." Then
                                SolvoZa_INFO1 = SolvoZa_INFO1.Replace(",", ".")
                                naziv = naziv.Replace(",", ".")
                                SolvoZa_INFO2 = SolvoZa_INFO2.Replace(",", ".")
                                SolvoZa_INFO3 = SolvoZa_INFO3.Replace(",", ".")
                                SolvoZa_INFO4 = SolvoZa_INFO4.Replace(",", ".")
                                SolvoZa_INFO5 = SolvoZa_INFO5.Replace(",", ".")
                                SolvoZa_INFO6 = SolvoZa_INFO6.Replace(",", ".")
                                SolvoZa_INFO7 = SolvoZa_INFO7.Replace(",", ".")
                            End If

                            If separator1 = "," Then
                                SolvoZa_INFO1 = SolvoZa_INFO1.Replace(".", ",")
                                naziv = naziv.Replace(".", ",")
                                SolvoZa_INFO2 = SolvoZa_INFO2.Replace(".", ",")
                                SolvoZa_INFO3 = SolvoZa_INFO3.Replace(".", ",")
                                SolvoZa_INFO4 = SolvoZa_INFO4.Replace(".", ",")
                                SolvoZa_INFO5 = SolvoZa_INFO5.Replace(".", ",")
                                SolvoZa_INFO6 = SolvoZa_INFO6.Replace(".", ",")
                                SolvoZa_INFO7 = SolvoZa_INFO7.Replace(".", ",")
                            End If


                            ' Each Split overwrites arrSolvoZa_INFO, so only the split of
                            ' SolvoZa_INFO2 is left when TextBox2 is filled. Entry index of a list
                            ' belongs to palette row index. For example, with "a;b;c" and index 1,
                            ' TextBox2 gets "b".
                            arrSolvoZa_INFO = SolvoZa_INFO1.Split(";"c)
                            arrSolvoZa_INFO = naziv.Split(";"c)
                            arrSolvoZa_INFO = SolvoZa_INFO2.Split(";"c)
                            frm_nivo.TextBox2.Text = arrSolvoZa_INFO(index)

                            arrSolvoZa_INFO = SolvoZa_INFO3.Split(";"c)
                            frm_nivo.TextBox3.Text = arrSolvoZa_INFO(index)
                            ' TextBox4, TextBox7 and TextBox10 are always set to "0", whatever the
                            ' markers hold.
                            frm_nivo.TextBox4.Text = "0"
                            arrSolvoZa_INFO = SolvoZa_INFO4.Split(";"c)
                            frm_nivo.TextBox5.Text = arrSolvoZa_INFO(index)
                            arrSolvoZa_INFO = SolvoZa_INFO5.Split(";"c)
                            frm_nivo.TextBox6.Text = arrSolvoZa_INFO(index)
                            frm_nivo.TextBox7.Text = "0"
                            arrSolvoZa_INFO = SolvoZa_INFO6.Split(";"c)
                            frm_nivo.TextBox8.Text = arrSolvoZa_INFO(index)
                            arrSolvoZa_INFO = SolvoZa_INFO7.Split(";"c)
                            frm_nivo.TextBox9.Text = arrSolvoZa_INFO(index)
                            frm_nivo.TextBox10.Text = "0"
                        Next
                    End If


                    ' The transaction ends without Commit. This is harmless here because nothing
                    ' was opened for write.
                    trans.Dispose()
                End Using


            End Using


            ' The call blocks until frm_nivo is closed. The layer step and the focus reset below
            ' run only after that.
            Application.ShowModalDialog(frm_nivo)

            ' gasi_lejere runs only when the module-level flag INT_GASI_LEJERE equals 1.
            If INT_GASI_LEJERE = 1 Then
                gasi_lejere()
            End If

            SetFocus(Application.MainWindow.Handle)

        End If
    End Sub

#If BRICSCAD Then
    ''' <summary>
    ''' Moves the selected level up one row. It swaps the name and height with the row above in the
    ''' palette, then swaps entries index and index - 1 in all eight lists of every marker, writes
    ''' the XData back and commits.
    ''' </summary>
    Public Sub WDCADCOM3()
        SetFocus(Application.MainWindow.Handle)
        If mypalleteWD.Visible Then
            On Error Resume Next
            PROVJERI_POSTAVKE()

            KREIRAJ_POTREBNE_LEJERE()

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Dim index As Integer

            ' As in WDCADCOM2, an empty selection makes SelectedItems(0) fail. The cleared
            ' Err.Number then shows the failure, and the method stops.
            Err.Number = 0
            index = mypalleteWD.ListView1.SelectedItems(0).Index
            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", MsgBoxStyle.OkOnly, Naziv_aplikacije)
                Exit Sub
            End If

            Dim kot1 As String
            Dim txt1 As String
            Dim kot2 As String
            Dim txt2 As String


            ' Nothing moves unless there are at least two rows and the selected row is not the top
            ' one. For example, with index 2 the rows at 2 and 1 trade places, while with index 0
            ' neither the palette nor the drawing is changed.
            If mypalleteWD.ListView1.Items.Count > 1 And index > 0 Then

                ' Only the text in columns 1 and 2 is exchanged. The ListViewItem objects and any
                ' other columns stay where they are.
                txt1 = mypalleteWD.ListView1.Items(index - 1).SubItems(1).Text
                txt2 = mypalleteWD.ListView1.Items(index - 1).SubItems(2).Text

                kot1 = mypalleteWD.ListView1.Items(index).SubItems(1).Text
                kot2 = mypalleteWD.ListView1.Items(index).SubItems(2).Text

                mypalleteWD.ListView1.Items(index - 1).SubItems(1).Text = kot1
                mypalleteWD.ListView1.Items(index - 1).SubItems(2).Text = kot2

                mypalleteWD.ListView1.Items(index).SubItems(1).Text = txt1
                mypalleteWD.ListView1.Items(index).SubItems(2).Text = txt2

                ' Selecting row index - 1 keeps the moved level selected, so calling the command
                ' again moves it up another row.
                mypalleteWD.ListView1.Focus()
                mypalleteWD.ListView1.Items(index - 1).Selected = True


                ' The drawing is edited only inside this If, so a rejected move leaves the XData
                ' untouched.
                Using doclock As DocumentLock = doc.LockDocument()


                    Using trans As Transaction = db.TransactionManager.StartTransaction()


                        Dim ids As ObjectIdCollection
                        ids = New ObjectIdCollection()

                        Dim acTypValAr(1) As TypedValue
                        acTypValAr.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 1)
                        Dim selFtr As New SelectionFilter(acTypValAr)


                        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                        Dim res As PromptSelectionResult = ed.SelectAll(selFtr)

                        If (res.Status = PromptStatus.OK) Then
                            Dim sSet As SelectionSet
                            sSet = res.Value

                            ids = New ObjectIdCollection(sSet.GetObjectIds())

                            ' Each marker carries its own copy of the lists, and the same swap is
                            ' applied to each one independently.
                            For Each id As Object In ids

                                Dim ent As Entity = trans.GetObject(id, OpenMode.ForRead)

                                Dim posl As Integer = 0

                                Dim resultBuffer As ResultBuffer
                                resultBuffer = ent.GetXDataForApplication("SolvoZa_INFO")

                                ' Exiting here skips the Commit. Disposing the transaction then
                                ' discards XData already assigned to earlier markers in this loop,
                                ' while the palette rows have already been swapped.
                                If resultBuffer Is Nothing Then
                                    trans.Dispose()
                                    Exit Sub
                                End If

                                Dim SolvoZa_INFO1 As String = ""
                                Dim naziv As String = ""
                                Dim SolvoZa_INFO2 As String = ""
                                Dim SolvoZa_INFO3 As String = ""
                                Dim SolvoZa_INFO4 As String = ""
                                Dim SolvoZa_INFO5 As String = ""
                                Dim SolvoZa_INFO6 As String = ""
                                Dim SolvoZa_INFO7 As String = ""


                                Dim arrSolvoZa_INFO() As String


                                For Each tV As TypedValue In resultBuffer
                                    If posl = 1 Then SolvoZa_INFO1 = tV.Value.ToString
                                    If posl = 2 Then naziv = tV.Value.ToString
                                    If posl = 3 Then SolvoZa_INFO2 = tV.Value.ToString
                                    If posl = 4 Then SolvoZa_INFO3 = tV.Value.ToString
                                    If posl = 5 Then SolvoZa_INFO4 = tV.Value.ToString
                                    If posl = 6 Then SolvoZa_INFO5 = tV.Value.ToString
                                    If posl = 7 Then SolvoZa_INFO6 = tV.Value.ToString
                                    If posl = 8 Then SolvoZa_INFO7 = tV.Value.ToString

                                    posl = posl + 1
                                Next

                                ' The lists are normalised to the current decimal separator before
                                ' they are written back. After a swap, the stored text can
                                ' therefore change even in entries that did not move.
                                Dim vrijednost1 As Double = 0.6
                                Dim separator1 As String
                                separator1 = Mid(vrijednost1.ToString, 2, 1)


                                If separator1 = "." Then
                                    SolvoZa_INFO1 = SolvoZa_INFO1.Replace(",", ".")
                                    naziv = naziv.Replace(",", ".")
                                    SolvoZa_INFO2 = SolvoZa_INFO2.Replace(",", ".")
                                    SolvoZa_INFO3 = SolvoZa_INFO3.Replace(",", ".")
                                    SolvoZa_INFO4 = SolvoZa_INFO4.Replace(",", ".")
                                    SolvoZa_INFO5 = SolvoZa_INFO5.Replace(",", ".")
                                    SolvoZa_INFO6 = SolvoZa_INFO6.Replace(",", ".")
                                    SolvoZa_INFO7 = SolvoZa_INFO7.Replace(",", ".")
                                End If

                                If separator1 = "," Then
                                    SolvoZa_INFO1 = SolvoZa_INFO1.Replace(".", ",")
                                    naziv = naziv.Replace(".", ",")
                                    SolvoZa_INFO2 = SolvoZa_INFO2.Replace(".", ",")
                                    SolvoZa_INFO3 = SolvoZa_INFO3.Replace(".", ",")
                                    SolvoZa_INFO4 = SolvoZa_INFO4.Replace(".", ",")
                                    SolvoZa_INFO5 = SolvoZa_INFO5.Replace(".", ",")
                                    SolvoZa_INFO6 = SolvoZa_INFO6.Replace(".", ",")
                                    SolvoZa_INFO7 = SolvoZa_INFO7.Replace(".", ",")
                                End If


                                Dim oEnt As DBObject = Nothing
                                ' The same entity is reopened for write within this transaction,
                                ' which the XData assignment at the end requires.
                                oEnt = trans.GetObject(ent.ObjectId, OpenMode.ForWrite)

                                Dim rat As RegAppTable
                                ' An application name must be in the RegAppTable before XData can
                                ' be stored under it. UpgradeOpen switches the table from read to
                                ' write, and AddNewlyCreatedDBObject hands the new record to the
                                ' transaction.
                                rat = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)

                                If Not rat.Has("SolvoZa_INFO") Then
                                    rat.UpgradeOpen()

                                    Dim ratr As New RegAppTableRecord
                                    ratr.Name = "SolvoZa_INFO"

                                    rat.Add(ratr)
                                    trans.AddNewlyCreatedDBObject(ratr, True)

                                End If


                                ' Row index and index - 1 swap places in each list and the list is
                                ' joined back with ";". For example "a;b;c" with index 2 becomes
                                ' "a;c;b". The same swap runs on all eight lists so every list
                                ' stays aligned with the palette rows. A list with no entry at
                                ' index is left as it is.
                                arrSolvoZa_INFO = SolvoZa_INFO1.Split(";"c)
                                Dim stril1 As String = arrSolvoZa_INFO(index)
                                Dim stril2 As String = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                ' The entries are joined back with ";" in their original order.
                                ' Empty entries are kept, so "a;;c" still has three entries and
                                ' later indexes stay valid.
                                Dim l As Integer
                                For l = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If l = 0 Then
                                        SolvoZa_INFO1 = arrSolvoZa_INFO(l)
                                    Else
                                        SolvoZa_INFO1 = SolvoZa_INFO1 & ";" & arrSolvoZa_INFO(l)
                                    End If
                                Next

                                ' The same split, swap and join is repeated for naziv and for
                                ' SolvoZa_INFO2 to SolvoZa_INFO7. Each list has its own loop
                                ' variable, but all of them share arrSolvoZa_INFO, stril1 and
                                ' stril2.
                                arrSolvoZa_INFO = naziv.Split(";"c)
                                stril1 = arrSolvoZa_INFO(index)
                                stril2 = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                Dim m As Integer
                                For m = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If m = 0 Then
                                        naziv = arrSolvoZa_INFO(m)
                                    Else
                                        naziv = naziv & ";" & arrSolvoZa_INFO(m)
                                    End If
                                Next

                                arrSolvoZa_INFO = SolvoZa_INFO2.Split(";"c)
                                stril1 = arrSolvoZa_INFO(index)
                                stril2 = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                Dim j As Integer
                                For j = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If j = 0 Then
                                        SolvoZa_INFO2 = arrSolvoZa_INFO(j)
                                    Else
                                        SolvoZa_INFO2 = SolvoZa_INFO2 & ";" & arrSolvoZa_INFO(j)
                                    End If
                                Next

                                arrSolvoZa_INFO = SolvoZa_INFO3.Split(";"c)
                                stril1 = arrSolvoZa_INFO(index)
                                stril2 = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                Dim k As Integer
                                For k = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If k = 0 Then
                                        SolvoZa_INFO3 = arrSolvoZa_INFO(k)
                                    Else
                                        SolvoZa_INFO3 = SolvoZa_INFO3 & ";" & arrSolvoZa_INFO(k)
                                    End If
                                Next

                                arrSolvoZa_INFO = SolvoZa_INFO4.Split(";"c)
                                stril1 = arrSolvoZa_INFO(index)
                                stril2 = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                Dim l1 As Integer
                                For l1 = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If l1 = 0 Then
                                        SolvoZa_INFO4 = arrSolvoZa_INFO(l1)
                                    Else
                                        SolvoZa_INFO4 = SolvoZa_INFO4 & ";" & arrSolvoZa_INFO(l1)
                                    End If
                                Next


                                arrSolvoZa_INFO = SolvoZa_INFO5.Split(";"c)
                                stril1 = arrSolvoZa_INFO(index)
                                stril2 = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                Dim l2 As Integer
                                For l2 = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If l2 = 0 Then
                                        SolvoZa_INFO5 = arrSolvoZa_INFO(l2)
                                    Else
                                        SolvoZa_INFO5 = SolvoZa_INFO5 & ";" & arrSolvoZa_INFO(l2)
                                    End If
                                Next


                                arrSolvoZa_INFO = SolvoZa_INFO6.Split(";"c)
                                stril1 = arrSolvoZa_INFO(index)
                                stril2 = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                Dim l3 As Integer
                                For l3 = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If l3 = 0 Then
                                        SolvoZa_INFO6 = arrSolvoZa_INFO(l3)
                                    Else
                                        SolvoZa_INFO6 = SolvoZa_INFO6 & ";" & arrSolvoZa_INFO(l3)
                                    End If
                                Next

                                arrSolvoZa_INFO = SolvoZa_INFO7.Split(";"c)
                                stril1 = arrSolvoZa_INFO(index)
                                stril2 = arrSolvoZa_INFO(index - 1)

                                If UBound(arrSolvoZa_INFO) >= index Then arrSolvoZa_INFO(index - 1) = stril1
                                arrSolvoZa_INFO(index) = stril2

                                Dim l4 As Integer
                                For l4 = 0 To UBound(arrSolvoZa_INFO, 1)
                                    If l4 = 0 Then
                                        SolvoZa_INFO7 = arrSolvoZa_INFO(l4)
                                    Else
                                        SolvoZa_INFO7 = SolvoZa_INFO7 & ";" & arrSolvoZa_INFO(l4)
                                    End If
                                Next

                                ' The rebuilt buffer has 16 entries: the application name at 0,
                                ' the eight swapped lists at 1 to 8, and "0" at 9 to 15. Assigning
                                ' it to XData replaces what this marker held under "SolvoZa_INFO".
                                Dim ar(15) As TypedValue
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 0)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, SolvoZa_INFO1), 1)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, naziv), 2)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, SolvoZa_INFO2), 3)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, SolvoZa_INFO3), 4)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, SolvoZa_INFO4), 5)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, SolvoZa_INFO5), 6)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, SolvoZa_INFO6), 7)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, SolvoZa_INFO7), 8)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                                ar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)

                                ' The buffer keeps the array order, so the eight strings sit at
                                ' positions 1 to 8, where WDCADCOM2 reads them.
                                resultBuffer = New ResultBuffer(ar)

                                oEnt.XData = resultBuffer ' sve je dodano

                            Next

                        End If

                        ' Commit applies the XData of all markers together. Dispose then ends the
                        ' transaction, as the Using block would.
                        trans.Commit()
                        trans.Dispose()
                    End Using
                End Using

            End If
            ' This runs whether or not a swap took place, including when the top row was selected.
            If INT_GASI_LEJERE = 1 Then
                gasi_lejere()
            End If
        End If
        ' Unlike in WDCADCOM2, focus is returned to the main window even when the palette is not
        ' visible, because this line is outside the visibility check.
        SetFocus(Application.MainWindow.Handle)
    End Sub
#End If

End Module
