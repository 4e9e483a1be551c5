' Moves the floor selected in the palette's list one row down and keeps the drawing's data in step
' with that move. The command runs only while the palette is visible. It first swaps columns 1 and
' 2 of the selected row with the row below it in the ListView. Then, under one document lock and
' one transaction, it finds every circle carrying SolvoZa_INFO XData. For each circle it swaps
' entry LVCount with LVCount + 1 in each of the eight ';'-separated strings and writes back a
' fresh 16-item buffer. It shares state through the module-level mypalleteWD and INT_GASI_LEJERE,
' and it refocuses the main window at both ends.
Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports Bricscad.EditorInput
Imports Teigha.Geometry
Imports System.Math
Imports System.Management


Imports System.Object
Imports Teigha.GraphicsInterface

Partial Friend Module Module1_WD

    ''' <summary>
    ''' Win32 SetFocus imported from user32. The command passes it the main application window
    ''' handle at its start and end, so focus goes back to that window after the list has been
    ''' focused during the swap.
    ''' </summary>
    Public Declare Auto Function SetFocus Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr


    ''' <summary>
    ''' Moves the selected floor one row down. It swaps columns 1 and 2 of that row with the row
    ''' below. On every circle tagged SolvoZa_INFO, it swaps the matching entries in the eight
    ''' ';'-separated XData strings.
    ''' </summary>
    Public Sub WDCADCOM4()
        SetFocus(Bricscad.ApplicationServices.Application.MainWindow.Handle)
        ' All work happens only while the palette is shown; otherwise the command only refocuses
        ' the main window.
        If mypalleteWD.Visible = True Then
            ' From here on, runtime errors do not stop the command: execution continues with the
            ' next statement. The selection check below depends on this, because it reads
            ' Err.Number.
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()


            Dim myDoc As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument

            Dim pDb As Database = myDoc.Database

            Dim LVCount As Integer
            Dim Pomoc1 As String
            Pomoc1 = ""
            Dim Pomoc2 As String
            Pomoc2 = ""
            Dim Pomoc3 As String
            Pomoc3 = ""
            Dim Pomoc4 As String
            Pomoc4 = ""


            ' Cleared so that an error left by the two setup calls is not mistaken for a missing
            ' selection.
            Err.Number = 0
            ' SelectedItems(0) raises an error when no row is selected; the error is trapped and
            ' shows up in Err.Number instead of stopping the command. LVCount is the zero-based
            ' index of the first selected row.
            LVCount = mypalleteWD.ListView1.SelectedItems(0).Index
            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", 0, Naziv_aplikacije)
                Exit Sub
            End If

            ' The move needs a row below the selected one. With rows 0 to 4 and row 4 selected, 4
            ' < 4 fails and nothing is swapped, yet the layer step at the end still runs.
            If (mypalleteWD.ListView1.Items.Count > 1 And LVCount < mypalleteWD.ListView1.Items.Count - 1) Then

                ' Columns 1 and 2 of both rows are read into the four temporaries before anything
                ' is written, then written crosswise. For rows 2 and 3, row 2 receives row 3's
                ' texts and row 3 receives row 2's.
                Pomoc1 = mypalleteWD.ListView1.Items.Item(LVCount + 1).SubItems(1).Text
                Pomoc3 = mypalleteWD.ListView1.Items.Item(LVCount + 1).SubItems(2).Text

                Pomoc2 = mypalleteWD.ListView1.Items.Item(LVCount).SubItems(1).Text
                Pomoc4 = mypalleteWD.ListView1.Items.Item(LVCount).SubItems(2).Text

                mypalleteWD.ListView1.Items.Item(LVCount + 1).SubItems(1).Text = Pomoc2
                mypalleteWD.ListView1.Items.Item(LVCount + 1).SubItems(2).Text = Pomoc4

                mypalleteWD.ListView1.Items.Item(LVCount).SubItems(1).Text = Pomoc1
                mypalleteWD.ListView1.Items.Item(LVCount).SubItems(2).Text = Pomoc3


                mypalleteWD.ListView1.Focus()
                ' Selects row LVCount + 1, where the moved floor now sits.
                mypalleteWD.ListView1.Items(LVCount + 1).Selected = True

                ' Writing to the database from a palette, outside a command, needs the document
                ' lock. The lock and the transaction are released by the Using blocks, including
                ' on the early exit inside the loop.
                Using myDoclock As DocumentLock = myDoc.LockDocument()
                    Using myT As Transaction = pDb.TransactionManager.StartTransaction()

                        Dim collection As New ObjectIdCollection()

                        ' Both filter entries must match: the entity type, and XData present under
                        ' the SolvoZa_INFO application name.
                        Dim aFilterlist(1) As TypedValue
                        aFilterlist(0) = New TypedValue(DxfCode.Start, "Circle,")
                        aFilterlist(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO")

                        Dim SF As New SelectionFilter(aFilterlist)
                        Dim ed As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                        ' Only circles that carry XData registered under SolvoZa_INFO are returned,
                        ' so every id below should have that XData.
                        Dim psr As PromptSelectionResult = ed.SelectAll(SF)
                        ' When nothing matches, Status is not OK, no circle is touched, and the
                        ' empty transaction is still committed.
                        If psr.Status = PromptStatus.OK Then
                            Dim ss As SelectionSet = psr.Value
                            collection = New ObjectIdCollection(ss.GetObjectIds())
                            For Each var In collection
                                Dim entCircle As Entity = CType(myT.GetObject(var, OpenMode.ForRead), Entity)

                                ' BROJAC is the position within the buffer. Position 0 holds the
                                ' application name, so positions 1 to 8 are the eight list strings
                                ' and any later items are ignored.
                                Dim BROJAC As Integer
                                BROJAC = 0
                                Dim resultbuffer As ResultBuffer = entCircle.GetXDataForApplication("SolvoZa_INFO")
                                ' Leaving here disposes the transaction without a commit, so edits
                                ' already made to earlier circles are discarded while the ListView
                                ' swap stays. The layer step and the final refocus are also
                                ' skipped.
                                If resultbuffer Is Nothing Then
                                    myT.Dispose()
                                    Exit Sub
                                End If
                                Dim A1_TMP As String
                                Dim A2_TMP As String
                                Dim A3_TMP As String
                                Dim A4_TMP As String
                                Dim A5_TMP As String
                                Dim A6_TMP As String
                                Dim A7_TMP As String
                                Dim A8_TMP As String
                                A1_TMP = ""
                                A2_TMP = ""
                                A3_TMP = ""
                                A4_TMP = ""
                                A5_TMP = ""
                                A6_TMP = ""
                                A7_TMP = ""
                                A8_TMP = ""
                                For Each typedValueItem As TypedValue In resultbuffer
                                    If BROJAC = 1 Then A1_TMP = typedValueItem.Value.ToString() ' lejer
                                    If BROJAC = 2 Then A2_TMP = typedValueItem.Value.ToString() 'lejer2
                                    If BROJAC = 3 Then A3_TMP = typedValueItem.Value.ToString()
                                    If BROJAC = 4 Then A4_TMP = typedValueItem.Value.ToString() ' lejer4
                                    If BROJAC = 5 Then A5_TMP = typedValueItem.Value.ToString()
                                    If BROJAC = 6 Then A6_TMP = typedValueItem.Value.ToString()
                                    If BROJAC = 7 Then A7_TMP = typedValueItem.Value.ToString()
                                    If BROJAC = 8 Then A8_TMP = typedValueItem.Value.ToString()

                                    BROJAC = BROJAC + 1
                                Next

                                ' Formats 0.6 with the current culture and reads its second
                                ' character to learn the decimal separator: "0.6" gives "." and
                                ' "0,6" gives ",". Every '.' or ',' in the eight strings is then
                                ' turned into that separator, so "2.5;3" becomes "2,5;3" under a
                                ' comma culture. The ';' is untouched, so the list structure
                                ' survives.
                                Dim myVariable2 As Double = 0.6
                                If Mid(myVariable2.ToString, 2, 1) = "." Then
                                    A1_TMP = A1_TMP.Replace(",", ".")
                                    A2_TMP = A2_TMP.Replace(",", ".")
                                    A3_TMP = A3_TMP.Replace(",", ".")
                                    A4_TMP = A4_TMP.Replace(",", ".")
                                    A5_TMP = A5_TMP.Replace(",", ".")
                                    A6_TMP = A6_TMP.Replace(",", ".")
                                    A7_TMP = A7_TMP.Replace(",", ".")
                                    A8_TMP = A8_TMP.Replace(",", ".")
                                End If
                                If Mid(myVariable2.ToString, 2, 1) = "," Then
                                    A1_TMP = A1_TMP.Replace(".", ",")
                                    A2_TMP = A2_TMP.Replace(".", ",")
                                    A3_TMP = A3_TMP.Replace(".", ",")
                                    A4_TMP = A4_TMP.Replace(".", ",")
                                    A5_TMP = A5_TMP.Replace(".", ",")
                                    A6_TMP = A6_TMP.Replace(".", ",")
                                    A7_TMP = A7_TMP.Replace(".", ",")
                                    A8_TMP = A8_TMP.Replace(".", ",")
                                End If

                                Dim pTmp As DBObject = Nothing
                                pTmp = myT.GetObject(entCircle.ObjectId, OpenMode.ForWrite)

                                ' XData can only be written under a registered application name,
                                ' so the name is added when missing. Once added in this
                                ' transaction, Has returns True for the remaining circles.
                                Dim appTbl As RegAppTable = DirectCast(myT.GetObject(pDb.RegAppTableId, OpenMode.ForRead), RegAppTable)


                                If Not appTbl.Has("SolvoZa_INFO") Then
                                    appTbl.UpgradeOpen()
                                    Dim regAppName As New RegAppTableRecord()
                                    regAppName.Name = "SolvoZa_INFO"
                                    appTbl.Add(regAppName)
                                    myT.AddNewlyCreatedDBObject(regAppName, True)
                                End If

                                '---------------------------------------------------------------------
                                Dim LEJER() As String
                                Dim LEJER2() As String
                                Dim PRAZNI() As String
                                Dim LEJER4() As String
                                Dim LEJER20() As String
                                Dim LEJER3() As String
                                Dim LEJER30() As String

                                Dim POMOC As String


                                ' Each list is split on ';' and entries LVCount and LVCount + 1
                                ' are swapped, mirroring the row swap, so entry n of every list
                                ' stays with ListView row n. The test UBound > LVCount guarantees
                                ' index LVCount + 1 exists: with LVCount = 1, "a;b;c" becomes
                                ' "a;c;b", while "a;b" has UBound 1 and stays as is. An empty
                                ' string splits into one empty entry and is never changed.
                                LEJER = A1_TMP.Split(";")
                                If UBound(LEJER) > LVCount Then
                                    POMOC = LEJER(LVCount)
                                    ' POMOC2 is the Pomoc2 local declared at the top, because
                                    ' names are case-insensitive; its earlier ListView value is no
                                    ' longer needed here.
                                    POMOC2 = LEJER(LVCount + 1)
                                    LEJER(LVCount + 1) = POMOC
                                    LEJER(LVCount) = POMOC2
                                End If
                                ' Rejoins the entries with ';' in order, keeping empty entries, so
                                ' the number of separators is unchanged. The result equals
                                ' String.Join(";", LEJER).
                                For PNA As Integer = 0 To UBound(LEJER)
                                    If PNA = 0 Then
                                        A1_TMP = LEJER(PNA)
                                    Else
                                        A1_TMP = A1_TMP & ";" & LEJER(PNA)
                                    End If
                                Next

                                ' The second through eighth strings go through the same swap and
                                ' rejoin. Each is checked against its own length, so lists of
                                ' different lengths are handled independently.
                                LEJER2 = A2_TMP.Split(";")
                                If UBound(LEJER2) > LVCount Then
                                    POMOC = LEJER2(LVCount)
                                    POMOC2 = LEJER2(LVCount + 1)
                                    LEJER2(LVCount + 1) = POMOC
                                    LEJER2(LVCount) = POMOC2
                                End If
                                For PNA2 As Integer = 0 To UBound(LEJER2)
                                    If PNA2 = 0 Then
                                        A2_TMP = LEJER2(PNA2)
                                    Else
                                        A2_TMP = A2_TMP & ";" & LEJER2(PNA2)
                                    End If
                                Next
                                '------------------------------------------
                                PRAZNI = A3_TMP.Split(";")
                                If UBound(PRAZNI) > LVCount Then
                                    POMOC = PRAZNI(LVCount)
                                    POMOC2 = PRAZNI(LVCount + 1)
                                    PRAZNI(LVCount + 1) = POMOC
                                    PRAZNI(LVCount) = POMOC2
                                End If
                                For PNA3 As Integer = 0 To UBound(PRAZNI)
                                    If PNA3 = 0 Then
                                        A3_TMP = PRAZNI(PNA3)
                                    Else
                                        A3_TMP = A3_TMP & ";" & PRAZNI(PNA3)
                                    End If
                                Next

                                'Lejer4-------------------------------------------------------------------------------------------
                                LEJER4 = A4_TMP.Split(";")
                                If UBound(LEJER4) > LVCount Then
                                    POMOC = LEJER4(LVCount)
                                    POMOC2 = LEJER4(LVCount + 1)
                                    LEJER4(LVCount + 1) = POMOC
                                    LEJER4(LVCount) = POMOC2
                                End If
                                For PNA5 As Integer = 0 To UBound(LEJER4)
                                    If PNA5 = 0 Then
                                        A4_TMP = LEJER4(PNA5)
                                    Else
                                        A4_TMP = A4_TMP & ";" & LEJER4(PNA5)
                                    End If
                                Next

                                'Lejer20
                                LEJER20 = A5_TMP.Split(";")
                                ' If this string holds fewer than LVCount + 2 entries, it is
                                ' written back unchanged apart from the separator conversion.
                                If UBound(LEJER20) > LVCount Then
                                    POMOC = LEJER20(LVCount)
                                    POMOC2 = LEJER20(LVCount + 1)
                                    LEJER20(LVCount + 1) = POMOC
                                    LEJER20(LVCount) = POMOC2
                                End If
                                For PNA6 As Integer = 0 To UBound(LEJER20)
                                    If PNA6 = 0 Then
                                        A5_TMP = LEJER20(PNA6)
                                    Else
                                        A5_TMP = A5_TMP & ";" & LEJER20(PNA6)
                                    End If
                                Next

                                'LJER3
                                LEJER3 = A6_TMP.Split(";")
                                If UBound(LEJER3) > LVCount Then
                                    POMOC = LEJER3(LVCount)
                                    POMOC2 = LEJER3(LVCount + 1)
                                    LEJER3(LVCount + 1) = POMOC
                                    LEJER3(LVCount) = POMOC2
                                End If
                                For PNA7 As Integer = 0 To UBound(LEJER3)
                                    If PNA7 = 0 Then
                                        A6_TMP = LEJER3(PNA7)
                                    Else
                                        A6_TMP = A6_TMP & ";" & LEJER3(PNA7)
                                    End If
                                Next

                                'LJER30
                                LEJER30 = A7_TMP.Split(";")
                                If UBound(LEJER30) > LVCount Then
                                    POMOC = LEJER30(LVCount)
                                    POMOC2 = LEJER30(LVCount + 1)
                                    LEJER30(LVCount + 1) = POMOC
                                    LEJER30(LVCount) = POMOC2
                                End If
                                For PNA8 As Integer = 0 To UBound(LEJER30)
                                    If PNA8 = 0 Then
                                        A7_TMP = LEJER30(PNA8)
                                    Else
                                        A7_TMP = A7_TMP & ";" & LEJER30(PNA8)
                                    End If
                                Next

                                Dim llll() As String
                                Dim pomoc10 As String
                                Dim pomoc11 As String
                                llll = A8_TMP.Split(";")
                                ' The eighth string uses its own temporaries, pomoc10 and pomoc11,
                                ' but follows the same rule.
                                If UBound(llll) > LVCount Then
                                    pomoc10 = llll(LVCount)
                                    pomoc11 = llll(LVCount + 1)
                                    llll(LVCount + 1) = pomoc10
                                    llll(LVCount) = pomoc11
                                End If
                                For PNA9 As Integer = 0 To UBound(llll)
                                    If PNA9 = 0 Then
                                        A8_TMP = llll(PNA9)
                                    Else
                                        A8_TMP = A8_TMP & ";" & llll(PNA9)
                                    End If
                                Next
                                '------------------------------------------------------------------


                                Dim Buf1 As TypedValue() = New TypedValue(15) {}


                                ' The rewritten buffer always has 16 items: the application name,
                                ' the eight updated strings in their original order, and seven "0"
                                ' strings. If the circle had fewer than eight strings, the missing
                                ' ones are written as empty strings.
                                Buf1(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO")
                                Buf1(1) = New TypedValue(DxfCode.ExtendedDataAsciiString, A1_TMP)
                                Buf1(2) = New TypedValue(DxfCode.ExtendedDataAsciiString, A2_TMP)
                                Buf1(3) = New TypedValue(DxfCode.ExtendedDataAsciiString, A3_TMP)
                                Buf1(4) = New TypedValue(DxfCode.ExtendedDataAsciiString, A4_TMP)
                                Buf1(5) = New TypedValue(DxfCode.ExtendedDataAsciiString, A5_TMP)
                                Buf1(6) = New TypedValue(DxfCode.ExtendedDataAsciiString, A6_TMP)
                                Buf1(7) = New TypedValue(DxfCode.ExtendedDataAsciiString, A7_TMP)
                                Buf1(8) = New TypedValue(DxfCode.ExtendedDataAsciiString, A8_TMP)

                                ' Positions 9 to 15 are set to "0" on every circle, whatever they
                                ' held before, since those values were never read.
                                Buf1(9) = New TypedValue(DxfCode.ExtendedDataAsciiString, "0")
                                Buf1(10) = New TypedValue(DxfCode.ExtendedDataAsciiString, "0")
                                Buf1(11) = New TypedValue(DxfCode.ExtendedDataAsciiString, "0")
                                Buf1(12) = New TypedValue(DxfCode.ExtendedDataAsciiString, "0")
                                Buf1(13) = New TypedValue(DxfCode.ExtendedDataAsciiString, "0")
                                Buf1(14) = New TypedValue(DxfCode.ExtendedDataAsciiString, "0")
                                Buf1(15) = New TypedValue(DxfCode.ExtendedDataAsciiString, "0")

                                Dim rbb1 As New ResultBuffer(Buf1)
                                ' Assigning XData replaces this circle's SolvoZa_INFO data with the
                                ' new buffer.
                                pTmp.XData = rbb1

                            Next


                        End If
                        ' One commit after the loop writes all circles' XData together.
                        myT.Commit()
                        myT.Dispose()
                    End Using
                End Using
            End If
            ' Runs whenever the palette is visible and the module-level INT_GASI_LEJERE equals 1,
            ' whether or not a swap took place.
            If INT_GASI_LEJERE = 1 Then gasi_lejere()

        End If
        ' Returns keyboard focus to the main window, which the ListView took during the swap.
        SetFocus(Bricscad.ApplicationServices.Application.MainWindow.Handle)

    End Sub


End Module
