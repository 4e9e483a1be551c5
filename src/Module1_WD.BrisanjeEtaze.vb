' Removes one floor from the drawing's data: the selected row leaves the palette ListView, the
' remaining rows are renumbered from zero, and the matching entry is cut out of the per-floor
' lists stored in circles' XData. The row index also serves as the position inside each
' semicolon-separated XData list, so row order and list order must stay aligned. Errors are
' collected through On Error Resume Next and Err.Number rather than exceptions. Drawing changes
' are committed in one transaction only when no error was recorded; otherwise the removed row is
' put back.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Module Module1_WD


    ''' <summary>
    ''' Removes the floor selected in the palette list, renumbers the remaining items, and removes
    ''' that floor's entry from the SolvoZa_INFO XData of every matching circle.
    ''' </summary>
    Public Sub WDCADCOM5()
        ' Moves keyboard focus to the main application window before the command works; the same
        ' call at the end restores it after the ListView took focus.
        SetFocus(Application.MainWindow.Handle)
        ' The command does nothing, apart from the focus calls, unless the palette is showing.
        If mypalleteWD.Visible = True Then
            ' From here on any runtime error is stored in Err and execution continues with the
            ' next statement. That is why Err.Number is cleared before risky steps and checked
            ' after them.
            On Error Resume Next
            PROVJERI_POSTAVKE()

            KREIRAJ_POTREBNE_LEJERE()

            Dim mydwg As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = mydwg.Database
            ' Cleared so that only a failure of the selection lookup below is detected.
            Err.Number = 0
            ' SelectedItems(0) fails when no row is selected. Under Resume Next that failure only
            ' sets Err, and the check below turns it into the message and an early exit.
            Dim poziciaINDEX As Integer = mypalleteWD.ListView1.SelectedItems(0).Index

            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", , Naziv_aplikacije)
                Exit Sub

            End If
            ' With a single row nothing is removed, so the list always keeps at least one floor.
            If mypalleteWD.ListView1.Items.Count > 1 Then

                ' The row is kept so it can be reinserted at the same index if updating the
                ' circles fails.
                Dim uklonjenaEtaza As System.Windows.Forms.ListViewItem = mypalleteWD.ListView1.Items(poziciaINDEX)
                mypalleteWD.ListView1.Items.RemoveAt(poziciaINDEX)
                For i = 0 To mypalleteWD.ListView1.Items.Count - 1
                    ' Row text is rewritten to its zero-based index. After a removal, row numbers
                    ' therefore keep matching positions in the XData lists.
                    mypalleteWD.ListView1.Items(i).SubItems(0).Text = i.ToString
                Next

                mypalleteWD.ListView1.Focus()
                ' Chooses the row to select after removal. For example, with 3 rows and index 2
                ' removed, the count becomes 2, so row 1 is selected. Otherwise the row that slid
                ' into the removed slot is selected.
                If poziciaINDEX = mypalleteWD.ListView1.Items.Count Then
                    mypalleteWD.ListView1.Items(poziciaINDEX - 1).Selected = True
                Else
                    mypalleteWD.ListView1.Items(poziciaINDEX).Selected = True
                End If


                ' The document is locked so the database can be written from the palette-driven
                ' call. Both the lock and the transaction end when their Using blocks close.
                Using docloc = mydwg.LockDocument
                    ' Cleared again so that only failures while updating circles decide between
                    ' commit and restore.
                    Err.Number = 0
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        Dim acObjIdColl As ObjectIdCollection = New ObjectIdCollection()
                        Dim acTypValAr(1) As TypedValue
                        ' The Start code limits the selection to circles. The application-name
                        ' code limits it further to circles that carry SolvoZa_INFO XData.
                        acTypValAr.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 1)
                        Dim selFtype As SelectionFilter = New SelectionFilter(acTypValAr)
                        ' SelectAll searches the whole drawing with the filter. If nothing
                        ' matches, the status is not OK and the loop is skipped. The transaction
                        ' then commits with no changes, while the palette row stays removed.
                        Dim rez_selsetallIN As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(selFtype)
                        If rez_selsetallIN.Status = PromptStatus.OK Then

                            Dim acSSet As SelectionSet = rez_selsetallIN.Value
                            acObjIdColl = New ObjectIdCollection(acSSet.GetObjectIds)

                            For Each objID In acObjIdColl

                                ' Opened for read only to fetch the XData; the same entity is
                                ' opened again for write further down.
                                Dim acEnt As Entity = tr.GetObject(objID, OpenMode.ForRead)

                                ' i counts positions in the buffer. Position 0 holds the
                                ' application name, positions 1 to 8 are copied into the eight
                                ' fields, and any later values are ignored.
                                Dim i As Integer = 0
                                Dim rb As ResultBuffer
                                rb = acEnt.GetXDataForApplication("SolvoZa_INFO")
                                ' If a circle returns no XData for this application, the whole
                                ' procedure ends here. Nothing is committed, and the transaction
                                ' is discarded when the Using blocks are left. The palette row
                                ' stays removed, and the final layer and focus calls are skipped.
                                If rb Is Nothing Then
                                    Exit Sub
                                End If
                                Dim pozicija1 As String = ""
                                Dim pozicija2 As String = ""
                                Dim pozicija3 As String = ""
                                Dim pozicija4 As String = ""
                                Dim pozicija5 As String = ""
                                Dim pozicija6 As String = ""
                                Dim pozicija7 As String = ""
                                Dim pozicija8 As String = ""
                                For Each Typd As TypedValue In rb
                                    If i = 1 Then
                                        pozicija1 = Typd.Value.ToString
                                    End If
                                    If i = 2 Then
                                        pozicija2 = Typd.Value.ToString
                                    End If
                                    If i = 3 Then
                                        pozicija3 = Typd.Value.ToString
                                    End If
                                    If i = 4 Then
                                        pozicija4 = Typd.Value.ToString
                                    End If
                                    If i = 5 Then
                                        pozicija5 = Typd.Value.ToString
                                    End If
                                    If i = 6 Then
                                        pozicija6 = Typd.Value.ToString
                                    End If
                                    If i = 7 Then
                                        pozicija7 = Typd.Value.ToString
                                    End If
                                    If i = 8 Then
                                        pozicija8 = Typd.Value.ToString
                                    End If
                                    i += 1
                                Next


                                ' Converting 0.6 to text with the current culture gives "0.6" or
                                ' "0,6". The second character is therefore the decimal separator
                                ' in use.
                                Dim tip_tacke As Double = 0.6
                                ' Every field is rewritten to use the current culture's decimal
                                ' separator. For example, under a comma culture "1.25;3.5" becomes
                                ' "1,25;3,5". Semicolons are untouched because only dots and
                                ' commas are swapped.
                                If Mid(tip_tacke.ToString, 2, 1) = "." Then
                                    pozicija1 = pozicija1.Replace(",", ".")
                                    pozicija2 = pozicija2.Replace(",", ".")
                                    pozicija3 = pozicija3.Replace(",", ".")
                                    pozicija4 = pozicija4.Replace(",", ".")
                                    pozicija5 = pozicija5.Replace(",", ".")
                                    pozicija6 = pozicija6.Replace(",", ".")
                                    pozicija7 = pozicija7.Replace(",", ".")
                                    pozicija8 = pozicija8.Replace(",", ".")
                                End If
                                If Mid(tip_tacke.ToString, 2, 1) = "," Then
                                    pozicija1 = pozicija1.Replace(".", ",")
                                    pozicija2 = pozicija2.Replace(".", ",")
                                    pozicija3 = pozicija3.Replace(".", ",")
                                    pozicija4 = pozicija4.Replace(".", ",")
                                    pozicija5 = pozicija5.Replace(".", ",")
                                    pozicija6 = pozicija6.Replace(".", ",")
                                    pozicija7 = pozicija7.Replace(".", ",")
                                    pozicija8 = pozicija8.Replace(".", ",")
                                End If


                                ' The circle is reopened for write through the same transaction,
                                ' so the new XData is kept or discarded together with every other
                                ' circle.
                                Dim dbobj As DBObject = tr.GetObject(acEnt.ObjectId, OpenMode.ForWrite)
                                ' Registers the application name when the drawing lacks it,
                                ' because XData tagged with an unregistered name cannot be stored
                                ' on an entity.
                                Dim RegAppTable As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                                If RegAppTable.Has("SolvoZa_INFO") = False Then
                                    RegAppTable.UpgradeOpen()
                                    Dim RegAppTblRec As RegAppTableRecord = New RegAppTableRecord()
                                    RegAppTblRec.Name = "SolvoZa_INFO"
                                    RegAppTable.Add(RegAppTblRec)
                                    tr.AddNewlyCreatedDBObject(RegAppTblRec, True)
                                End If
                                Dim mynizx As String()
                                ' Each field is a semicolon list with one entry per floor, and the
                                ' entry at the removed row index is dropped. For example, "a;b;c"
                                ' with index 1 becomes "a;c". An index past the end keeps every
                                ' entry. If the only entry is the removed one, j stays 0 and the
                                ' field keeps its previous text.
                                mynizx = pozicija1.Split(";"c)
                                Dim j As Integer = 0
                                j = 0
                                For ii = 0 To UBound(mynizx)

                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija1 = mynizx(ii)
                                        Else
                                            pozicija1 = pozicija1 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                ' Fields 2 to 8 get the same removal with the same index, so the
                                ' entries of one floor stay at the same position in every field.
                                mynizx = pozicija2.Split(";"c)
                                j = 0
                                For ii = 0 To UBound(mynizx)
                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija2 = mynizx(ii)
                                        Else
                                            pozicija2 = pozicija2 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                mynizx = pozicija3.Split(";"c)
                                j = 0
                                For ii = 0 To UBound(mynizx)
                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija3 = mynizx(ii)
                                        Else
                                            pozicija3 = pozicija3 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                mynizx = pozicija4.Split(";"c)
                                j = 0
                                For ii = 0 To UBound(mynizx)
                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija4 = mynizx(ii)
                                        Else
                                            pozicija4 = pozicija4 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                mynizx = pozicija5.Split(";"c)
                                j = 0
                                For ii = 0 To UBound(mynizx)
                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija5 = mynizx(ii)
                                        Else
                                            pozicija5 = pozicija5 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                mynizx = pozicija6.Split(";"c)
                                j = 0
                                For ii = 0 To UBound(mynizx)
                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija6 = mynizx(ii)
                                        Else
                                            pozicija6 = pozicija6 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                mynizx = pozicija7.Split(";"c)
                                j = 0
                                For ii = 0 To UBound(mynizx)
                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija7 = mynizx(ii)
                                        Else
                                            pozicija7 = pozicija7 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                mynizx = pozicija8.Split(";"c)
                                j = 0
                                For ii = 0 To UBound(mynizx)
                                    If ii <> poziciaINDEX Then
                                        If j = 0 Then
                                            pozicija8 = mynizx(ii)
                                        Else
                                            pozicija8 = pozicija8 & ";" & mynizx(ii)
                                        End If
                                        j = j + 1
                                    End If
                                Next

                                ' The new buffer has 16 values: the application name, the eight
                                ' edited fields and seven "0" strings. Anything the circle held
                                ' after position 8 is therefore replaced by "0".
                                Dim rb_1(15) As TypedValue
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 0)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija1), 1)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija2), 2)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija3), 3)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija4), 4)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija5), 5)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija6), 6)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija7), 7)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pozicija8), 8)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                                rb_1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)
                                Dim resbuff As New ResultBuffer(rb_1)
                                ' Assigning XData for this application replaces the application's
                                ' previous data on the circle, rather than appending to it.
                                dbobj.XData = resbuff


                            Next
                        End If

                        ' All circles are updated in this single transaction and committed
                        ' together. If any circle could not be updated, nothing is committed
                        ' (leaving the Using rolls the transaction back) and the floor is put
                        ' back into the list.
                        If Err.Number <> 0 Then
                            ' The saved row goes back to its old index and all rows are
                            ' renumbered, so the palette again matches the unchanged XData lists.
                            ' The selection set earlier is left as it was.
                            mypalleteWD.ListView1.Items.Insert(poziciaINDEX, uklonjenaEtaza)
                            For k As Integer = 0 To mypalleteWD.ListView1.Items.Count - 1
                                mypalleteWD.ListView1.Items(k).SubItems(0).Text = k.ToString
                            Next
                            MsgBox("Etaža nije uklonjena: neki krugovi se ne mogu izmijeniti (npr. zaključan lejer).", , Naziv_aplikacije)
                        Else
                            ' Reached only when no error was recorded while updating the circles.
                            ' All circles are saved at once.
                            tr.Commit()
                        End If

                    End Using
                End Using
            End If

            ' Runs after both the commit path and the restore path, and also when the list had
            ' only one row.
            If INT_GASI_LEJERE = 1 Then gasi_lejere()
        End If


        ' Returns focus to the main window, because the palette ListView took focus during the
        ' renumbering.
        SetFocus(Application.MainWindow.Handle)
    End Sub

End Module
