' Moves the selected row of the mypalleteWD list one place up (WDCADCOM3) or down (WDCADCOM4), and
' keeps the circles in the active drawing in step with the new row order. Each procedure first
' exchanges the text of columns 1 and 2 between the two palette rows and moves the selection along
' with the row. It then opens one transaction, selects every circle carrying SolvoZa_INFO XData,
' and swaps the same two positions in each of that XData's eight semicolon-separated lists before
' writing the block back. A row's position in the palette is also the position of its value in
' every list, so both must change together. Both procedures run under On Error Resume Next, so a
' statement that fails is skipped and the next one runs.
Option Explicit On
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.DatabaseServices.Filters

Partial Module Module1_WD

    ''' <summary>
    ''' Moves the selected row up by swapping it with row index - 1. On the first row nothing is
    ''' swapped. The drawing is only touched when the palette rows were swapped, and the palette
    ''' must be visible with a row selected.
    ''' </summary>
    Public Sub WDCADCOM3()
        ' Hands the AutoCAD main window handle to SetFocus on entry and again before returning.
        ' Both early Exit Sub paths below skip the second call.
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
        ' When the palette is hidden the whole body is skipped, so only the two SetFocus calls
        ' run.
        If mypalleteWD.Visible Then
            ' From here on, a runtime error in this procedure moves execution to the next
            ' statement instead of ending it. Err keeps the last error number until it is cleared.
            On Error Resume Next


            ' These two calls run on every use, before the selection is checked, so they also run
            ' when the tool then stops because no row is selected.
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()

            Dim adoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ADB As Database = adoc.Database
            ' Err is cleared first so that the test below reacts only to reading the selection,
            ' not to an error left over from the two calls above.
            Err.Number = 0
            ' With no row selected, SelectedItems(0) raises an out-of-range error. Resume Next
            ' then leaves index at its default of 0, and the Err test catches the failure.
            Dim index As Integer = mypalleteWD.ListView1.SelectedItems(0).Index
            If Err.Number <> 0 Then
                ' Naziv_aplikacije is used as the message box title. Returning here skips the
                ' drawing update, gasi_lejere and the closing SetFocus.
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", MsgBoxStyle.OkOnly, Naziv_aplikacije)
                Exit Sub
            End If

            ' index > 0 keeps the first row from moving up and guarantees that index - 1 is a
            ' valid row. Example: with rows 0 to 3 and row 2 selected, rows 2 and 1 swap; with row
            ' 0 selected nothing happens, but gasi_lejere below still runs.
            If mypalleteWD.ListView1.Items.Count > 1 And index > 0 Then

                ' Only columns 1 and 2 are exchanged. Column 0 keeps its text at each row position
                ' while the data in the other two columns moves.
                Dim t1 As String = mypalleteWD.ListView1.Items(index - 1).SubItems(1).Text
                Dim t2 As String = mypalleteWD.ListView1.Items(index - 1).SubItems(2).Text

                Dim t11 As String = mypalleteWD.ListView1.Items(index).SubItems(1).Text
                Dim t22 As String = mypalleteWD.ListView1.Items(index).SubItems(2).Text

                mypalleteWD.ListView1.Items(index - 1).SubItems(1).Text = t11
                mypalleteWD.ListView1.Items(index - 1).SubItems(2).Text = t22
                mypalleteWD.ListView1.Items(index).SubItems(1).Text = t1
                mypalleteWD.ListView1.Items(index).SubItems(2).Text = t2

                '-----------------
                mypalleteWD.ListView1.Focus()
                ' Selecting row index - 1 makes the moved row the one the next call reads through
                ' SelectedItems(0), so pressing the tool again keeps moving it up.
                mypalleteWD.ListView1.Items(index - 1).Selected = True
                '-----------------
                Using adoc.LockDocument()
                    ' The lock and the single transaction cover every circle, so the XData changes
                    ' are committed together, or all discarded on the early exit below.
                    Using ATrans As Transaction = ADB.TransactionManager.StartTransaction
                        ' Starts empty and is replaced by the selection's ids only when SelectAll
                        ' succeeds.
                        Dim acSSet As ObjectIdCollection = New ObjectIdCollection
                        Dim aTypes(1) As TypedValue
                        ' Matches only circles that carry XData registered under SolvoZa_INFO.
                        ' SelectAll scans the whole drawing without prompting.
                        aTypes.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        aTypes.SetValue(New TypedValue(1001, "SolvoZa_INFO"), 1)

                        Dim ss As SelectionFilter = New SelectionFilter(aTypes)

                        ' When no circle matches, Status is not OK and the loop is skipped. The
                        ' empty transaction is still committed, so the palette rows stay swapped
                        ' with no change to the drawing.
                        Dim psr As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(ss)
                        If psr.Status = PromptStatus.OK Then
                            Dim acSSSet As SelectionSet = psr.Value
                            acSSet = New ObjectIdCollection(acSSSet.GetObjectIds())

                            For Each acObjId As ObjectId In acSSet


                                ' The circle is opened for read so its XData can be read. The same
                                ' object is opened again for write further down.
                                Dim oRef As Entity = ATrans.GetObject(acObjId, OpenMode.ForRead)
                                ' ix counts the buffer entries, so each value can be matched to
                                ' its position.
                                Dim ix As Integer = 0
                                ' The returned buffer starts with the 1001 entry that names the
                                ' application. That is why entry 0 is skipped below and the eight
                                ' lists come from entries 1 to 8.
                                Dim acRbXdata As ResultBuffer = oRef.GetXDataForApplication("SolvoZa_INFO")

                                ' Disposing the transaction without committing it discards the
                                ' XData already written to earlier circles in this loop, while the
                                ' palette rows stay swapped.
                                If acRbXdata Is Nothing Then
                                    ATrans.Dispose()
                                    Exit Sub
                                End If

                                Dim t3 As String = ""
                                Dim t4 As String = ""
                                Dim t5 As String = ""
                                Dim t6 As String = ""
                                Dim t7 As String = ""
                                Dim t8 As String = ""
                                Dim t9 As String = ""
                                Dim t10 As String = ""

                                ' Entries past 8 are read but not kept. If the buffer has fewer
                                ' entries, the remaining lists stay empty strings.
                                For Each tv As TypedValue In acRbXdata

                                    If ix = 1 Then t3 = tv.Value.ToString
                                    If ix = 2 Then t4 = tv.Value.ToString
                                    If ix = 3 Then t5 = tv.Value.ToString
                                    If ix = 4 Then t6 = tv.Value.ToString
                                    If ix = 5 Then t7 = tv.Value.ToString
                                    If ix = 6 Then t8 = tv.Value.ToString
                                    If ix = 7 Then t9 = tv.Value.ToString
                                    If ix = 8 Then t10 = tv.Value.ToString

                                    ix += 1
                                Next


                                ' Double.ToString uses the current culture, so 0.6 formats as
                                ' "0.6" or "0,6". Its second character is therefore the decimal
                                ' separator that .NET will use.
                                Dim tsta As Double = 0.6


                                ' Only one of the two branches applies: every comma or dot in the
                                ' eight lists is turned into the current separator. Example: under
                                ' a comma culture "1.5;2.25" becomes "1,5;2,25". Semicolons are
                                ' left alone, so the split below still works.
                                If Mid(tsta.ToString, 2, 1) = "." Then
                                    t3 = t3.Replace(",", ".")
                                    t4 = t4.Replace(",", ".")
                                    t5 = t5.Replace(",", ".")
                                    t6 = t6.Replace(",", ".")
                                    t7 = t7.Replace(",", ".")
                                    t8 = t8.Replace(",", ".")
                                    t9 = t9.Replace(",", ".")
                                    t10 = t10.Replace(",", ".")
                                End If
                                If Mid(tsta.ToString, 2, 1) = "," Then
                                    t3 = t3.Replace(".", ",")
                                    t4 = t4.Replace(".", ",")
                                    t5 = t5.Replace(".", ",")
                                    t6 = t6.Replace(".", ",")
                                    t7 = t7.Replace(".", ",")
                                    t8 = t8.Replace(".", ",")
                                    t9 = t9.Replace(".", ",")
                                    t10 = t10.Replace(".", ",")
                                End If


                                ' Opening the same circle for write in this transaction lets its
                                ' XData be replaced. ent starts as Nothing, so an open that fails
                                ' under On Error Resume Next does not leave the previous circle in it.
                                Dim ent As DBObject = Nothing
                                ent = ATrans.GetObject(oRef.ObjectId, OpenMode.ForWrite)

                                ' XData can only be attached under a registered application name,
                                ' so the name is added to RegAppTable when it is missing. The
                                ' table is upgraded to write only in that case. The check repeats
                                ' for each circle but adds the record at most once.
                                Dim RegTab As RegAppTable = ATrans.GetObject(ADB.RegAppTableId, OpenMode.ForRead)
                                If Not RegTab.Has("SolvoZa_INFO") Then
                                    RegTab.UpgradeOpen()
                                    Dim regAppTblRec As New RegAppTableRecord
                                    regAppTblRec.Name = "SolvoZa_INFO"
                                    RegTab.Add(regAppTblRec)
                                    ATrans.AddNewlyCreatedDBObject(regAppTblRec, True)
                                End If

                                ' Each list holds one value per palette row, in row order,
                                ' separated by semicolons, and entries index - 1 and index change
                                ' places. Example: "A;B;C" with index 2 becomes "A;C;B". A list
                                ' with no entry at index is left as it is.
                                Dim pole As String() = t3.Split(";")
                                Dim temp1 As String = pole(index)
                                Dim temp2 As String = pole(index - 1)
                                ' The guard protects only this assignment. When it is false, the
                                ' write to pole(index) on the next line also fails and is skipped,
                                ' and that pair of skips is what keeps a short list unchanged.
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                ' Joins the entries back with ";" in their order, the same result
                                ' as String.Join. An empty list splits into one empty entry and
                                ' comes back as an empty string.
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t3 = pole(i) Else t3 = t3 & ";" & pole(i)
                                Next

                                ' The same swap is repeated for the other seven lists. temp1 and
                                ' temp2 are reused, so a failed read leaves the previous list's
                                ' values in them, but the failed write to pole(index) still keeps
                                ' that list unchanged.
                                pole = t4.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index - 1)
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t4 = pole(i) Else t4 = t4 & ";" & pole(i)
                                Next

                                ' t5 through t10 follow the same steps and hold XData entries 3
                                ' through 8 in turn.
                                pole = t5.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index - 1)
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t5 = pole(i) Else t5 = t5 & ";" & pole(i)
                                Next

                                pole = t6.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index - 1)
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t6 = pole(i) Else t6 = t6 & ";" & pole(i)
                                Next

                                pole = t7.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index - 1)
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t7 = pole(i) Else t7 = t7 & ";" & pole(i)
                                Next

                                pole = t8.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index - 1)
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t8 = pole(i) Else t8 = t8 & ";" & pole(i)
                                Next

                                pole = t9.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index - 1)
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t9 = pole(i) Else t9 = t9 & ";" & pole(i)
                                Next

                                pole = t10.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index - 1)
                                If UBound(pole) >= index Then pole(index - 1) = temp1
                                pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t10 = pole(i) Else t10 = t10 & ";" & pole(i)
                                Next
                                '-------------------------------------------------------------


                                Dim eXrbuf(15) As TypedValue

                                ' The new block has 16 entries: the application name, the eight
                                ' swapped lists at entries 1 to 8 in the order they were read, and
                                ' seven "0" strings. Whatever entries 9 to 15 held before becomes
                                ' "0", and entries past 15 are not written back.
                                eXrbuf.SetValue(New TypedValue(1001, "SolvoZa_INFO"), 0)
                                eXrbuf.SetValue(New TypedValue(1000, t3), 1)
                                eXrbuf.SetValue(New TypedValue(1000, t4), 2)
                                eXrbuf.SetValue(New TypedValue(1000, t5), 3)
                                eXrbuf.SetValue(New TypedValue(1000, t6), 4)
                                eXrbuf.SetValue(New TypedValue(1000, t7), 5)
                                eXrbuf.SetValue(New TypedValue(1000, t8), 6)
                                eXrbuf.SetValue(New TypedValue(1000, t9), 7)
                                eXrbuf.SetValue(New TypedValue(1000, t10), 8)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 9)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 10)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 11)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 12)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 13)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 14)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 15)

                                ' ResultBuffer keeps the array order, which matches the positions
                                ' read above, so the next call finds each list in the same place.
                                Dim rb As New ResultBuffer(eXrbuf)

                                ' Assigning XData for SolvoZa_INFO replaces that application's whole
                                ' block on the circle.
                                ent.XData = rb


                            Next


                        End If

                        ' Reached only when every matched circle had SolvoZa_INFO XData.
                        ATrans.Commit()
                        ' Commit saves the XData of all circles at once, after the loop has
                        ' finished.
                        ATrans.Dispose()
                    End Using
                End Using
            End If

            ' gasi_lejere runs only when INT_GASI_LEJERE is 1. It runs whenever a row was
            ' selected, whether or not the rows were moved.
            If INT_GASI_LEJERE = 1 Then
                gasi_lejere()
            End If
        End If
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
    End Sub
    ''' <summary>
    ''' Moves the selected row down by swapping it with row index + 1, and the last row does not
    ''' move. Apart from the direction, its checks, early exits and XData layout match WDCADCOM3.
    ''' </summary>
    Public Sub WDCADCOM4()
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
        ' A hidden palette skips everything except the two SetFocus calls.
        If mypalleteWD.Visible Then
            On Error Resume Next


            ' As in the upward move, these run before the selection is checked.
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()


            Dim adoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ADB As Database = adoc.Database
            ' Clearing Err here means the message below appears only when reading SelectedItems(0)
            ' fails.
            Err.Number = 0
            Dim index As Integer = mypalleteWD.ListView1.SelectedItems(0).Index
            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", MsgBoxStyle.OkOnly, Naziv_aplikacije)
                Exit Sub
            End If


            ' index < Count - 1 keeps the last row in place and makes index + 1 a valid row.
            ' Example: with 4 rows, selecting row 3 does nothing, while selecting row 1 swaps it
            ' with row 2.
            If mypalleteWD.ListView1.Items.Count > 1 And index < mypalleteWD.ListView1.Items.Count - 1 Then

                ' The text in columns 1 and 2 of rows index and index + 1 trades places, and
                ' column 0 stays with each row position.
                Dim t1 As String = mypalleteWD.ListView1.Items(index + 1).SubItems(1).Text
                Dim t2 As String = mypalleteWD.ListView1.Items(index + 1).SubItems(2).Text

                Dim t11 As String = mypalleteWD.ListView1.Items(index).SubItems(1).Text
                Dim t22 As String = mypalleteWD.ListView1.Items(index).SubItems(2).Text

                mypalleteWD.ListView1.Items(index + 1).SubItems(1).Text = t11
                mypalleteWD.ListView1.Items(index + 1).SubItems(2).Text = t22
                mypalleteWD.ListView1.Items(index).SubItems(1).Text = t1
                mypalleteWD.ListView1.Items(index).SubItems(2).Text = t2


                '-----------------
                mypalleteWD.ListView1.Focus()
                ' The selection follows the moved row to index + 1, so repeated calls keep moving
                ' it down.
                mypalleteWD.ListView1.Items(index + 1).Selected = True
                '-----------------
                Using adoc.LockDocument()
                    ' One transaction covers all circles, so they are saved together or not at
                    ' all.
                    Using ATrans As Transaction = ADB.TransactionManager.StartTransaction
                        Dim acSSet As ObjectIdCollection = New ObjectIdCollection
                        Dim aTypes(1) As TypedValue
                        aTypes.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        aTypes.SetValue(New TypedValue(1001, "SolvoZa_INFO"), 1)

                        Dim ss As SelectionFilter = New SelectionFilter(aTypes)


                        ' SelectAll uses the same filter as WDCADCOM3, so both directions rewrite
                        ' the same set of circles.
                        Dim psr As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(ss)
                        If psr.Status = PromptStatus.OK Then



                            Dim acSSSet As SelectionSet = psr.Value
                            acSSet = New ObjectIdCollection(acSSSet.GetObjectIds())

                            For Each acObjId As ObjectId In acSSet


                                Dim oRef As Entity = ATrans.GetObject(acObjId, OpenMode.ForRead)
                                Dim ix As Integer = 0
                                Dim acRbXdata As ResultBuffer = oRef.GetXDataForApplication("SolvoZa_INFO")

                                ' As in the upward move, disposing without a commit drops the
                                ' changes already made in this loop and skips the closing steps,
                                ' but the palette rows stay moved.
                                If acRbXdata Is Nothing Then
                                    ATrans.Dispose()
                                    Exit Sub
                                End If

                                Dim t3 As String = ""
                                Dim t4 As String = ""
                                Dim t5 As String = ""
                                Dim t6 As String = ""
                                Dim t7 As String = ""
                                Dim t8 As String = ""
                                Dim t9 As String = ""
                                Dim t10 As String = ""

                                ' Entries 1 to 8 feed t3 to t10, the same mapping that the buffer
                                ' built below writes back.
                                For Each tv As TypedValue In acRbXdata

                                    If ix = 1 Then t3 = tv.Value.ToString
                                    If ix = 2 Then t4 = tv.Value.ToString
                                    If ix = 3 Then t5 = tv.Value.ToString
                                    If ix = 4 Then t6 = tv.Value.ToString
                                    If ix = 5 Then t7 = tv.Value.ToString
                                    If ix = 6 Then t8 = tv.Value.ToString
                                    If ix = 7 Then t9 = tv.Value.ToString
                                    If ix = 8 Then t10 = tv.Value.ToString

                                    ix += 1
                                Next


                                ' The second character of the formatted 0.6 decides which
                                ' separator the lists are converted to.
                                Dim tsta As Double = 0.6


                                If Mid(tsta.ToString, 2, 1) = "." Then
                                    t3 = t3.Replace(",", ".")
                                    t4 = t4.Replace(",", ".")
                                    t5 = t5.Replace(",", ".")
                                    t6 = t6.Replace(",", ".")
                                    t7 = t7.Replace(",", ".")
                                    t8 = t8.Replace(",", ".")
                                    t9 = t9.Replace(",", ".")
                                    t10 = t10.Replace(",", ".")
                                End If
                                If Mid(tsta.ToString, 2, 1) = "," Then
                                    t3 = t3.Replace(".", ",")
                                    t4 = t4.Replace(".", ",")
                                    t5 = t5.Replace(".", ",")
                                    t6 = t6.Replace(".", ",")
                                    t7 = t7.Replace(".", ",")
                                    t8 = t8.Replace(".", ",")
                                    t9 = t9.Replace(".", ",")
                                    t10 = t10.Replace(".", ",")
                                End If


                                ' As in WDCADCOM3, ent starts as Nothing so a failed open leaves no
                                ' previous circle in it.
                                Dim ent As DBObject = Nothing
                                ' Opening the circle again for write lets its XData be replaced in
                                ' this transaction.
                                ent = ATrans.GetObject(oRef.ObjectId, OpenMode.ForWrite)

                                ' Registers SolvoZa_INFO when it is missing, because the XData
                                ' assignment below needs the name in RegAppTable.
                                Dim RegTab As RegAppTable = ATrans.GetObject(ADB.RegAppTableId, OpenMode.ForRead)
                                If Not RegTab.Has("SolvoZa_INFO") Then
                                    RegTab.UpgradeOpen()
                                    Dim regAppTblRec As New RegAppTableRecord
                                    regAppTblRec.Name = "SolvoZa_INFO"
                                    RegTab.Add(regAppTblRec)
                                    ATrans.AddNewlyCreatedDBObject(regAppTblRec, True)
                                End If

                                ' Entries index and index + 1 change places, e.g. "A;B;C" with
                                ' index 0 becomes "B;A;C". A list with no entry at index + 1 is
                                ' left as it is.
                                Dim pole As String() = t3.Split(";")
                                ' Here the guarded step comes second. On a list with no entry at
                                ' index + 1, the write to index + 1 fails and is skipped, and the
                                ' guard then stops the write to index, so the list keeps its
                                ' order.
                                Dim temp1 As String = pole(index)
                                Dim temp2 As String = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                ' Example with index 1: "A;B;C" splits into A, B, C, becomes A, C,
                                ' B, and is rejoined as "A;C;B".
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t3 = pole(i) Else t3 = t3 & ";" & pole(i)
                                Next

                                ' The same swap runs on the remaining seven lists. Values left in
                                ' temp1 and temp2 after a failed read never reach the array,
                                ' because the write to index + 1 fails as well.
                                pole = t4.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t4 = pole(i) Else t4 = t4 & ";" & pole(i)
                                Next

                                pole = t5.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t5 = pole(i) Else t5 = t5 & ";" & pole(i)
                                Next

                                pole = t6.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t6 = pole(i) Else t6 = t6 & ";" & pole(i)
                                Next

                                pole = t7.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t7 = pole(i) Else t7 = t7 & ";" & pole(i)
                                Next

                                pole = t8.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t8 = pole(i) Else t8 = t8 & ";" & pole(i)
                                Next

                                pole = t9.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t9 = pole(i) Else t9 = t9 & ";" & pole(i)
                                Next

                                pole = t10.Split(";")
                                temp1 = pole(index)
                                temp2 = pole(index + 1)
                                pole(index + 1) = temp1
                                If UBound(pole) > index Then pole(index) = temp2
                                For i = 0 To UBound(pole)
                                    If i = 0 Then t10 = pole(i) Else t10 = t10 & ";" & pole(i)
                                Next
                                '-------------------------------------------------------------


                                Dim eXrbuf(15) As TypedValue

                                ' Same 16-entry layout as in WDCADCOM3, so a move down followed by
                                ' a move up restores the lists in entries 1 to 8, apart from the
                                ' separator conversion.
                                eXrbuf.SetValue(New TypedValue(1001, "SolvoZa_INFO"), 0)
                                eXrbuf.SetValue(New TypedValue(1000, t3), 1)
                                eXrbuf.SetValue(New TypedValue(1000, t4), 2)
                                eXrbuf.SetValue(New TypedValue(1000, t5), 3)
                                eXrbuf.SetValue(New TypedValue(1000, t6), 4)
                                eXrbuf.SetValue(New TypedValue(1000, t7), 5)
                                eXrbuf.SetValue(New TypedValue(1000, t8), 6)
                                eXrbuf.SetValue(New TypedValue(1000, t9), 7)
                                eXrbuf.SetValue(New TypedValue(1000, t10), 8)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 9)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 10)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 11)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 12)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 13)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 14)
                                eXrbuf.SetValue(New TypedValue(1000, "0"), 15)

                                Dim rb As New ResultBuffer(eXrbuf)

                                ' This replaces the application's XData on the circle, and the new
                                ' values are saved only when the transaction is committed below.
                                ent.XData = rb


                            Next


                        End If

                        ' The commit runs after the loop, and also when no circle matched the
                        ' filter.
                        ATrans.Commit()
                        ATrans.Dispose()
                    End Using
                End Using
            End If

            ' Runs whenever a row was selected, whether or not the rows were moved, and only when
            ' INT_GASI_LEJERE is 1.
            If INT_GASI_LEJERE = 1 Then
                gasi_lejere()
            End If
        End If
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
    End Sub

End Module
