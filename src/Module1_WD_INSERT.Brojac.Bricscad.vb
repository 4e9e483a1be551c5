' Builds a material takeoff for a pipe network drawn as lines and shows it in a modal grid dialog.
' The user selects lines, and a diameter (DN) text is read from each line's SolvoZa xdata. A first
' pass records both ends of every non-zero-length line in three parallel lists (point, owner id,
' DN) and stores each line's plan length. A second pass walks the same selection in the same
' order. At each end it gathers every recorded end at exactly the same coordinates and sets each
' gathered entry's id to ObjectId.Null, so every junction is classified only once. Depending on
' how many ends meet and whether their DNs match, it adds entries to the elbow, tee, cross and
' reducer lists, which are then merged into labelled rows of Form11.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Module Module1_WD_INSERT
    ''' <summary>
    ''' Command entry point with no parameters. The user picks lines, a table is built from their
    ''' xdata and geometry, and its only output is the Form11 dialog. Pass one fills lista0, lista4,
    ''' lista0DN, lista5DN and lista10DN. Pass two reads those lists, nulls entries in lista4 as it
    ''' goes, and fills lista2DN, lista6DN, lista7DN and lista8DN. The five loops at the end turn
    ''' all of these lists into grid rows. If any selected line lacks SolvoZa xdata, the method
    ''' returns before anything is shown.
    ''' </summary>
    Public Sub WDBROJAC_NE_VALJA()


        'Otvorimo tabelu linija 2
        'iščitamo DN0 i DN iz xdata
        'ako je DN0 veci od DN upisujemo kao redukciju

        Dim lista0 As New List(Of Point3d)
        ' Parallel to lista0 and lista0DN, one entry per line end: the owning line's id. The
        ' second pass overwrites an entry with ObjectId.Null once that end has been counted at a
        ' junction, and every scan skips null entries.
        Dim lista4 As New List(Of ObjectId)
        ' lista0DN holds the DN text of each recorded end. lista2DN receives the larger DN of each
        ' two-end junction (LUK rows). lista3DN and lista4DN form a table of allowed reducers: the
        ' large and small DN of a pair sit at the same index.
        Dim lista0DN, lista2DN, lista3DN, lista4DN As New List(Of String)
        ' Plan length of each kept line after scaling and rounding, at the same index as its DN in
        ' lista10DN.
        Dim lista5DN As New List(Of Double)
        ' Reducer labels in the form "large/small", one item per reducer piece. A junction whose
        ' DNs are not adjacent in the table can add two or three items here.
        Dim lista6DN As New List(Of String)
        ' Tee DNs: the common or largest DN of each three-end junction. A line end that meets no
        ' other recorded end also adds its own DN here.
        Dim lista7DN As New List(Of String)
        ' Cross DNs: the common or largest DN of each junction where exactly four ends meet.
        Dim lista8DN As New List(Of String)
        ' DN text of each kept line, at the same index as its length in lista5DN. The pipe rows
        ' are grouped by this value.
        Dim lista10DN As New List(Of String)

        ' Reducer table: 23 pairs, each a large DN with a smaller one, compared later as exact
        ' text. A DN stored as "63.0" therefore never matches "63" here.
        lista3DN.Add("25")
        lista4DN.Add("20")

        lista3DN.Add("32")
        lista4DN.Add("20")

        lista3DN.Add("32")
        lista4DN.Add("25")

        lista3DN.Add("40")
        lista4DN.Add("20")

        lista3DN.Add("40")
        lista4DN.Add("25")

        lista3DN.Add("40")
        lista4DN.Add("32")

        lista3DN.Add("50")
        lista4DN.Add("20")

        lista3DN.Add("50")
        lista4DN.Add("25")

        lista3DN.Add("50")
        lista4DN.Add("32")

        lista3DN.Add("50")
        lista4DN.Add("40")

        lista3DN.Add("63")
        lista4DN.Add("25")

        lista3DN.Add("63")
        lista4DN.Add("32")

        lista3DN.Add("63")
        lista4DN.Add("40")

        lista3DN.Add("63")
        lista4DN.Add("50")

        lista3DN.Add("75")
        lista4DN.Add("40")

        lista3DN.Add("75")
        lista4DN.Add("50")

        lista3DN.Add("75")
        lista4DN.Add("63")

        lista3DN.Add("90")
        lista4DN.Add("50")

        lista3DN.Add("90")
        lista4DN.Add("63")

        lista3DN.Add("90")
        lista4DN.Add("75")


        lista3DN.Add("110")
        lista4DN.Add("63")

        lista3DN.Add("110")
        lista4DN.Add("75")

        lista3DN.Add("110")
        lista4DN.Add("90")

        Dim broj_fajla As String
        broj_fajla = Timedate()

        ' The active drawing. Both the selection prompt and the transaction work on it.
        Dim dwg1 As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db1 As Teigha.DatabaseServices.Database = dwg1.Database

        Dim options3 As New PromptPointOptions("")

        ' Group code 1001 filters on an xdata application name. Top-level filter items combine
        ' with AND, and the OR group holds only one item. An entity therefore passes only if it
        ' carries xdata for both "SolvoZa" and "SolvoZa_CIJEV".
        Dim filTList1(3) As TypedValue
        filTList1.SetValue(New TypedValue(1001, "SolvoZa"), 0)
        filTList1.SetValue(New TypedValue(-4, "<OR"), 1)
        filTList1.SetValue(New TypedValue(1001, "SolvoZa_CIJEV"), 2)
        filTList1.SetValue(New TypedValue(-4, "OR>"), 3)


        ' Builds the filter used for the selection prompt below.
        Dim selFilTList1 As New SelectionFilter(filTList1)
        ' Prompts the user to select objects, and only entities that pass the xdata filter can be
        ' picked. Cancelling gives a status other than OK, so the whole block is skipped and the
        ' empty-list check further down ends the method.
        Dim iPSR1 As PromptSelectionResult = dwg1.Editor.GetSelection(selFilTList1)

        If iPSR1.Status = PromptStatus.OK Then

        Dim myObjectIDs1 As New ObjectIdCollection
        ' The selected ids are walked twice in the same order. That order decides which line
        ' reaches a junction first and so records it.
        myObjectIDs1 = New ObjectIdCollection(iPSR1.Value.GetObjectIds())

        'upis endnote, startnote, handle, DN, DN0

        ' ispitivati samo linije
        Using acTrans3 As Transaction = db1.TransactionManager.StartTransaction()

            ' Open the Block table for read
            Dim acBlkTbl3 As BlockTable
            acBlkTbl3 = acTrans3.GetObject(db1.BlockTableId, OpenMode.ForRead)

            ' Open the Block table record Model space for write
            Dim acBlkTblRec3 As BlockTableRecord
            acBlkTblRec3 = acTrans3.GetObject(acBlkTbl3(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' First pass. It reads each line's xdata and records its ends and length before any
            ' junction is examined, so the second pass can see the ends of lines that come later
            ' in the selection too.
            For Each myObjID1 In myObjectIDs1

                ' Open the selected object for read
                Dim acEnt3 As Entity = acTrans3.GetObject(myObjID1, OpenMode.ForRead)


                ' Only Line entities are used. Any other entity type that passes the filter is
                ' ignored in both passes.
                If TypeOf (acEnt3) Is Line Then

                    Dim line3 As Line = acEnt3

                    'iščitavanje promjera iz SolvoZa

                    Dim aressbuf3 As ResultBuffer = line3.GetXDataForApplication("SolvoZa")
                    ' One selected line without SolvoZa xdata ends the whole command. The
                    ' transaction is disposed without Commit and no table is shown, even for lines
                    ' already read.
                    If aressbuf3 Is Nothing Then

                        acTrans3.Dispose()

                        Exit Sub
                    End If


                    ' The f variables take the xdata items by their position in the buffer, and
                    ' each stays "0" if the buffer is shorter. Only f93, the item at position 4,
                    ' is carried into the lists as the line's DN.
                    Dim n3 = 0
                    Dim f13 As String = "0"
                    Dim f23 As String = "0"
                    Dim f73 As String = "0"
                    Dim f83 As String = "0"
                    Dim f93 As String = "0"
                    Dim f103 As String = "0"
                    Dim f113 As String = "0"
                    Dim f123 As String = "0"
                    Dim f133 As String = "0"
                    Dim f143 As String = "0"
                    Dim f33 As String = "0"
                    Dim f43 As String = "0"
                    Dim f53 As String = "0"
                    Dim f63 As String = "0"
                    Dim f158 As String = "0"
                    Dim f168 As String = "0"

                    Dim thisRbIt3 As TypedValue
                    ' n3 is the position of the current item. Items after position 15 are read but
                    ' stored nowhere.
                    For Each thisRbIt3 In aressbuf3
                        If n3 = 0 Then

                            f13 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 1 Then
                            f23 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 2 Then
                            f73 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 3 Then
                            f83 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 4 Then
                            f93 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 5 Then
                            f103 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 6 Then
                            f113 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 7 Then
                            f123 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 8 Then
                            f133 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 9 Then
                            f143 = thisRbIt3.Value.ToString()

                        End If


                        If n3 = 10 Then
                            f33 = thisRbIt3.Value.ToString()

                        End If

                        If n3 = 11 Then
                            f43 = thisRbIt3.Value.ToString()

                        End If

                        If n3 = 12 Then
                            f53 = thisRbIt3.Value.ToString()

                        End If
                        If n3 = 13 Then
                            f63 = thisRbIt3.Value.ToString()

                        End If

                        If n3 = 14 Then
                            f158 = thisRbIt3.Value.ToString()

                        End If


                        If n3 = 15 Then
                            f168 = thisRbIt3.Value.ToString()

                        End If

                        ' Advances the position after every item, whatever its type, so positions
                        ' count all items in the buffer.
                        n3 = n3 + 1

                    Next

                    ' Probe for the decimal separator. ToString on a Double uses the current
                    ' culture, so k4 becomes "0.6" or "0,6", and the second character is the
                    ' separator.
                    Dim k4 As Double = 0.6

                    ' Culture uses a point: commas in the xdata texts are turned into points, e.g.
                    ' "63,5" becomes "63.5". CDbl parses with the current culture later, so the DN
                    ' texts must use the same separator.
                    If Mid(k4.ToString, 2, 1) = "." Then

                        f13 = f13.Replace(",", ".")
                        f23 = f23.Replace(",", ".")

                        f73 = f73.Replace(",", ".")
                        f83 = f83.Replace(",", ".")
                        f93 = f93.Replace(",", ".")
                        f103 = f103.Replace(",", ".")
                        f113 = f113.Replace(",", ".")
                        f123 = f123.Replace(",", ".")
                        f133 = f133.Replace(",", ".")
                        f143 = f143.Replace(",", ".")
                        f33 = f33.Replace(",", ".")
                        f43 = f43.Replace(",", ".")
                        f53 = f53.Replace(",", ".")
                        f63 = f63.Replace(",", ".")
                        f158 = f158.Replace(",", ".")
                        f168 = f168.Replace(",", ".")
                    End If
                    ' Culture uses a comma: points become commas, e.g. "63.5" becomes "63,5". In a
                    ' culture whose separator is neither, neither block runs.
                    If Mid(k4.ToString, 2, 1) = "," Then

                        f13 = f13.Replace(".", ",")
                        f23 = f23.Replace(".", ",")

                        f73 = f73.Replace(".", ",")
                        f83 = f83.Replace(".", ",")
                        f93 = f93.Replace(".", ",")
                        f103 = f103.Replace(".", ",")
                        f113 = f113.Replace(".", ",")
                        f123 = f123.Replace(".", ",")
                        f133 = f133.Replace(".", ",")
                        f143 = f143.Replace(".", ",")
                        f33 = f33.Replace(".", ",")
                        f43 = f43.Replace(".", ",")
                        f53 = f53.Replace(".", ",")
                        f63 = f63.Replace(".", ",")
                        f158 = f158.Replace(".", ",")
                        f168 = f168.Replace(".", ",")

                    End If

                    'ovdje imamo tačke

                    ' STARTNOTA, ENDNOTA, HANDLE, DN, DN0

                    'ako je valjak nema ga u listu 
                    If line3.StartPoint.X = line3.EndPoint.X And line3.StartPoint.Y = line3.EndPoint.Y And line3.StartPoint.Z = line3.EndPoint.Z Then
                    Else

                        ' Adds two entries per kept line: the start point first, then the end
                        ' point. Both carry the line's id and its DN, so the k-th kept line owns
                        ' list indexes 2k and 2k+1.
                        lista0.Add(line3.StartPoint)
                        lista4.Add(line3.ObjectId)
                        lista0DN.Add(f93)
                        lista0.Add(line3.EndPoint)
                        lista4.Add(line3.ObjectId)
                        lista0DN.Add(f93)



                        'redukcija metraža u listu
                        Dim a As Double
                        Dim b As Double
                        Dim c As Double

                        ' The length uses only X and Y, so a sloped line is measured in plan. A
                        ' line whose ends differ only in Z is kept as non-zero but gets length 0.
                        a = Math.Pow(line3.StartPoint.X - line3.EndPoint.X, 2)
                        b = Math.Pow(line3.StartPoint.Y - line3.EndPoint.Y, 2)
                        c = Math.Sqrt(a + b)
                        ' Example: start (0,0) and end (300,400) give sqrt(90000 + 160000) = 500,
                        ' scaled to 5, stored as 5.00. Rounding to two decimals happens per line,
                        ' before lines of the same DN are summed.
                        c = c * 0.01
                        c = Math.Round(c, 2)


                        ' Exactly one length and one DN per kept line, at the same index in both
                        ' lists.
                        lista5DN.Add(c)
                        lista10DN.Add(f93)

                    End If

                End If


            Next

            'tražiti sve linije koje se poklapaju i upisati u listu kao plus jedan sa svim linijama i zbirom

            Dim broj_duplih As Integer
            ' broj_duplih and broj_duplih2 count the other lines' ends found at this line's start
            ' and end. The zbir strings join the DNs found there with ";", including the line's
            ' own DN when its own entry is still unconsumed.
            Dim broj_duplih2 As Integer
            Dim zbir_ista_tačka As String
            Dim zbir_ista_tačka2 As String


            ' iz liste pročitati green pointe i provjrerit da li se slažu ako se slaže 

            ' ispitivati samo linije

            For Each myObjID134 In myObjectIDs1


                ' Reset for each line, so every line end is classified on its own.
                broj_duplih = 0
                broj_duplih2 = 0
                zbir_ista_tačka = ""
                zbir_ista_tačka2 = ""


                ' Open the selected object for read
                Dim acEnt34 As Entity = acTrans3.GetObject(myObjID134, OpenMode.ForRead)


                ' Same type and zero-length tests as the first pass, so exactly the lines recorded
                ' there are revisited here.
                If TypeOf (acEnt34) Is Line Then

                    Dim line34 As Line = acEnt34

                    ' ako je valjak nema ga u listu 
                    If line34.StartPoint.X = line34.EndPoint.X And line34.StartPoint.Y = line34.EndPoint.Y And line34.StartPoint.Z = line34.EndPoint.Z Then
                    Else
                        ' p is reused by the start-point scan and the end-point scan below.
                        Dim p As Integer

                        'ispitujemo startpoint
                        For p = 0 To lista4.Count - 1

                            ' This is the line's own entry. Its coordinates can match only the
                            ' start entry, because start and end differ. If an earlier line
                            ' already consumed this start point, the entry is Null and fails this
                            ' test and the next, so the line adds nothing for a junction already
                            ' counted.
                            If lista4.Item(p) = line34.ObjectId Then
                                If line34.StartPoint.X = lista0(p).X Then
                                    If line34.StartPoint.Y = lista0(p).Y Then
                                        If line34.StartPoint.Z = lista0(p).Z Then


                                            ' Consumes the own start entry so the end-point scan
                                            ' and later lines cannot count it again.
                                            lista4.Item(p) = ObjectId.Null

                                            If zbir_ista_tačka = "" Then

                                                zbir_ista_tačka = lista0DN.Item(p)
                                            Else
                                                zbir_ista_tačka = zbir_ista_tačka + ";" + lista0DN.Item(p)
                                            End If

                                        End If
                                    End If
                                End If
                            Else

                                ' An end of another line that no line has counted yet. The
                                ' coordinates must match exactly, with no tolerance, so ends that
                                ' differ by a tiny rounding amount are not treated as joined.
                                If lista4.Item(p) <> ObjectId.Null Then
                                    If line34.StartPoint.X = lista0.Item(p).X Then
                                        If line34.StartPoint.Y = lista0.Item(p).Y Then
                                            If line34.StartPoint.Z = lista0.Item(p).Z Then
                                                ' Counts only other lines' ends. The own DN goes
                                                ' into zbir without being counted, so zbir holds
                                                ' broj_duplih + 1 values when the own entry was
                                                ' present, and broj_duplih values when it had been
                                                ' consumed.
                                                broj_duplih = broj_duplih + 1

                                                If zbir_ista_tačka = "" Then

                                                    zbir_ista_tačka = lista0DN.Item(p)
                                                Else
                                                    zbir_ista_tačka = zbir_ista_tačka + ";" + lista0DN.Item(p)
                                                End If

                                                ' Consuming the matched entry means the other line,
                                                ' when its turn comes, finds its own entry Null and
                                                ' skips this junction.
                                                lista4.Item(p) = ObjectId.Null

                                            End If
                                        End If
                                    End If
                                End If

                            End If

                        Next


                        'iz zajedničke liste napravit brojač za svaki dupli item u apenmaterial....
                        If broj_duplih = 0 Then

                            ' An empty zbir means the own end was consumed earlier and no other
                            ' end remains, so nothing is added.
                            If zbir_ista_tačka = "" Then


                            Else

                                ' A single value with no ";" is this line's own DN at an end
                                ' shared with no other recorded end. It is added to lista7DN and
                                ' so counted in a T komad row.
                                If InStr(1, zbir_ista_tačka, ";") = 0 Then

                                    ' Example: a lone line of DN 40 adds "40" here once for each
                                    ' free end.
                                    lista7DN.Add(zbir_ista_tačka)
                                End If

                            End If
                        End If
                        ' Two ends meet. Example: A is DN 63 from (0,0) to (100,0), B is DN 40
                        ' from (100,0) to (200,0). At A's end, zbir2 becomes "63;40" with
                        ' broj_duplih2 = 1. This adds LUK "63" and reducer "63/40". B's start is
                        ' then Null, so B adds nothing there.
                        If broj_duplih = 1 Then

                            ' One value without ";" means the own entry was already consumed while
                            ' another end was still free. This case adds nothing.
                            If InStr(1, zbir_ista_tačka, ";") = 0 Then


                            Else


                                Dim stdn As String()

                                stdn = zbir_ista_tačka.Split(";")


                                ' UBound 1 means exactly two DNs, the own one and one other.
                                If UBound(stdn) = 1 Then

                                    'tu je problemčić zbog na primjer 184=184

                                    If CDbl(stdn(0)) = CDbl(stdn(1)) Then

                                        ' The comparison is numeric, so "63" and "63.0" count as
                                        ' equal and the first text is kept as the label.
                                        lista2DN.Add(stdn(0))

                                    Else

                                        'pretpostavimo da je prvi veći od drugog
                                        Dim dn As String
                                        Dim dn0 As String

                                        dn = stdn(0)
                                        dn0 = stdn(1)

                                        ' The larger DN becomes dn and the smaller dn0, regardless
                                        ' of which line each came from. Equal values cannot reach
                                        ' here.
                                        If CDbl(stdn(0)) > CDbl(stdn(1)) Then

                                            dn = stdn(0)
                                            dn0 = stdn(1)
                                        Else

                                            dn = stdn(1)
                                            dn0 = stdn(0)
                                        End If

                                        ' The larger DN is recorded in lista2DN for unequal pairs
                                        ' too, so a change of diameter counts as both a LUK row
                                        ' and a reducer.
                                        lista2DN.Add(dn)

                                        'iznalazenje redukcije i u nju upisivanje
                                        Dim finde_redukciju_base As Integer = 0

                                        Dim w As Integer
                                        ' Looks up the exact text pair in the table. The table
                                        ' holds no duplicate pairs, so at most one label is added
                                        ' here.
                                        For w = 0 To lista3DN.Count - 1

                                            If dn = lista3DN(w) And dn0 = lista4DN(w) Then

                                                lista6DN.Add(dn + "/" + dn0)

                                                finde_redukciju_base = 1


                                            End If

                                        Next

                                        ' Pairs outside the table are split into a chain of pairs
                                        ' that are in the table. Example: 110 with 40 is not
                                        ' listed, so it adds "110/63" and then "63/40", two
                                        ' reducer entries for one junction.
                                        If finde_redukciju_base = 0 Then

                                            If dn = "110" And dn0 = "20" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/25")
                                                lista6DN.Add("25/20")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "25" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/25")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "32" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/32")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "40" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/40")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "50" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/50")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "20" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/20")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "25" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/25")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "32" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/32")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "40" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/40")

                                                finde_redukciju_base = 1

                                            End If


                                            If dn = "75" And dn0 = "20" Then

                                                lista6DN.Add("75/40")
                                                lista6DN.Add("40/20")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "75" And dn0 = "25" Then

                                                lista6DN.Add("75/40")
                                                lista6DN.Add("40/25")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "75" And dn0 = "32" Then

                                                lista6DN.Add("75/40")
                                                lista6DN.Add("40/32")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "63" And dn0 = "20" Then

                                                lista6DN.Add("63/25")
                                                lista6DN.Add("25/20")

                                                finde_redukciju_base = 1

                                            End If


                                        End If

                                        ' Any pair still unmatched, such as a DN not in the table
                                        ' or a text like "63.0", gets a single direct label. Every
                                        ' unequal pair therefore adds at least one reducer entry.
                                        If finde_redukciju_base = 0 Then

                                            lista6DN.Add(dn + "/" + dn0)

                                            finde_redukciju_base = 1

                                        End If


                                    End If


                                End If

                            End If


                        End If
                        ' Three ends meet: the own DN plus two others, needing UBound 2. If the
                        ' own entry had been consumed, only two values are present and nothing is
                        ' added.
                        If broj_duplih = 2 Then


                            If InStr(1, zbir_ista_tačka, ";") = 0 Then


                            Else

                                Dim stdn As String()

                                stdn = zbir_ista_tačka.Split(";")

                                If UBound(stdn) = 2 Then

                                    'tu je problemčić zbog na primjer 184=184

                                    If CDbl(stdn(0)) = CDbl(stdn(1)) And CDbl(stdn(0)) = CDbl(stdn(2)) Then

                                        ' All three DNs are numerically equal, so this adds one
                                        ' tee of that DN and no reducers.
                                        lista7DN.Add(stdn(0))


                                    Else

                                        ' dn collects, as Double values, the DNs other than the
                                        ' one chosen as largest. The loop below reads its first
                                        ' two items.
                                        Dim dn As New List(Of Double)

                                        dn.Clear()
                                        'pretpostavimo da je prvi veći od drugog
                                        Dim dn0 As String

                                        Dim dn1 As String

                                        'ovdje treba tražiti najveći
                                        dn1 = stdn(0)
                                        dn0 = stdn(1)


                                        ' Each test uses >=, so with a tie for the largest value
                                        ' several of these blocks run and dn grows past two items.
                                        ' The loop below reads only the first two and skips the
                                        ' one equal to the largest. Example: 63;63;40 runs the
                                        ' first two blocks, so dn becomes 63, 40, 63, 40, dn1 is
                                        ' "63" and only 63/40 is counted.
                                        If CDbl(stdn(0)) >= CDbl(stdn(1)) And CDbl(stdn(0)) >= CDbl(stdn(2)) Then

                                            dn1 = stdn(0)
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(2)))


                                        End If
                                        If CDbl(stdn(1)) >= CDbl(stdn(0)) And CDbl(stdn(1)) >= CDbl(stdn(2)) Then

                                            dn1 = stdn(1)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(2)))

                                        End If
                                        If CDbl(stdn(2)) >= CDbl(stdn(0)) And CDbl(stdn(2)) >= CDbl(stdn(1)) Then

                                            dn1 = stdn(2)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(1)))


                                        End If


                                        ' The tee is recorded at the largest DN of the three.
                                        lista7DN.Add(dn1)

                                        Dim k As Integer

                                        ' Example: 63;40;32 makes dn1 "63" and dn 40, 32. This
                                        ' adds reducers "63/40" and "63/32", both found in the
                                        ' table.
                                        For k = 0 To 1


                                            ' Skips a branch whose DN equals the largest one,
                                            ' since no reducer is needed there.
                                            If dn.Item(k) = CDbl(dn1) Then Continue For
                                            ' The Double is turned back into text with the current
                                            ' culture, so 40.0 becomes "40" and can match the
                                            ' table texts.
                                            dn0 = dn.Item(k)

                                            'iznalazenje redukcije i u nju upisivanje
                                            Dim finde_redukciju_base As Integer = 0

                                            Dim w As Integer
                                            For w = 0 To lista3DN.Count - 1

                                                If dn1 = lista3DN(w) And dn0 = lista4DN(w) Then

                                                    lista6DN.Add(dn1 + "/" + dn0)

                                                    finde_redukciju_base = 1

                                                End If

                                            Next


                                            ' Same fallback chains as for two-end junctions,
                                            ' applied to each smaller branch separately.
                                            If finde_redukciju_base = 0 Then

                                                If dn1 = "110" And dn0 = "20" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "25" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "32" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "40" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/40")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "50" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/50")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "20" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "25" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "32" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "40" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/40")

                                                    finde_redukciju_base = 1

                                                End If


                                                If dn1 = "75" And dn0 = "20" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "25" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "32" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "63" And dn0 = "20" Then

                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If


                                            End If

                                            ' Any branch pair still unmatched gets a direct
                                            ' "large/small" label.
                                            If finde_redukciju_base = 0 Then

                                                lista6DN.Add(dn1 + "/" + dn0)

                                                finde_redukciju_base = 1

                                            End If

                                        Next

                                    End If

                                End If
                            End If
                        End If
                        ' Three or more other ends, but only exactly four values (UBound 3)
                        ' produce output. Five or more values, or four without the own entry, add
                        ' nothing.
                        If broj_duplih >= 3 Then


                            If InStr(1, zbir_ista_tačka, ";") = 0 Then


                            Else


                                Dim stdn As String()

                                stdn = zbir_ista_tačka.Split(";")

                                If UBound(stdn) = 3 Then

                                    'tu je problemčić zbog na primjer 184=184

                                    If CDbl(stdn(0)) = CDbl(stdn(1)) And CDbl(stdn(0)) = CDbl(stdn(2)) And CDbl(stdn(0)) = CDbl(stdn(3)) Then

                                        ' All four DNs are equal, so this adds one cross and no
                                        ' reducers.
                                        lista8DN.Add(stdn(0))


                                    Else

                                        Dim dn As New List(Of Double)

                                        dn.Clear()
                                        'pretpostavimo da je prvi veći od drugog
                                        Dim dn0 As String

                                        Dim dn1 As String

                                        'ovdje treba tražiti najveći
                                        dn1 = stdn(0)
                                        dn0 = stdn(1)


                                        ' The tests use >=, so with a tie for the largest, several
                                        ' blocks append to dn. Example: 63;63;40;32 runs the first
                                        ' two blocks, so dn becomes 63, 40, 32, 63, 40, 32. The
                                        ' loop reads the first three, skips 63, and adds "63/40"
                                        ' and "63/32".
                                        If CDbl(stdn(0)) >= CDbl(stdn(1)) And CDbl(stdn(0)) >= CDbl(stdn(2)) And CDbl(stdn(0)) >= CDbl(stdn(3)) Then

                                            dn1 = stdn(0)
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(2)))
                                            dn.Add(CDbl(stdn(3)))

                                        End If
                                        If CDbl(stdn(1)) >= CDbl(stdn(0)) And CDbl(stdn(1)) >= CDbl(stdn(2)) And CDbl(stdn(1)) >= CDbl(stdn(3)) Then

                                            dn1 = stdn(1)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(2)))
                                            dn.Add(CDbl(stdn(3)))

                                        End If
                                        If CDbl(stdn(2)) >= CDbl(stdn(0)) And CDbl(stdn(2)) >= CDbl(stdn(1)) And CDbl(stdn(2)) >= CDbl(stdn(3)) Then

                                            dn1 = stdn(2)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(3)))


                                        End If
                                        If CDbl(stdn(3)) >= CDbl(stdn(1)) And CDbl(stdn(3)) >= CDbl(stdn(2)) And CDbl(stdn(3)) >= CDbl(stdn(0)) Then

                                            dn1 = stdn(3)
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(2)))
                                            dn.Add(CDbl(stdn(0)))

                                        End If


                                        ' The cross is recorded at the largest DN of the four.
                                        lista8DN.Add(dn1)

                                        Dim k As Integer

                                        ' Up to three reducers per cross, one for each smaller
                                        ' branch, each looked up or chained the same way as for
                                        ' tees.
                                        For k = 0 To 2

                                            ' Branches equal to the largest DN add no reducer.
                                            If dn.Item(k) = CDbl(dn1) Then Continue For
                                            dn0 = dn.Item(k)

                                            'iznalazenje redukcije i u nju upisivanje
                                            Dim finde_redukciju_base As Integer = 0

                                            Dim w As Integer
                                            For w = 0 To lista3DN.Count - 1

                                                If dn1 = lista3DN(w) And dn0 = lista4DN(w) Then

                                                    lista6DN.Add(dn1 + "/" + dn0)

                                                    finde_redukciju_base = 1

                                                End If

                                            Next


                                            If finde_redukciju_base = 0 Then

                                                If dn1 = "110" And dn0 = "20" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "25" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "32" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "40" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/40")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "50" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/50")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "20" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "25" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "32" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "40" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/40")

                                                    finde_redukciju_base = 1

                                                End If


                                                If dn1 = "75" And dn0 = "20" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "25" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "32" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "63" And dn0 = "20" Then

                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If


                                            End If

                                            If finde_redukciju_base = 0 Then

                                                lista6DN.Add(dn1 + "/" + dn0)

                                                finde_redukciju_base = 1

                                            End If

                                        Next

                                    End If

                                End If
                            End If
                        End If


                        'ispitujemo endpoint
                        For p = 0 To lista4.Count - 1

                            ' End-point scan with the same rules as the start scan. Entries nulled
                            ' by the start scan and by earlier lines stay Null, so a junction
                            ' reached from both sides is classified once.
                            If lista4.Item(p) = line34.ObjectId Then
                                If line34.EndPoint.X = lista0(p).X Then
                                    If line34.EndPoint.Y = lista0(p).Y Then
                                        If line34.EndPoint.Z = lista0(p).Z Then
                                            ' Consumes the own end entry, so a later line meeting
                                            ' this point finds nothing left to count.
                                            lista4.Item(p) = ObjectId.Null

                                            If zbir_ista_tačka2 = "" Then

                                                zbir_ista_tačka2 = lista0DN.Item(p)
                                            Else
                                                zbir_ista_tačka2 = zbir_ista_tačka2 + ";" + lista0DN.Item(p)
                                            End If

                                        End If
                                    End If
                                End If
                            Else

                                ' Another line's unconsumed end at exactly the same coordinates as
                                ' this line's end point.
                                If lista4.Item(p) <> ObjectId.Null Then
                                    If line34.EndPoint.X = lista0.Item(p).X Then
                                        If line34.EndPoint.Y = lista0.Item(p).Y Then
                                            If line34.EndPoint.Z = lista0.Item(p).Z Then
                                                ' As at the start, only other lines' ends are
                                                ' counted, while the own DN joins zbir_ista_tačka2
                                                ' uncounted.
                                                broj_duplih2 = broj_duplih2 + 1

                                                If zbir_ista_tačka2 = "" Then

                                                    zbir_ista_tačka2 = lista0DN.Item(p)
                                                Else
                                                    zbir_ista_tačka2 = zbir_ista_tačka2 + ";" + lista0DN.Item(p)
                                                End If

                                                ' Consumed so the owning line skips this junction
                                                ' when its own turn comes.
                                                lista4.Item(p) = ObjectId.Null

                                            End If
                                        End If
                                    End If
                                End If

                            End If

                        Next


                        'iz zajedničke liste napravit brojač za svaki dupli item u apenmaterial....
                        If broj_duplih2 = 0 Then

                            ' Free end classification for the end point, with the same results as
                            ' at the start point.
                            If zbir_ista_tačka2 = "" Then


                            Else

                                ' A lone own DN goes to the tee list, exactly as for a free start
                                ' point.
                                If InStr(1, zbir_ista_tačka2, ";") = 0 Then

                                    lista7DN.Add(zbir_ista_tačka2)
                                End If

                            End If
                        End If
                        ' Two-end junction at the end point, needing exactly two values.
                        If broj_duplih2 = 1 Then

                            If InStr(1, zbir_ista_tačka2, ";") = 0 Then


                            Else


                                Dim stdn As String()

                                stdn = zbir_ista_tačka2.Split(";")


                                If UBound(stdn) = 1 Then

                                    'tu je problemčić zbog na primjer 184=184

                                    If CDbl(stdn(0)) = CDbl(stdn(1)) Then

                                        ' Equal DNs give only a LUK row of that DN.
                                        lista2DN.Add(stdn(0))

                                    Else

                                        'pretpostavimo da je prvi veći od drugog
                                        Dim dn As String
                                        Dim dn0 As String

                                        dn = stdn(0)
                                        dn0 = stdn(1)

                                        ' Orders the pair numerically so dn is the larger text and
                                        ' dn0 the smaller.
                                        If CDbl(stdn(0)) > CDbl(stdn(1)) Then

                                            dn = stdn(0)
                                            dn0 = stdn(1)
                                        Else

                                            dn = stdn(1)
                                            dn0 = stdn(0)
                                        End If

                                        ' Larger DN counted as a LUK row, also for unequal pairs.
                                        lista2DN.Add(dn)

                                        'iznalazenje redukcije i u nju upisivanje
                                        Dim finde_redukciju_base As Integer = 0

                                        Dim w As Integer
                                        ' Exact text lookup in the reducer table, adding at most
                                        ' one label.
                                        For w = 0 To lista3DN.Count - 1

                                            If dn = lista3DN(w) And dn0 = lista4DN(w) Then

                                                lista6DN.Add(dn + "/" + dn0)

                                                finde_redukciju_base = 1


                                            End If

                                        Next

                                        ' Chains for pairs outside the table, e.g. 90 with 25 adds
                                        ' "90/50" and "50/25".
                                        If finde_redukciju_base = 0 Then

                                            If dn = "110" And dn0 = "20" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/25")
                                                lista6DN.Add("25/20")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "25" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/25")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "32" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/32")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "40" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/40")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "110" And dn0 = "50" Then

                                                lista6DN.Add("110/63")
                                                lista6DN.Add("63/50")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "20" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/20")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "25" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/25")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "32" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/32")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "90" And dn0 = "40" Then

                                                lista6DN.Add("90/50")
                                                lista6DN.Add("50/40")

                                                finde_redukciju_base = 1

                                            End If


                                            If dn = "75" And dn0 = "20" Then

                                                lista6DN.Add("75/40")
                                                lista6DN.Add("40/20")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "75" And dn0 = "25" Then

                                                lista6DN.Add("75/40")
                                                lista6DN.Add("40/25")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "75" And dn0 = "32" Then

                                                lista6DN.Add("75/40")
                                                lista6DN.Add("40/32")

                                                finde_redukciju_base = 1

                                            End If

                                            If dn = "63" And dn0 = "20" Then

                                                lista6DN.Add("63/25")
                                                lista6DN.Add("25/20")

                                                finde_redukciju_base = 1

                                            End If


                                        End If

                                        ' Direct label for any pair still unmatched.
                                        If finde_redukciju_base = 0 Then

                                            lista6DN.Add(dn + "/" + dn0)

                                            finde_redukciju_base = 1

                                        End If


                                    End If


                                End If

                            End If


                        End If
                        ' Three-end junction at the end point, needing exactly three values.
                        If broj_duplih2 = 2 Then


                            If InStr(1, zbir_ista_tačka2, ";") = 0 Then


                            Else


                                Dim stdn As String()

                                stdn = zbir_ista_tačka2.Split(";")

                                If UBound(stdn) = 2 Then

                                    'tu je problemčić zbog na primjer 184=184

                                    If CDbl(stdn(0)) = CDbl(stdn(1)) And CDbl(stdn(0)) = CDbl(stdn(2)) Then

                                        ' All equal gives one tee of that DN.
                                        lista7DN.Add(stdn(0))


                                    Else


                                        Dim dn As New List(Of Double)

                                        dn.Clear()
                                        'pretpostavimo da je prvi veći od drugog
                                        Dim dn0 As String

                                        Dim dn1 As String

                                        'ovdje treba tražiti najveći
                                        dn1 = stdn(0)
                                        dn0 = stdn(1)


                                        ' Largest-DN selection uses >=, with the same tie
                                        ' behaviour as for the start point.
                                        If CDbl(stdn(0)) >= CDbl(stdn(1)) And CDbl(stdn(0)) >= CDbl(stdn(2)) Then

                                            dn1 = stdn(0)
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(2)))

                                        End If
                                        If CDbl(stdn(1)) >= CDbl(stdn(0)) And CDbl(stdn(1)) >= CDbl(stdn(2)) Then

                                            dn1 = stdn(1)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(2)))

                                        End If
                                        If CDbl(stdn(2)) >= CDbl(stdn(0)) And CDbl(stdn(2)) >= CDbl(stdn(1)) Then

                                            dn1 = stdn(2)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(1)))


                                        End If


                                        ' Tee recorded at the largest DN.
                                        lista7DN.Add(dn1)

                                        Dim k As Integer

                                        For k = 0 To 1


                                            ' Skips branches equal to the largest, so only smaller
                                            ' branches get reducers.
                                            If dn.Item(k) = CDbl(dn1) Then Continue For
                                            dn0 = dn.Item(k)

                                            'iznalazenje redukcije i u nju upisivanje
                                            Dim finde_redukciju_base As Integer = 0

                                            Dim w As Integer
                                            For w = 0 To lista3DN.Count - 1

                                                If dn1 = lista3DN(w) And dn0 = lista4DN(w) Then

                                                    lista6DN.Add(dn1 + "/" + dn0)

                                                    finde_redukciju_base = 1

                                                End If

                                            Next


                                            ' Fallback chains per smaller branch.
                                            If finde_redukciju_base = 0 Then

                                                If dn1 = "110" And dn0 = "20" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "25" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "32" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "40" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/40")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "50" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/50")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "20" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "25" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "32" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "40" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/40")

                                                    finde_redukciju_base = 1

                                                End If


                                                If dn1 = "75" And dn0 = "20" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "25" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "32" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "63" And dn0 = "20" Then

                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If


                                            End If

                                            If finde_redukciju_base = 0 Then

                                                lista6DN.Add(dn1 + "/" + dn0)

                                                finde_redukciju_base = 1

                                            End If

                                        Next

                                    End If


                                End If
                            End If
                        End If
                        ' Junction with three or more other ends at the end point. Output only
                        ' when exactly four values are present.
                        If broj_duplih2 >= 3 Then


                            If InStr(1, zbir_ista_tačka2, ";") = 0 Then


                            Else

                                Dim stdn As String()

                                stdn = zbir_ista_tačka2.Split(";")

                                If UBound(stdn) = 3 Then

                                    'tu je problemčić zbog na primjer 184=184

                                    If CDbl(stdn(0)) = CDbl(stdn(1)) And CDbl(stdn(0)) = CDbl(stdn(2)) And CDbl(stdn(0)) = CDbl(stdn(3)) Then

                                        ' Four equal DNs give one cross.
                                        lista8DN.Add(stdn(0))


                                    Else


                                        Dim dn As New List(Of Double)

                                        dn.Clear()
                                        'pretpostavimo da je prvi veći od drugog
                                        Dim dn0 As String

                                        Dim dn1 As String

                                        'ovdje treba tražiti najveći
                                        dn1 = stdn(0)
                                        dn0 = stdn(1)


                                        If CDbl(stdn(0)) >= CDbl(stdn(1)) And CDbl(stdn(0)) >= CDbl(stdn(2)) And CDbl(stdn(0)) >= CDbl(stdn(3)) Then

                                            dn1 = stdn(0)
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(2)))
                                            dn.Add(CDbl(stdn(3)))

                                        End If
                                        If CDbl(stdn(1)) >= CDbl(stdn(0)) And CDbl(stdn(1)) >= CDbl(stdn(2)) And CDbl(stdn(1)) >= CDbl(stdn(3)) Then

                                            dn1 = stdn(1)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(2)))
                                            dn.Add(CDbl(stdn(3)))

                                        End If
                                        If CDbl(stdn(2)) >= CDbl(stdn(0)) And CDbl(stdn(2)) >= CDbl(stdn(1)) And CDbl(stdn(2)) >= CDbl(stdn(3)) Then

                                            dn1 = stdn(2)
                                            dn.Add(CDbl(stdn(0)))
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(3)))


                                        End If
                                        If CDbl(stdn(3)) >= CDbl(stdn(1)) And CDbl(stdn(3)) >= CDbl(stdn(2)) And CDbl(stdn(3)) >= CDbl(stdn(0)) Then

                                            dn1 = stdn(3)
                                            dn.Add(CDbl(stdn(1)))
                                            dn.Add(CDbl(stdn(2)))
                                            dn.Add(CDbl(stdn(0)))

                                        End If


                                        ' Cross recorded at the largest DN. Up to three reducer
                                        ' lookups follow.
                                        lista8DN.Add(dn1)

                                        Dim k As Integer

                                        For k = 0 To 2

                                            ' Ties with the largest DN add no reducer, and at most
                                            ' the first three items of dn are read.
                                            If dn.Item(k) = CDbl(dn1) Then Continue For
                                            dn0 = dn.Item(k)

                                            'iznalazenje redukcije i u nju upisivanje
                                            Dim finde_redukciju_base As Integer = 0

                                            Dim w As Integer
                                            For w = 0 To lista3DN.Count - 1

                                                If dn1 = lista3DN(w) And dn0 = lista4DN(w) Then

                                                    lista6DN.Add(dn1 + "/" + dn0)

                                                    finde_redukciju_base = 1

                                                End If

                                            Next


                                            If finde_redukciju_base = 0 Then

                                                If dn1 = "110" And dn0 = "20" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "25" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "32" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "40" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/40")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "110" And dn0 = "50" Then

                                                    lista6DN.Add("110/63")
                                                    lista6DN.Add("63/50")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "20" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "25" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "32" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "90" And dn0 = "40" Then

                                                    lista6DN.Add("90/50")
                                                    lista6DN.Add("50/40")

                                                    finde_redukciju_base = 1

                                                End If


                                                If dn1 = "75" And dn0 = "20" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/20")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "25" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/25")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "75" And dn0 = "32" Then

                                                    lista6DN.Add("75/40")
                                                    lista6DN.Add("40/32")

                                                    finde_redukciju_base = 1

                                                End If

                                                If dn1 = "63" And dn0 = "20" Then

                                                    lista6DN.Add("63/25")
                                                    lista6DN.Add("25/20")

                                                    finde_redukciju_base = 1

                                                End If


                                            End If

                                            If finde_redukciju_base = 0 Then

                                                lista6DN.Add(dn1 + "/" + dn0)

                                                finde_redukciju_base = 1

                                            End If

                                        Next

                                    End If

                                End If
                            End If
                        End If

                    End If

                End If

            Next

            ' Commit is reached only when every selected line had SolvoZa xdata. The early exit
            ' above disposes the transaction instead.
            acTrans3.Commit()

        End Using

        End If


        ' Nothing to show, e.g. after a cancelled selection or when no non-zero-length lines were
        ' picked, so no dialog opens.
        If lista5DN.Count = 0 And lista2DN.Count = 0 And lista7DN.Count = 0 And lista8DN.Count = 0 And lista6DN.Count = 0 Then
            Exit Sub

        End If

        ' The dialog's grid is filled completely before it is shown.
        Dim forma11 As Form11 = New Form11


        Dim brojac As Integer


        ' brojac counts the rows added across all five loops and is used as the index of the row
        ' just added, so rows are filled at 0, 1, 2, in creation order.
        brojac = 0
        Dim a1 As Integer
        Dim b1 As Integer
        Dim koji_row As Integer = 0
        ' Pipe rows: lengths of lines with the same DN are summed into one row. Example: DN 63
        ' lines of 5.00 and 2.50 give a single "CIJEV DN63" row showing 7.5.
        For a1 = 0 To lista5DN.Count - 1

            koji_row = 0
            ' Searches every existing row for the label, so a DN seen before adds to its row
            ' instead of creating another.
            For b1 = 0 To forma11.DataGridView1.RowCount - 1

                ' The cell value is an Object compared with a string, so the match is on the label
                ' text.
                If forma11.DataGridView1.Rows(b1).Cells(0).Value = "CIJEV DN" + lista10DN(a1) Then


                    'neka dva zbraja i taj li zbraja i upiše na prvo mjesto i to je tako

                    forma11.DataGridView1.Rows(b1).Cells(1).Value = forma11.DataGridView1.Rows(b1).Cells(1).Value + lista5DN(a1)

                    ' Marks that a row was found, so no new row is added for this item.
                    koji_row = 1
                End If

            Next


            ' First occurrence of this label: a new row with the item's own value.
            If koji_row = 0 Then
                forma11.DataGridView1.Rows.Add()
                forma11.DataGridView1.Rows(brojac).Cells(0).Value() = "CIJEV DN" + lista10DN(a1)
                forma11.DataGridView1.Rows(brojac).Cells(1).Value() = lista5DN(a1)

                brojac = brojac + 1
            End If

        Next

        Dim a2 As Integer
        Dim b2 As Integer
        ' LUK rows: each item in lista2DN adds 1 to the row of its DN.
        For a2 = 0 To lista2DN.Count - 1

            koji_row = 0
            For b2 = 0 To forma11.DataGridView1.RowCount - 1

                ' Labels from all five loops share one grid, and each prefix keeps categories
                ' apart even for the same DN.
                If forma11.DataGridView1.Rows(b2).Cells(0).Value = "LUK DN" + lista2DN(a2) Then


                    'neka dva zbraja i taj li zbraja i upiše na prvo mjesto i to je tako

                    forma11.DataGridView1.Rows(b2).Cells(1).Value = forma11.DataGridView1.Rows(b2).Cells(1).Value + 1

                    koji_row = 1
                End If

            Next


            If koji_row = 0 Then
                forma11.DataGridView1.Rows.Add()
                forma11.DataGridView1.Rows(brojac).Cells(0).Value() = "LUK DN" + lista2DN(a2)
                forma11.DataGridView1.Rows(brojac).Cells(1).Value() = 1

                brojac = brojac + 1
            End If

        Next

        Dim a3 As Integer
        Dim b3 As Integer
        ' T komad rows: one count per tee entry, including the entries added for free line ends.
        For a3 = 0 To lista7DN.Count - 1

            koji_row = 0
            For b3 = 0 To forma11.DataGridView1.RowCount - 1

                If forma11.DataGridView1.Rows(b3).Cells(0).Value = "T komad DN" + lista7DN(a3) Then


                    'neka dva zbraja i taj li zbraja i upiše na prvo mjesto i to je tako

                    forma11.DataGridView1.Rows(b3).Cells(1).Value = forma11.DataGridView1.Rows(b3).Cells(1).Value + 1

                    koji_row = 1
                End If

            Next


            If koji_row = 0 Then
                forma11.DataGridView1.Rows.Add()
                forma11.DataGridView1.Rows(brojac).Cells(0).Value() = "T komad DN" + lista7DN(a3)
                forma11.DataGridView1.Rows(brojac).Cells(1).Value() = 1

                brojac = brojac + 1
            End If

        Next

        Dim a4 As Integer
        Dim b4 As Integer
        ' X komad rows: one count per cross entry.
        For a4 = 0 To lista8DN.Count - 1

            koji_row = 0
            For b4 = 0 To forma11.DataGridView1.RowCount - 1

                If forma11.DataGridView1.Rows(b4).Cells(0).Value = "X komad DN" + lista8DN(a4) Then


                    'neka dva zbraja i taj li zbraja i upiše na prvo mjesto i to je tako

                    forma11.DataGridView1.Rows(b4).Cells(1).Value = forma11.DataGridView1.Rows(b4).Cells(1).Value + 1

                    koji_row = 1
                End If

            Next


            If koji_row = 0 Then
                forma11.DataGridView1.Rows.Add()
                forma11.DataGridView1.Rows(brojac).Cells(0).Value() = "X komad DN" + lista8DN(a4)
                forma11.DataGridView1.Rows(brojac).Cells(1).Value() = 1

                brojac = brojac + 1
            End If

        Next

        Dim a5 As Integer
        Dim b5 As Integer
        ' Reducer rows: one count per label. A chained junction such as 110 with 20 adds to three
        ' different rows.
        For a5 = 0 To lista6DN.Count - 1

            koji_row = 0
            For b5 = 0 To forma11.DataGridView1.RowCount - 1

                ' Labels carry both DNs, e.g. "Redukcija DN110/63".
                If forma11.DataGridView1.Rows(b5).Cells(0).Value = "Redukcija DN" + lista6DN(a5) Then


                    'neka dva zbraja i taj li zbraja i upiše na prvo mjesto i to je tako

                    forma11.DataGridView1.Rows(b5).Cells(1).Value = forma11.DataGridView1.Rows(b5).Cells(1).Value + 1

                    koji_row = 1
                End If

            Next


            If koji_row = 0 Then
                forma11.DataGridView1.Rows.Add()
                forma11.DataGridView1.Rows(brojac).Cells(0).Value() = "Redukcija DN" + lista6DN(a5)
                forma11.DataGridView1.Rows(brojac).Cells(1).Value() = 1

                brojac = brojac + 1
            End If

        Next

        ' Shows the table modally inside the CAD application, and the form is disposed once the
        ' user closes it.
        Bricscad.ApplicationServices.Application.ShowModalDialog(forma11)
        forma11.Dispose()

    End Sub

End Module
