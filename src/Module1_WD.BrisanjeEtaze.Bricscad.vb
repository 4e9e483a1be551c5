' Keeps the WD palette's level list and the SolvoZa_INFO xdata on the drawing's circles in step
' when a level is deleted. Each tagged circle stores eight ';'-separated lists, and the code
' treats element k of every list as belonging to list row k, so the row and the elements are
' dropped by the same index. The list is edited first, then every tagged circle is rewritten
' inside one transaction under a document lock. Failures do not stop the code, because On Error
' Resume Next is active. Err.Number is reset before each checked step and then decides whether to
' warn, to roll back and restore the row, or to commit.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Partial Friend Module Module1_WD

#Region "VAR VAR VAR VAR VAR VAR VAR VAR VAR VAR VAR VAR VAR VAR"

#End Region

#Region "2PL EL EL 22222222222222222222222222222222222222222"


    ''' <summary>
    ''' Removes the selected level from the palette list and renumbers the rest. It then drops that
    ''' level's entry from every ';'-separated list in the SolvoZa_INFO xdata of each circle that
    ''' carries it. It does nothing while the palette is hidden.
    ''' </summary>
    Public Sub WDCADCOM5()

        ' Called with the main window's handle here and again at the end, but the early Exit Sub
        ' paths skip the second call.
        SetFocus(Application.MainWindow.Handle)

        ' When the palette is hidden, nothing below runs, including the layer step at the end.
        If mypalleteWD.Visible = True Then
            ' From here on, a failing statement is skipped instead of raising, so later code must
            ' test Err.Number to notice failures.
            On Error Resume Next

            PROVJERI_POSTAVKE()

            KREIRAJ_POTREBNE_LEJERE()

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            ' Cleared so that errors left by the two setup calls are not mistaken for a missing
            ' selection.
            Err.Number = 0

            Dim Prvi_selektirani_index As Integer

            ' SelectedItems(0) fails when no row is selected. Under Resume Next the assignment is
            ' then skipped and Err.Number becomes non-zero, which is the test just below. Only the
            ' first selected row is used.
            Prvi_selektirani_index = mypalleteWD.ListView1.SelectedItems(0).Index

            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If

            Dim i As Integer

            ' With a single row nothing is removed and no circle is touched, so the list always
            ' keeps at least one level.
            If mypalleteWD.ListView1.Items.Count > 1 Then
                Dim d As Double
                ' The removed item is kept so that it can be inserted back at the same index if
                ' the circle update fails.
                Dim uklonjenaEtaza As System.Windows.Forms.ListViewItem = mypalleteWD.ListView1.Items(Prvi_selektirani_index)
                mypalleteWD.ListView1.Items.RemoveAt(Prvi_selektirani_index)

                ' Renumbers the first column 0..n-1 so that row numbers keep matching the element
                ' positions in the circles' lists after the gap closes.
                For i = 0 To mypalleteWD.ListView1.Items.Count - 1
                    mypalleteWD.ListView1.Items.Item(i).SubItems(0).Text = i.ToString()
                Next

                mypalleteWD.ListView1.Focus()

                ' Moves the selection to the row that now sits at the removed index, or to the new
                ' last row. Example: with 4 rows, removing index 3 leaves 3 rows and selects index
                ' 2. Removing index 1 selects the row that was at index 2.
                If Prvi_selektirani_index = mypalleteWD.ListView1.Items.Count Then
                    mypalleteWD.ListView1.Items(Prvi_selektirani_index - 1).Selected = True
                Else
                    mypalleteWD.ListView1.Items(Prvi_selektirani_index).Selected = True
                End If

                ' The lock covers the whole transaction, and the Using releases it on every exit
                ' path, including the early Exit Sub inside the loop.
                Using acDocs As DocumentLock = acDoc.LockDocument()
                    ' Reset so that only failures inside the transaction decide between commit and
                    ' rollback. A failure on any circle leaves Err.Number set for the rest of the
                    ' loop, because nothing clears it there.
                    Err.Number = 0
                    Using acTransS As Transaction = acCurDb.TransactionManager.StartTransaction()

                        Dim m_EL_IdC As New ObjectIdCollection
                        Dim m_El_tv(1) As TypedValue
                        ' Matches only circles that carry xdata registered under SolvoZa_INFO,
                        ' across the whole drawing.
                        m_El_tv.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        m_El_tv.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 1)

                        Dim m_El_fit As New SelectionFilter(m_El_tv)
                        Dim m_El_Pesr As PromptSelectionResult
                        Dim m_El_ss As SelectionSet

                        Dim aSelObjIds As Object, aEntity As Entity

                        Dim kn As Integer

                        Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                        m_El_Pesr = acEd.SelectAll(m_El_fit)

                        ' When no circle matches, the status is not OK, the loop is skipped, and
                        ' the empty transaction is still committed below, so the list change
                        ' stands.
                        If m_El_Pesr.Status = PromptStatus.OK Then
                            m_El_ss = m_El_Pesr.Value
                            Dim m_El_ObjIds As New ObjectIdCollection(m_El_ss.GetObjectIds())

                            For Each aSelObjIds In m_El_ObjIds
                                ' Opened for read only to fetch the xdata; the same object is
                                ' reopened for write further down in the same transaction.
                                aEntity = acTransS.GetObject(CType(aSelObjIds, ObjectId), OpenMode.ForRead)

                                kn = 0
                                Dim resBuf As ResultBuffer = aEntity.GetXDataForApplication("SolvoZa_INFO")
                                ' A circle that passes the filter but returns no xdata ends the
                                ' command here, before any commit and before the steps after the
                                ' loop.
                                If resBuf Is Nothing Then
                                    acTransS.Dispose()
                                    Exit Sub

                                End If

                                Dim strEtaza, strBroj_Lejera, strX, strY, strZ, strAlfa1, strAlfa2, strAlfa3 As String

                                strEtaza = ""
                                strBroj_Lejera = ""
                                strX = ""
                                strY = ""
                                strZ = ""
                                strAlfa1 = ""
                                strAlfa2 = ""
                                strAlfa3 = ""


                                ' kn counts the xdata entries. Entry 0 is the application name and
                                ' is skipped, entries 1 to 8 fill the eight strings in fixed
                                ' order, and any later entries are ignored. Example: the fourth
                                ' entry (kn = 3) becomes strX.
                                For Each typVal As TypedValue In resBuf
                                    If kn = 1 Then strEtaza = typVal.Value.ToString
                                    If kn = 2 Then strBroj_Lejera = typVal.Value.ToString
                                    If kn = 3 Then strX = typVal.Value.ToString
                                    If kn = 4 Then strY = typVal.Value.ToString
                                    If kn = 5 Then strZ = typVal.Value.ToString
                                    If kn = 6 Then strAlfa1 = typVal.Value.ToString
                                    If kn = 7 Then strAlfa2 = typVal.Value.ToString
                                    If kn = 8 Then strAlfa3 = typVal.Value.ToString

                                    kn = kn + 1
                                Next

                                ' The sample value 0.6 is formatted with the current culture, so
                                ' its second character is that culture's decimal separator.
                                d = 0.6

                                ' When the current culture prints "0.6", commas in all eight
                                ' strings become dots. The ';' list separators are not affected.
                                If Mid(d.ToString, 2, 1) = "." Then
                                    strEtaza = strEtaza.Replace(",", ".")
                                    strBroj_Lejera = strBroj_Lejera.Replace(",", ".")
                                    strX = strX.Replace(",", ".")
                                    strY = strY.Replace(",", ".")
                                    strZ = strZ.Replace(",", ".")
                                    strAlfa1 = strAlfa1.Replace(",", ".")
                                    strAlfa2 = strAlfa2.Replace(",", ".")
                                    strAlfa3 = strAlfa3.Replace(",", ".")
                                End If

                                ' When the current culture prints "0,6", dots become commas
                                ' instead, so the stored numbers end up using the separator of the
                                ' running culture.
                                If Mid(d.ToString, 2, 1) = "," Then
                                    strEtaza = strEtaza.Replace(".", ",")
                                    strBroj_Lejera = strBroj_Lejera.Replace(".", ",")
                                    strX = strX.Replace(".", ",")
                                    strY = strY.Replace(".", ",")
                                    strZ = strZ.Replace(".", ",")
                                    strAlfa1 = strAlfa1.Replace(".", ",")
                                    strAlfa2 = strAlfa2.Replace(".", ",")
                                    strAlfa3 = strAlfa3.Replace(".", ",")
                                End If

                                Dim acEnt As DBObject = Nothing
                                ' Reopened for write within the same transaction, because the
                                ' XData assignment below needs a writable object.
                                acEnt = acTransS.GetObject(aEntity.ObjectId, OpenMode.ForWrite)

                                Dim rgTab As RegAppTable

                                ' The application name must be registered in the RegAppTable
                                ' before xdata under it is assigned. The table is upgraded to
                                ' write, and a record added, only when the name is missing.
                                rgTab = acTransS.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                                If rgTab.Has("SolvoZa_INFO") = False Then
                                    Dim rgTabR As RegAppTableRecord

                                    rgTab.UpgradeOpen()

                                    rgTabR = New RegAppTableRecord

                                    rgTabR.Name = "SolvoZa_INFO"

                                    rgTab.Add(rgTabR)

                                    acTransS.AddNewlyCreatedDBObject(rgTabR, True)
                                End If

                                Dim spl_strings() As String
                                Dim ikn As Integer

                                ' Rebuilds strEtaza without the element at the removed index.
                                ' Example: "A;B;C" with index 1 becomes "A;C". An index beyond the
                                ' last element leaves the text rebuilt unchanged.
                                spl_strings = Split(strEtaza, ";")
                                ikn = 0

                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strEtaza = spl_strings(i)

                                        Else
                                            strEtaza = strEtaza & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                ' The same removal is repeated for each of the other seven lists.
                                ' Every block is identical apart from its variable, and all of
                                ' them use the same index, so the lists stay aligned with one
                                ' another.
                                spl_strings = Split(strBroj_Lejera, ";")
                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strBroj_Lejera = spl_strings(i)

                                        Else
                                            strBroj_Lejera = strBroj_Lejera & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                spl_strings = Split(strX, ";")
                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strX = spl_strings(i)

                                        Else
                                            strX = strX & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                spl_strings = Split(strY, ";")
                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strY = spl_strings(i)

                                        Else
                                            strY = strY & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                spl_strings = Split(strZ, ";")
                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strZ = spl_strings(i)

                                        Else
                                            strZ = strZ & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                spl_strings = Split(strAlfa1, ";")
                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strAlfa1 = spl_strings(i)

                                        Else
                                            strAlfa1 = strAlfa1 & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                spl_strings = Split(strAlfa2, ";")
                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strAlfa2 = spl_strings(i)

                                        Else
                                            strAlfa2 = strAlfa2 & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                spl_strings = Split(strAlfa3, ";")
                                ikn = 0


                                For i = 0 To UBound(spl_strings)

                                    If i <> Prvi_selektirani_index Then
                                        If ikn = 0 Then
                                            strAlfa3 = spl_strings(i)

                                        Else
                                            strAlfa3 = strAlfa3 & ";" & spl_strings(i)
                                        End If
                                        ikn = ikn + 1
                                    End If
                                Next

                                ' Holds 16 entries: the application name at 0, the eight rebuilt
                                ' lists at 1 to 8, and fixed values at 9 to 15.
                                Dim rbT(15) As TypedValue

                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 0)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strEtaza), 1)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strBroj_Lejera), 2)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strX), 3)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strY), 4)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strZ), 5)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strAlfa1), 6)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strAlfa2), 7)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strAlfa3), 8)

                                ' Entries 9 to 15 were never read by the parsing loop, so whatever
                                ' the circle held there is replaced by "0".
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                                rbT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)

                                Dim rbxTip As New ResultBuffer(rbT)
                                ' Assigning XData replaces the circle's SolvoZa_INFO entry with
                                ' the new buffer. The change only persists if the transaction is
                                ' committed.
                                acEnt.XData = rbxTip

                            Next

                        End If
                        ' A single commit covers all circles, so they are updated together when
                        ' the loop finishes. If any circle could not be updated, nothing is
                        ' committed (leaving the Using rolls the transaction back) and the level is
                        ' put back into the list.
                        If Err.Number <> 0 Then
                            ' Inserted at its old index, so the rows are back in their old order.
                            ' The rows are then renumbered again, because the removal had
                            ' renumbered them.
                            mypalleteWD.ListView1.Items.Insert(Prvi_selektirani_index, uklonjenaEtaza)
                            For i = 0 To mypalleteWD.ListView1.Items.Count - 1
                                mypalleteWD.ListView1.Items.Item(i).SubItems(0).Text = i.ToString()
                            Next
                            MsgBox("Etaža nije uklonjena: neki krugovi se ne mogu izmijeniti (npr. zaključan lejer).", vbOKOnly, Naziv_aplikacije)
                        Else
                            ' Reached only when no statement in the transaction failed, so every
                            ' circle's lists lose the element together with the list row.
                            acTransS.Commit()
                        End If
                        acTransS.Dispose()

                    End Using
                End Using
            End If

            ' Runs after both the removal and the single-row case, but not after the early exits
            ' for a missing selection or a circle without xdata.
            If INT_GASI_LEJERE = 1 Then gasi_lejere()

        End If
        ' Reached only through the normal end of the method; it is skipped by the early exits.
        SetFocus(Application.MainWindow.Handle)
    End Sub


#End Region

End Module
