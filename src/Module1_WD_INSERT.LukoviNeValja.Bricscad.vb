' Finds joints where two selected pipe lines meet end to end and calls Module1_WD.crtaj_luk for
' each such joint, passing the larger of the two pipe values. The user picks objects through an
' XData application-name filter. Inside one transaction, two passes then run over the selected
' Line entities. The first pass reads each line's "SolvoZa" XData and adapts its decimal
' separators to the current culture. It then records both ends of every non-zero-length line in a
' set of index-aligned lists. The second pass matches each line's start, then its end, against
' those entries by exact coordinates, and marks each matched entry consumed with ObjectId.Null, so
' a joint is handled by the first line in selection order that reaches it.
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports Teigha.GraphicsSystem

Imports System.Runtime.InteropServices

Imports Bricscad.Runtime

Partial Module Module1_WD_INSERT

    Sub otkrij_poziciju_luka_ne_valja()
        ' The lists filled in the first pass work as one table indexed in lockstep:
        ' pozicija_Point3d, pozicija_ObjectID, promjer_string, pozicija_Start_End_Point3d,
        ' pozicija_Start_End_string, visina_kutije_za_duljinu_double and
        ' visina_kutije_za_duljinu_string each get one entry per line end, so index ii names the
        ' same line end in all of them, and the second pass relies on that alignment.
        Dim pozicija_Point3d As New List(Of Point3d)()
        Dim pozicija_Start_End_Point3d As New List(Of Point3d)()
        ' Owner of each recorded end; the second pass overwrites an entry with ObjectId.Null once
        ' it is matched, and that is how consumed ends are skipped afterwards.
        Dim pozicija_ObjectID As New List(Of ObjectId)()
        Dim promjer_string As New List(Of String)
        Dim visina_string As New List(Of String)
        Dim radius_string As New List(Of String)
        ' End tag per entry: "S" for a line's start point and "P" for its end point.
        Dim pozicija_Start_End_string As New List(Of String)
        Dim max_date As String
        Dim promjer, visina_kutije As List(Of String)
        ' One length per entry, written twice per line so it stays aligned with the point list:
        ' the plan length for level lines, or the absolute height difference otherwise.
        Dim visina_kutije_za_duljinu_double As List(Of Double)
        Dim visina_kutije_za_duljinu_string As List(Of String)
        Dim radius1 As List(Of String)

        promjer = New List(Of String)()

        radius1 = New List(Of String)()

        visina_kutije = New List(Of String)()
        visina_kutije_za_duljinu_string = New List(Of String)()
        visina_kutije_za_duljinu_double = New List(Of Double)()


        ' Pairs are added in lockstep, so index k of radius1 and index k of visina_kutije form one
        ' pair; there are 23 pairs, and in each one the second value is smaller than the first.
        radius1.Add("25") : visina_kutije.Add("20")
        radius1.Add("32") : visina_kutije.Add("20")
        radius1.Add("32") : visina_kutije.Add("25")
        radius1.Add("40") : visina_kutije.Add("20")
        radius1.Add("40") : visina_kutije.Add("25")
        radius1.Add("40") : visina_kutije.Add("32")
        radius1.Add("50") : visina_kutije.Add("20")
        radius1.Add("50") : visina_kutije.Add("25")
        radius1.Add("50") : visina_kutije.Add("32")
        radius1.Add("50") : visina_kutije.Add("40")
        radius1.Add("63") : visina_kutije.Add("25")
        radius1.Add("63") : visina_kutije.Add("32")
        radius1.Add("63") : visina_kutije.Add("40")
        radius1.Add("63") : visina_kutije.Add("50")
        radius1.Add("75") : visina_kutije.Add("40")
        radius1.Add("75") : visina_kutije.Add("50")
        radius1.Add("75") : visina_kutije.Add("63")
        radius1.Add("90") : visina_kutije.Add("50")
        radius1.Add("90") : visina_kutije.Add("63")
        radius1.Add("90") : visina_kutije.Add("75")
        radius1.Add("110") : visina_kutije.Add("63")
        radius1.Add("110") : visina_kutije.Add("75")
        radius1.Add("110") : visina_kutije.Add("90")
        'radijus tabela


        max_date = Module1_WD.Timedate()


        ' Works on the drawing that is active now; the selection prompt and the transaction below
        ' both use this document and its database.
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim pt As New PromptPointOptions("")


        ' The first entry names "SolvoZa" on its own, and the <OR ... OR> group after it holds
        ' only "SolvoZa_CIJEV"; the editor applies the whole array as one filter, so only entities
        ' whose XData application names satisfy it can be picked.
        Dim Filtar_objekta(3) As TypedValue
        Filtar_objekta(0) = New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa")
        Filtar_objekta(1) = New TypedValue(CInt(DxfCode.Operator), "<OR")
        Filtar_objekta(2) = New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_CIJEV")
        Filtar_objekta(3) = New TypedValue(CInt(DxfCode.Operator), "OR>")

        Dim Odabrani_filtar As New SelectionFilter(Filtar_objekta)
        ' Prompts the user to pick objects; any status other than OK, such as a cancelled prompt,
        ' skips both passes, and no bend is drawn.
        Dim aResult As PromptSelectionResult = doc.Editor.GetSelection(Odabrani_filtar)


        If aResult.Status = PromptStatus.OK Then

            Dim idss As New ObjectIdCollection
            ' The ids keep the order of the selection set, and both passes walk them in that
            ' order; that order decides which line handles a shared joint.
            idss = New ObjectIdCollection(aResult.Value.GetObjectIds())

            ' One transaction spans both passes, so the end table from the first pass and every
            ' bend call in the second run before a single Commit.
            Dim tr As Transaction = db.TransactionManager.StartTransaction()
            Using tr
                Dim btl As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btrl As BlockTableRecord = CType(tr.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                ' First pass: collect both ends of each selected non-zero-length line that has
                ' "SolvoZa" XData; entities that are not lines are passed over.
                For Each id In idss
                    Dim perelement = CType(tr.GetObject(id, OpenMode.ForWrite), Entity)
                    If TypeOf perelement Is Line Then
                        Dim aa1 As Line = CType(perelement, Line)
                        Dim rbb As ResultBuffer = _
                               aa1.GetXDataForApplication("SolvoZa")
                        ' A selected line without "SolvoZa" XData ends the whole command here,
                        ' during the first pass. No bend is drawn for any line and the Commit
                        ' below is not reached.
                        If rbb Is Nothing Then
                            tr.Dispose()
                            Return
                        Else
                            ' The "0" defaults stay for any position the XData does not reach, so
                            ' a short buffer still yields sixteen strings; values past position 15
                            ' are ignored.
                            Dim pozicija_luka As String = "0"

                            Dim promjer_luka As String = "0"
                            Dim radius_luka As String = "0"
                            Dim Gas_Moc_luka As String = "0"
                            Dim Gas_Temp_luka As String = "0"
                            Dim Gas_neisp_luka As String = "0"
                            Dim Gas_dubina_luka As String = "0"
                            Dim Pozicija_X_luka As String = "0"
                            Dim Pozicija_Y_luka As String = "0"
                            Dim Pozicija_Z_luka As String = "0"
                            Dim Gas_duzina_bloka_luka As String = "0"
                            Dim Gas_zakretanje_luka As String = "0"
                            Dim Tocka_u_tlocrtu_luka As String = "0"
                            Dim Tocka_u_visini_luka As String = "0"
                            Dim Visina_ukopa_luka As String = "0"
                            Dim Visina_ispunjenja_luka As String = "0"
                            Dim ii As Integer = 0

                            ' Values are taken strictly by their position in the buffer; ii counts
                            ' every TypedValue, so a missing or extra entry early in the buffer
                            ' shifts all later fields.
                            For Each xMember As TypedValue In rbb

                                If ii = 0 Then
                                    pozicija_luka = xMember.Value.ToString()
                                End If

                                If ii = 1 Then
                                    promjer_luka = xMember.Value.ToString()
                                End If

                                If ii = 2 Then
                                    radius_luka = xMember.Value.ToString()
                                End If

                                If ii = 3 Then
                                    Gas_Moc_luka = xMember.Value.ToString()
                                End If
                                If ii = 4 Then
                                    Gas_Temp_luka = xMember.Value.ToString()
                                End If
                                If ii = 5 Then
                                    Gas_neisp_luka = xMember.Value.ToString()
                                End If
                                If ii = 6 Then
                                    Gas_dubina_luka = xMember.Value.ToString()
                                End If
                                If ii = 7 Then
                                    Pozicija_X_luka = xMember.Value.ToString()
                                End If
                                If ii = 8 Then
                                    Pozicija_Y_luka = xMember.Value.ToString()
                                End If
                                If ii = 9 Then
                                    Pozicija_Z_luka = xMember.Value.ToString()
                                End If
                                If ii = 10 Then
                                    Gas_duzina_bloka_luka = xMember.Value.ToString()
                                End If
                                If ii = 11 Then
                                    Gas_zakretanje_luka = xMember.Value.ToString()
                                End If

                                If ii = 12 Then
                                    Tocka_u_tlocrtu_luka = xMember.Value.ToString()
                                End If
                                If ii = 13 Then
                                    Tocka_u_visini_luka = xMember.Value.ToString()
                                End If
                                If ii = 14 Then
                                    Visina_ukopa_luka = xMember.Value.ToString()
                                End If
                                If ii = 15 Then
                                    Visina_ispunjenja_luka = xMember.Value.ToString()
                                End If

                                ii = ii + 1
                            Next xMember


                            ' 0.6 converted with the current culture gives "0.6" or "0,6", so its
                            ' second character shows which decimal separator the culture uses.
                            Dim test_faktor_zaokruziavnja_decimalnog As Double = 0.6

                            ' Under a culture that uses a point, "12,5" becomes "12.5"; the CDbl
                            ' calls in the second pass then parse these strings under that same
                            ' culture.
                            If Mid(test_faktor_zaokruziavnja_decimalnog.ToString, 2, 1) = "." Then
                                pozicija_luka = pozicija_luka.Replace(",", ".")
                                promjer_luka = promjer_luka.Replace(",", ".")
                                radius_luka = radius_luka.Replace(",", ".")
                                Gas_Moc_luka = Gas_Moc_luka.Replace(",", ".")
                                Gas_Temp_luka = Gas_Temp_luka.Replace(",", ".")
                                Gas_neisp_luka = Gas_neisp_luka.Replace(",", ".")
                                Gas_dubina_luka = Gas_dubina_luka.Replace(",", ".")
                                Pozicija_X_luka = Pozicija_X_luka.Replace(",", ".")
                                Pozicija_Y_luka = Pozicija_Y_luka.Replace(",", ".")
                                Pozicija_Z_luka = Pozicija_Z_luka.Replace(",", ".")
                                Gas_duzina_bloka_luka = Gas_duzina_bloka_luka.Replace(",", ".")
                                Gas_zakretanje_luka = Gas_zakretanje_luka.Replace(",", ".")
                                Tocka_u_tlocrtu_luka = Tocka_u_tlocrtu_luka.Replace(",", ".")
                                Tocka_u_visini_luka = Tocka_u_visini_luka.Replace(",", ".")
                                Visina_ukopa_luka = Visina_ukopa_luka.Replace(",", ".")
                                Visina_ispunjenja_luka = Visina_ispunjenja_luka.Replace(",", ".")
                            End If


                            ' Under a culture that uses a comma, "12.5" becomes "12,5". Both tests
                            ' read the same character, so at most one block runs, and any other
                            ' separator leaves the strings as read.
                            If Mid(test_faktor_zaokruziavnja_decimalnog.ToString, 2, 1) = "," Then
                                pozicija_luka = pozicija_luka.Replace(".", ",")
                                promjer_luka = promjer_luka.Replace(".", ",")
                                radius_luka = radius_luka.Replace(".", ",")
                                Gas_Moc_luka = Gas_Moc_luka.Replace(".", ",")
                                Gas_Temp_luka = Gas_Temp_luka.Replace(".", ",")
                                Gas_neisp_luka = Gas_neisp_luka.Replace(".", ",")
                                Gas_dubina_luka = Gas_dubina_luka.Replace(".", ",")
                                Pozicija_X_luka = Pozicija_X_luka.Replace(".", ",")
                                Pozicija_Y_luka = Pozicija_Y_luka.Replace(".", ",")
                                Pozicija_Z_luka = Pozicija_Z_luka.Replace(".", ",")
                                Gas_duzina_bloka_luka = Gas_duzina_bloka_luka.Replace(".", ",")
                                Gas_zakretanje_luka = Gas_zakretanje_luka.Replace(".", ",")
                                Tocka_u_tlocrtu_luka = Tocka_u_tlocrtu_luka.Replace(".", ",")
                                Tocka_u_visini_luka = Tocka_u_visini_luka.Replace(".", ",")
                                Visina_ukopa_luka = Visina_ukopa_luka.Replace(".", ",")
                                Visina_ispunjenja_luka = Visina_ispunjenja_luka.Replace(".", ",")
                            End If


                            ' Zero-length lines (start equal to end in all three coordinates,
                            ' compared exactly) get no entries; the second pass skips them by the
                            ' same test.
                            If (aa1.StartPoint.X = aa1.EndPoint.X) And (aa1.StartPoint.Y = aa1.EndPoint.Y) And (aa1.StartPoint.Z = aa1.EndPoint.Z) Then

                            Else

                                ' Each line adds two entries, start then end, so the start of the
                                ' k-th recorded line sits at index 2k and its end at 2k+1.
                                pozicija_Point3d.Add(aa1.StartPoint)
                                pozicija_ObjectID.Add(aa1.ObjectId)
                                ' The value carried for a joint is the one read from position 4 of
                                ' the XData, stored unchanged for both ends.
                                promjer_string.Add(Gas_Temp_luka)

                                ' Direction vector held as a Point3d: start minus end, the same
                                ' for both entries. For a line from (0,0,0) to (3,4,0) it is
                                ' (-3,-4,0).
                                pozicija_Start_End_Point3d.Add(New Point3d(aa1.StartPoint.X - aa1.EndPoint.X, _
                                                                            aa1.StartPoint.Y - aa1.EndPoint.Y, _
                                                                            aa1.StartPoint.Z - aa1.EndPoint.Z))

                                pozicija_Start_End_string.Add("S")


                                ' The end entry, tagged "P" below, shares the ObjectId, value and
                                ' direction of the start entry.
                                pozicija_Point3d.Add(aa1.EndPoint)
                                pozicija_ObjectID.Add(aa1.ObjectId)
                                promjer_string.Add(Gas_Temp_luka)

                                pozicija_Start_End_Point3d.Add(New Point3d(aa1.StartPoint.X - aa1.EndPoint.X, _
                                                                            aa1.StartPoint.Y - aa1.EndPoint.Y, _
                                                                            aa1.StartPoint.Z - aa1.EndPoint.Z))

                                pozicija_Start_End_string.Add("P")


                                ' Z values are compared after rounding to one decimal, so a line
                                ' from (0,0,0) to (3,4,0.04) counts as level (both round to 0.0),
                                ' and its small rise is left out of the length.
                                If Math.Round(aa1.StartPoint.Z, 1) = Math.Round(aa1.EndPoint.Z, 1) Then


                                    Dim ohhhtest As Double

                                    Dim ohhhtest1 As Double
                                    Dim ohhhtest11 As Double
                                    Dim ohhhtest1111 As Double


                                    ohhhtest1 = (aa1.StartPoint.X - aa1.EndPoint.X) ^ 2
                                    ohhhtest11 = (aa1.StartPoint.Y - aa1.EndPoint.Y) ^ 2
                                    ' Plan length from X and Y only: for (0,0,0) to (3,4,0) it is
                                    ' sqrt(9 + 16) = 5, then rounded to two decimals.
                                    ohhhtest1111 = Math.Sqrt(ohhhtest1 + ohhhtest11)


                                    ohhhtest = Math.Round(ohhhtest1111, 2)

                                    ' Added once for the start entry and once for the end entry,
                                    ' so this list keeps pace with pozicija_Point3d.
                                    visina_kutije_za_duljinu_double.Add(ohhhtest)
                                    visina_kutije_za_duljinu_string.Add(Gas_Temp_luka)


                                    visina_kutije_za_duljinu_double.Add(ohhhtest)
                                    visina_kutije_za_duljinu_string.Add(Gas_Temp_luka)

                                Else

                                    Dim ohhhtest2 As Double
                                    Dim ohhhtest22 As Double

                                    ' A line that is not level records only its height difference,
                                    ' made positive: from Z 0 to Z -2.5 gives 2.5, whatever the
                                    ' plan offset.
                                    ohhhtest2 = aa1.StartPoint.Z - aa1.EndPoint.Z
                                    If ohhhtest2 < 0 Then ohhhtest2 = ohhhtest2 * (-1)

                                    ohhhtest22 = Math.Round(ohhhtest2, 2)

                                    ' Again added twice so both ends of the line share one length
                                    ' and the index alignment holds.
                                    visina_kutije_za_duljinu_double.Add(ohhhtest22)
                                    visina_kutije_za_duljinu_string.Add(Gas_Temp_luka)

                                    visina_kutije_za_duljinu_double.Add(ohhhtest22)
                                    visina_kutije_za_duljinu_string.Add(Gas_Temp_luka)


                                End If

                            End If
                        End If

                    End If
                Next

                ' Second pass: for each line, scan the end table first for entries at its start
                ' point and then for entries at its end point, consuming whatever matches.
                For Each id In idss

                    Dim luk1, luk2 As String
                    luk1 = ""
                    luk2 = ""
                    ' These counters count only matching entries owned by other lines; the line's
                    ' own entry is collected into luk1 or luk2 but not counted.
                    Dim brojac_luka As Integer = 0
                    Dim brojac_luka_E As Integer = 0
                    Dim pocetna_tocka_luka As Point3d = New Point3d(0, 0, 0)
                    Dim zavrsna_tocka_luka As Point3d = New Point3d(0, 0, 0)

                    ' Placeholders reset for every line; they only reach crtaj_luk after a scan
                    ' has overwritten them with matched entry data.
                    Dim pocetna_tocka_luka_X As Point3d = New Point3d(0, 0, 1)
                    Dim pocetna_tocka_luka_Y As Point3d = New Point3d(0, 0, 1)
                    Dim zadnja_tocka_luka_X As Point3d = New Point3d(0, 0, 1)
                    Dim zadnja_tocka_luka_Y As Point3d = New Point3d(0, 0, 1)

                    Dim pocetna_tocka_luka_pozicija As Double = 1
                    Dim zadnja_tocka_luka_pozicija As Double = 1
                    Dim pocetna_tocka_luka_imaginarni As Double = 1
                    Dim zadnja_tocka_luka_imaginarni As Double = 1

                    Dim pocetna_tocka_luka_pozicija_S_E As String = "S"
                    Dim zavrsna_tocka_luka_pozicija_S_E As String = "S"

                    Dim pocetna_tocka_luka_pozicija_S_E_X As String = "S"
                    Dim pocetna_tocka_luka_pozicija_S_E_Y As String = "S"


                    Dim perelement1 = CType(tr.GetObject(id, OpenMode.ForWrite), Entity)
                    If TypeOf perelement1 Is Line Then
                        Dim aa11 As Line = CType(perelement1, Line)

                        ' Zero-length lines have no entries in the table, so they are skipped here
                        ' by the same exact test as in the first pass.
                        If (aa11.StartPoint.X = aa11.EndPoint.X) And (aa11.StartPoint.Y = aa11.EndPoint.Y) And (aa11.StartPoint.Z = aa11.EndPoint.Z) Then

                        Else


                            ' Start scan: an entry whose point equals this line's start exactly is
                            ' either the line's own start entry or another line's end meeting it
                            ' there.
                            For ii As Integer = 0 To pozicija_ObjectID.Count - 1
                                ' The own entry matches only while it is still unconsumed, because
                                ' a consumed entry holds ObjectId.Null and fails this comparison.
                                If pozicija_ObjectID(ii) = aa11.ObjectId Then
                                    If aa11.StartPoint.X = pozicija_Point3d(ii).X Then
                                        If aa11.StartPoint.Y = pozicija_Point3d(ii).Y Then
                                            If aa11.StartPoint.Z = pozicija_Point3d(ii).Z Then

                                                ' Consuming the own entry means no later line can
                                                ' pair with this start again.
                                                pozicija_ObjectID(ii) = ObjectId.Null

                                                ' In Visual Basic an empty string compares equal to
                                                ' Nothing, so the first value starts the list and
                                                ' each later one is appended after ";".
                                                If luk1 = Nothing Then
                                                    luk1 = promjer_string(ii)
                                                Else
                                                    luk1 = luk1 + ";" + promjer_string(ii)
                                                End If

                                                ' Own entry data: joint point, this line's
                                                ' direction, tag "S" and this line's recorded
                                                ' length; a match from another line that comes later
                                                ' in the list overwrites these.
                                                pocetna_tocka_luka = pozicija_Point3d(ii)
                                                pocetna_tocka_luka_X = pozicija_Start_End_Point3d(ii)
                                                pocetna_tocka_luka_Y = New Point3d(aa11.StartPoint.X - aa11.EndPoint.X, _
                                                                                   aa11.StartPoint.Y - aa11.EndPoint.Y, _
                                                                                   aa11.StartPoint.Z - aa11.EndPoint.Z)

                                                pocetna_tocka_luka_pozicija_S_E_X = pozicija_Start_End_string(ii)

                                                pocetna_tocka_luka_pozicija_S_E = "S"


                                                pocetna_tocka_luka_pozicija = visina_kutije_za_duljinu_double(ii)


                                                ' This line's own length, computed by the same rule
                                                ' as in the first pass, so for the own entry it
                                                ' equals pocetna_tocka_luka_pozicija.
                                                If Math.Round(aa11.StartPoint.Z, 1) = Math.Round(aa11.EndPoint.Z, 1) Then
                                                    Dim fgdfgdfgg As Double
                                                    Dim fgdfgdfgg1 As Double
                                                    Dim fgdfgdfgg11 As Double
                                                    Dim fgdfgdfgg1111 As Double

                                                    fgdfgdfgg1 = (aa11.StartPoint.X - aa11.EndPoint.X) ^ 2
                                                    fgdfgdfgg11 = (aa11.StartPoint.Y - aa11.EndPoint.Y) ^ 2
                                                    fgdfgdfgg1111 = Math.Sqrt(fgdfgdfgg1 + fgdfgdfgg11)

                                                    fgdfgdfgg = Math.Round(fgdfgdfgg1111, 2)

                                                    pocetna_tocka_luka_imaginarni = fgdfgdfgg
                                                Else
                                                    Dim fgdfgdfgg As Double
                                                    Dim fgdfgdfgg1 As Double

                                                    fgdfgdfgg = aa11.StartPoint.Z - aa11.EndPoint.Z
                                                    If fgdfgdfgg < 0 Then fgdfgdfgg = fgdfgdfgg * (-1)
                                                    fgdfgdfgg1 = Math.Round(fgdfgdfgg, 2)

                                                    pocetna_tocka_luka_imaginarni = fgdfgdfgg1
                                                End If

                                            End If
                                        End If
                                    End If
                                Else
                                    ' Another line's end at this start: only unconsumed entries
                                    ' count, so a joint already handled by a line earlier in
                                    ' selection order is not found again.
                                    If pozicija_ObjectID(ii) <> ObjectId.Null Then
                                        If aa11.StartPoint.X = pozicija_Point3d(ii).X Then
                                            If aa11.StartPoint.Y = pozicija_Point3d(ii).Y Then
                                                If aa11.StartPoint.Z = pozicija_Point3d(ii).Z Then

                                                    ' Each such end raises the counter; two other lines
                                                    ' at the same point give 2, and no bend is drawn for
                                                    ' this start.
                                                    brojac_luka = brojac_luka + 1

                                                    If luk1 = Nothing Then
                                                        luk1 = promjer_string(ii)
                                                    Else
                                                        luk1 = luk1 + ";" + promjer_string(ii)
                                                    End If

                                                    ' Consumed even when no bend follows, so a junction
                                                    ' of three or more lines is also skipped by every
                                                    ' later line that touches it.
                                                    pozicija_ObjectID(ii) = ObjectId.Null

                                                    ' The other line's direction, tag and length replace
                                                    ' the own values. A line earlier in selection order
                                                    ' would already have consumed these entries, so the
                                                    ' other line's entries lie later in the lists and
                                                    ' its values are the ones left when the scan ends.
                                                    pocetna_tocka_luka = pozicija_Point3d(ii)
                                                    pocetna_tocka_luka_X = pozicija_Start_End_Point3d(ii)
                                                    ' This line's direction (start minus end), kept
                                                    ' separate from the other line's direction held in
                                                    ' pocetna_tocka_luka_X.
                                                    pocetna_tocka_luka_Y = New Point3d(aa11.StartPoint.X - aa11.EndPoint.X, _
                                                                                       aa11.StartPoint.Y - aa11.EndPoint.Y, _
                                                                                       aa11.StartPoint.Z - aa11.EndPoint.Z)

                                                    pocetna_tocka_luka_pozicija_S_E_X = pozicija_Start_End_string(ii)

                                                    pocetna_tocka_luka_pozicija_S_E = "S"

                                                    pocetna_tocka_luka_pozicija = visina_kutije_za_duljinu_double(ii)

                                                    If Math.Round(aa11.StartPoint.Z, 1) = Math.Round(aa11.EndPoint.Z, 1) Then


                                                        Dim fgdfgdfgg As Double
                                                        Dim fgdfgdfgg1 As Double
                                                        Dim fgdfgdfgg11 As Double
                                                        Dim fgdfgdfgg1111 As Double

                                                        fgdfgdfgg1 = (aa11.StartPoint.X - aa11.EndPoint.X) ^ 2
                                                        fgdfgdfgg11 = (aa11.StartPoint.Y - aa11.EndPoint.Y) ^ 2
                                                        fgdfgdfgg1111 = Math.Sqrt(fgdfgdfgg1 + fgdfgdfgg11)

                                                        fgdfgdfgg = Math.Round(fgdfgdfgg1111, 2)

                                                        pocetna_tocka_luka_imaginarni = fgdfgdfgg
                                                    Else
                                                        Dim fgdfgdfgg As Double
                                                        Dim fgdfgdfgg1 As Double

                                                        fgdfgdfgg = aa11.StartPoint.Z - aa11.EndPoint.Z
                                                        If fgdfgdfgg < 0 Then fgdfgdfgg = fgdfgdfgg * (-1)
                                                        fgdfgdfgg1 = Math.Round(fgdfgdfgg, 2)

                                                        pocetna_tocka_luka_imaginarni = fgdfgdfgg1
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next ii


                            ' A bend at the start is drawn only when exactly one other line meets
                            ' it.
                            If brojac_luka = 1 Then
                                ' With no ";" in luk1 there is only one value and no pair to
                                ' compare, so nothing is drawn.
                                If (InStr(1, luk1, ";", CompareMethod.Binary)) = 0 Then

                                Else
                                    Dim Arr1 As String()
                                    Arr1 = (luk1).Split(";"c)

                                    ' UBound 1 means exactly two values, indices 0 and 1: this
                                    ' line's own value and the other line's.
                                    If UBound(Arr1) = 1 Then

                                        ' CDbl reads the strings in the current culture, which is
                                        ' why the separators were adapted in the first pass; a
                                        ' value that cannot be converted throws here and leaves
                                        ' the Using block without reaching Commit.
                                        If CDbl(Arr1(0)) = CDbl(Arr1(1)) Then

                                            ' The arguments are the value, the joint point, the
                                            ' other line's direction, this line's direction, the
                                            ' other entry's tag, "S" for this line's start, the
                                            ' other line's length and this line's length, with "X"
                                            ' marking the start case.
                                            Module1_WD.crtaj_luk(Arr1(0), pocetna_tocka_luka, pocetna_tocka_luka_X, pocetna_tocka_luka_Y, _
                                                                pocetna_tocka_luka_pozicija_S_E_X, pocetna_tocka_luka_pozicija_S_E, pocetna_tocka_luka_pozicija, _
                                                                pocetna_tocka_luka_imaginarni, "X")
                                        Else


                                            Dim manji, veci As String

                                            veci = Arr1(0)
                                            manji = Arr1(1)

                                            ' The larger value is passed on: for "63" and "50",
                                            ' CDbl gives 63 > 50, so "63" is used; equal values
                                            ' were handled above.
                                            If CDbl(Arr1(0)) > CDbl(Arr1(1)) Then
                                                veci = Arr1(0)
                                                manji = Arr1(1)
                                            Else
                                                veci = Arr1(1)
                                                manji = Arr1(0)
                                            End If

                                            Module1_WD.crtaj_luk(veci, pocetna_tocka_luka, pocetna_tocka_luka_X, pocetna_tocka_luka_Y, _
                                                                pocetna_tocka_luka_pozicija_S_E_X, pocetna_tocka_luka_pozicija_S_E, pocetna_tocka_luka_pozicija, _
                                                                pocetna_tocka_luka_imaginarni, "X")


                                        End If

                                    End If

                                End If

                            End If


                            ' The end scan mirrors the start scan, using luk2, brojac_luka_E and
                            ' "E"; entries consumed by the start scan stay consumed and are not
                            ' matched again.
                            For ii As Integer = 0 To pozicija_ObjectID.Count - 1
                                If pozicija_ObjectID(ii) = aa11.ObjectId Then
                                    If aa11.EndPoint.X = pozicija_Point3d(ii).X Then
                                        If aa11.EndPoint.Y = pozicija_Point3d(ii).Y Then
                                            If aa11.EndPoint.Z = pozicija_Point3d(ii).Z Then

                                                pozicija_ObjectID(ii) = ObjectId.Null

                                                If luk2 = Nothing Then
                                                    luk2 = promjer_string(ii)
                                                Else
                                                    luk2 = luk2 + ";" + promjer_string(ii)
                                                End If

                                                ' Joint data for this line's end point, overwritten
                                                ' by another line's entry later in the list just as
                                                ' in the start scan.
                                                zavrsna_tocka_luka = pozicija_Point3d(ii)

                                                zadnja_tocka_luka_X = pozicija_Start_End_Point3d(ii)
                                                ' This line's direction, start minus end, the same
                                                ' vector the start scan would build.
                                                zadnja_tocka_luka_Y = New Point3d(aa11.StartPoint.X - aa11.EndPoint.X, _
                                                                                  aa11.StartPoint.Y - aa11.EndPoint.Y, _
                                                                                  aa11.StartPoint.Z - aa11.EndPoint.Z)
                                                pocetna_tocka_luka_pozicija_S_E_Y = pozicija_Start_End_string(ii)

                                                ' "E" marks that the joint lies at this line's end
                                                ' point.
                                                zavrsna_tocka_luka_pozicija_S_E = "E"

                                                zadnja_tocka_luka_pozicija = visina_kutije_za_duljinu_double(ii)


                                                ' This line's length by the first-pass rule, passed
                                                ' as the last numeric argument for the end case.
                                                If Math.Round(aa11.StartPoint.Z, 1) = Math.Round(aa11.EndPoint.Z, 1) Then
                                                    Dim fgdfgdfgg As Double
                                                    Dim fgdfgdfgg1 As Double
                                                    Dim fgdfgdfgg11 As Double
                                                    Dim fgdfgdfgg1111 As Double

                                                    fgdfgdfgg1 = (aa11.StartPoint.X - aa11.EndPoint.X) ^ 2
                                                    fgdfgdfgg11 = (aa11.StartPoint.Y - aa11.EndPoint.Y) ^ 2
                                                    fgdfgdfgg1111 = Math.Sqrt(fgdfgdfgg1 + fgdfgdfgg11)

                                                    fgdfgdfgg = Math.Round(fgdfgdfgg1111, 2)

                                                    zadnja_tocka_luka_imaginarni = fgdfgdfgg
                                                Else
                                                    Dim fgdfgdfgg As Double
                                                    Dim fgdfgdfgg1 As Double

                                                    fgdfgdfgg = aa11.StartPoint.Z - aa11.EndPoint.Z
                                                    If fgdfgdfgg < 0 Then fgdfgdfgg = fgdfgdfgg * (-1)
                                                    fgdfgdfgg1 = Math.Round(fgdfgdfgg, 2)

                                                    zadnja_tocka_luka_imaginarni = fgdfgdfgg1
                                                End If


                                            End If
                                        End If
                                    End If
                                Else
                                    ' Only an unconsumed entry of another line can match this end,
                                    ' so joints already handled by earlier lines or by the start
                                    ' scan are skipped.
                                    If pozicija_ObjectID(ii) <> ObjectId.Null Then

                                        If aa11.EndPoint.X = pozicija_Point3d(ii).X Then
                                            If aa11.EndPoint.Y = pozicija_Point3d(ii).Y Then
                                                If aa11.EndPoint.Z = pozicija_Point3d(ii).Z Then

                                                    ' Counts other lines' ends at this point; a value
                                                    ' other than 1 means no bend for this end.
                                                    brojac_luka_E = brojac_luka_E + 1

                                                    If luk2 = Nothing Then
                                                        luk2 = promjer_string(ii)
                                                    Else
                                                        luk2 = luk2 + ";" + promjer_string(ii)
                                                    End If

                                                    ' Consumed whether or not a bend follows, keeping
                                                    ' later lines from pairing with this joint.
                                                    pozicija_ObjectID(ii) = ObjectId.Null

                                                    zavrsna_tocka_luka = pozicija_Point3d(ii)

                                                    zadnja_tocka_luka_X = pozicija_Start_End_Point3d(ii)
                                                    zadnja_tocka_luka_Y = New Point3d(aa11.StartPoint.X - aa11.EndPoint.X, _
                                                                                      aa11.StartPoint.Y - aa11.EndPoint.Y, _
                                                                                      aa11.StartPoint.Z - aa11.EndPoint.Z)
                                                    pocetna_tocka_luka_pozicija_S_E_Y = pozicija_Start_End_string(ii)

                                                    zavrsna_tocka_luka_pozicija_S_E = "E"

                                                    zadnja_tocka_luka_pozicija = visina_kutije_za_duljinu_double(ii)


                                                    If Math.Round(aa11.StartPoint.Z, 1) = Math.Round(aa11.EndPoint.Z, 1) Then
                                                        Dim fgdfgdfgg As Double
                                                        Dim fgdfgdfgg1 As Double
                                                        Dim fgdfgdfgg11 As Double
                                                        Dim fgdfgdfgg1111 As Double

                                                        fgdfgdfgg1 = (aa11.StartPoint.X - aa11.EndPoint.X) ^ 2
                                                        fgdfgdfgg11 = (aa11.StartPoint.Y - aa11.EndPoint.Y) ^ 2
                                                        fgdfgdfgg1111 = Math.Sqrt(fgdfgdfgg1 + fgdfgdfgg11)

                                                        fgdfgdfgg = Math.Round(fgdfgdfgg1111, 2)

                                                        zadnja_tocka_luka_imaginarni = fgdfgdfgg
                                                    Else
                                                        Dim fgdfgdfgg As Double
                                                        Dim fgdfgdfgg1 As Double

                                                        fgdfgdfgg = aa11.StartPoint.Z - aa11.EndPoint.Z
                                                        If fgdfgdfgg < 0 Then fgdfgdfgg = fgdfgdfgg * (-1)
                                                        fgdfgdfgg1 = Math.Round(fgdfgdfgg, 2)

                                                        zadnja_tocka_luka_imaginarni = fgdfgdfgg1
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next ii

                            ' Same rule as for the start: exactly one other line at the end point
                            ' and exactly two collected values, with the larger one passed on.
                            If brojac_luka_E = 1 Then
                                If (InStr(1, luk2, ";", CompareMethod.Binary)) = 0 Then

                                Else
                                    Dim Arr1 As String()
                                    Arr1 = (luk2).Split(";"c)

                                    If UBound(Arr1) = 1 Then

                                        If CDbl(Arr1(0)) = CDbl(Arr1(1)) Then

                                            ' "Y" marks the end case; the end-point data is passed
                                            ' in the same order as the start-point data.
                                            Module1_WD.crtaj_luk(Arr1(0), zavrsna_tocka_luka, zadnja_tocka_luka_X, zadnja_tocka_luka_Y, _
                                                                pocetna_tocka_luka_pozicija_S_E_Y, zavrsna_tocka_luka_pozicija_S_E, zadnja_tocka_luka_pozicija, _
                                                                zadnja_tocka_luka_imaginarni, "Y")

                                        Else

                                            Dim manji, veci As String

                                            veci = Arr1(0)
                                            manji = Arr1(1)

                                            ' For "40" and "50", CDbl gives 40 < 50, so the Else
                                            ' branch picks "50".
                                            If CDbl(Arr1(0)) > CDbl(Arr1(1)) Then
                                                veci = Arr1(0)
                                                manji = Arr1(1)
                                            Else
                                                veci = Arr1(1)
                                                manji = Arr1(0)
                                            End If

                                            ' The larger of the two values goes on with the
                                            ' end-point data.
                                            Module1_WD.crtaj_luk(veci, zavrsna_tocka_luka, zadnja_tocka_luka_X, zadnja_tocka_luka_Y, _
                                                                pocetna_tocka_luka_pozicija_S_E_Y, zavrsna_tocka_luka_pozicija_S_E, zadnja_tocka_luka_pozicija, _
                                                                zadnja_tocka_luka_imaginarni, "Y")

                                        End If

                                    End If

                                End If

                            End If


                        End If
                    End If

                Next
                ' Reached only when every selected line carried "SolvoZa" XData.
                tr.Commit()
            End Using
        End If

    End Sub

End Module
