Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.LayerManager
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Environment
Imports SolvoZa.myFunkcije
Imports SolvoZa.MathUtils
Imports Autodesk.AutoCAD.Colors

Partial Module Module1_WD

    ''' <summary>
    ''' Reads the SolvoZa xdata of the selected fixture blocks and builds two flow sums, each with a
    ''' list of fixture types and flows. Then, for each pipe type checked on the palette, it
    ''' computes a diameter, picks a standard size and calls a label routine.
    ''' </summary>
    Public Sub proracun_()
        ' Every field starts as "0". For prikljucakt this means the per-type default flow applies.
        Dim izmena As String = "0"
        Dim prostorija As String = "0"
        Dim sifra As String = "0"
        Dim vrsta As String = "0"
        Dim naziv As String = "0"
        Dim cena As String = "0"
        Dim proizvodjac As String = "0"
        Dim artikal As String = "0"
        Dim protok As String = "0"
        Dim prikljucakt As String = "0"
        Dim prikljucakh As String = "0"
        Dim prikljucakc As String = "0"
        Dim grupa As String = "0"
        Dim namena As String = "0"
        Dim kanalizacija As String = "0"


        Dim suma_protoka_toplavoda As Double = 0

        ' Semicolon-joined fixture types and their flows for every fixture that reaches the first
        ' sum, which covers all twelve recognised types. They become broj_prikljucaka and
        ' protok_prikljucaka only for the Hv pipe.
        Dim broj_toplavoda As String = ""
        Dim protok_toplavoda As String = ""
        ' Running flow sum used for Hv. The first fixture added (azurno = 0) replaces it rather
        ' than adding to it.
        Dim suma_protoka_toplavoda_string As Double = 0


        ' Second set of lists and sum. Only the seven types of the second branch fill them, and
        ' both Tv and Cv use them. If no selected block has one of those types, the lists stay
        ' empty and the sum stays 0. With a non-zero velocity value that gives a computed diameter
        ' of 0 and the smallest size "20".
        Dim broj_tusavi As String = ""
        Dim protok_tusavi As String = ""
        Dim suma_protoka_tusavi As Double = 0

        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        ' The command works on whichever drawing is active when it runs. Its Database is read into
        ' acCurDb just below, and every table and entity lookup goes through it.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument


        acCurDb = acDoc.Database

        ' DXF code 0 = "INSERT" with 1001 = "SolvoZa" lets the user pick only block references that
        ' carry SolvoZa xdata.
        Dim objFilterList(1) As TypedValue
        objFilterList.SetValue(New TypedValue(0, "INSERT"), 0)
        objFilterList.SetValue(New TypedValue(1001, "SolvoZa"), 1)
        Dim selFilter As New SelectionFilter(objFilterList)
        Dim result As PromptSelectionResult
        ' GetSelection prompts in the active document's editor. Entities that fail the filter
        ' cannot be picked, so the set holds only inserts tagged with SolvoZa xdata.
        result = acDoc.Editor.GetSelection(selFilter)

        If result.Status = PromptStatus.OK Then
            ' One transaction serves the whole loop. The RegAppTable and every entity are opened
            ' through it, so they are valid only inside this Using block and are released when it
            ' ends.
            Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acSSet As SelectionSet = result.Value
                Dim objectIds As New ObjectIdCollection()

                ' Both counters start at 0 once per command, before the loop. Across the whole
                ' selection only the first qualifying fixture starts each list, and every later
                ' one appends.
                Dim azurno As Integer = 0
                Dim azurno1 As Integer = 0
                ' Copies the selected ids. The loop below visits them in this array's order, which
                ' becomes the order of the fixture names and flows in the ";" lists.
                objectIds = New ObjectIdCollection(acSSet.GetObjectIds())

                For Each objectId As ObjectId In objectIds

                    ' Opened ForRead only, because xdata is just read here. No entity in the
                    ' selection is modified by this command.
                    Dim ent As Entity = CType(acTrans.GetObject(objectId, OpenMode.ForRead), Entity)
                    ' The selection filter already limits picks to INSERT entities, so this test
                    ' passes for them, and after it TryCast cannot yield Nothing. fz_ is the
                    ' object whose xdata is read below.
                    If TypeOf ent Is BlockReference Then
                        Dim fz_ = TryCast(ent, BlockReference)


                        Dim acRegAppTbl As RegAppTable
                        ' The SolvoZa registered application record is created only if it is
                        ' missing. Once it is added, Has returns true and later blocks skip the
                        ' creation.
                        acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                        Dim acRegAppTblRec As RegAppTableRecord

                        'ako app ne postoji napravi je
                        If Not acRegAppTbl.Has("SolvoZa") Then

                            ' The table was opened ForRead above, and UpgradeOpen switches it to
                            ' write so that Add is allowed. This happens only when the record is
                            ' missing, so usually the table stays read-only.
                            acRegAppTbl.UpgradeOpen()
                            acRegAppTblRec = New RegAppTableRecord
                            acRegAppTblRec.Name = "SolvoZa"
                            ' Add puts the record into the table under the name set on the
                            ' previous line. The name has to be set first because the table keys
                            ' its records by it.
                            acRegAppTbl.Add(acRegAppTblRec)
                            ' Hands the new record to the transaction, so it is kept on Commit and
                            ' discarded if the transaction aborts.
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                        End If


                        ' Position counter for this block's xdata list. It restarts at 0 for each
                        ' block, so positions always count from the application-name entry.
                        Dim x As Integer = 0
                        ' Cleared for every block because these two decide which sums the block
                        ' reaches. Without the reset, a block lacking those entries would reuse
                        ' the previous block's type and flow and be counted a second time.
                        prikljucakt = "0"
                        prikljucakh = "0"
                        ' GetXDataForApplication returns the 1001 entry with the application name
                        ' first, so x = 0 is skipped and fields are taken by position 1 to 15.
                        ' Entries past 15 are ignored. A block with fewer entries leaves the
                        ' fixture type and flow at "0" and the other remaining variables as they were.
                        For Each rb As TypedValue In fz_.GetXDataForApplication("SolvoZa")


                            If x = 1 Then
                                ' rb.Value is an Object whose type depends on the entry's xdata
                                ' code. ToString turns strings, integers and reals alike into
                                ' text, and a real is formatted with the current culture's decimal
                                ' separator.
                                izmena = rb.Value.ToString
                            End If
                            If x = 2 Then
                                prostorija = rb.Value.ToString
                            End If
                            If x = 3 Then
                                sifra = rb.Value.ToString
                            End If
                            If x = 4 Then
                                vrsta = rb.Value.ToString
                            End If
                            If x = 5 Then
                                naziv = rb.Value.ToString
                            End If
                            If x = 6 Then
                                cena = rb.Value.ToString
                            End If
                            If x = 7 Then
                                proizvodjac = rb.Value.ToString
                            End If
                            If x = 8 Then
                                artikal = rb.Value.ToString
                            End If
                            If x = 9 Then
                                protok = rb.Value.ToString
                            End If
                            If x = 10 Then
                                ' Position 10 is the flow that both sums use for this block,
                                ' whatever its type.
                                prikljucakt = rb.Value.ToString
                            End If
                            If x = 2 Then
                                prikljucakh = rb.Value.ToString
                            End If
                            If x = 12 Then
                                prikljucakc = rb.Value.ToString
                            End If
                            If x = 13 Then
                                grupa = rb.Value.ToString
                            End If
                            If x = 14 Then
                                namena = rb.Value.ToString
                            End If
                            If x = 15 Then
                                kanalizacija = rb.Value.ToString
                            End If
                            ' The increment comes after the tests, so the application-name entry
                            ' is seen at x = 0 and the first data entry at x = 1.
                            x = x + 1
                        Next


                        Dim kk As Double = 0.6
                        ' kk.ToString follows the current culture, so its second character is the
                        ' decimal separator: "0.6" gives "." and "0,6" gives ",". Every field is
                        ' rewritten to that separator so that the later CDbl, which also parses by
                        ' the current culture, reads "1.5" and "1,5" alike.
                        If Mid(kk.ToString, 2, 1) = "." Then

                            ' Replace leaves a string without commas unchanged. Text fields such
                            ' as names therefore pass through as they are, unless they contain a
                            ' comma themselves.
                            izmena = izmena.Replace(",", ".")
                            prostorija = prostorija.Replace(",", ".")
                            sifra = sifra.Replace(",", ".")
                            vrsta = vrsta.Replace(",", ".")
                            naziv = naziv.Replace(",", ".")
                            cena = cena.Replace(",", ".")
                            proizvodjac = proizvodjac.Replace(",", ".")
                            artikal = artikal.Replace(",", ".")
                            protok = protok.Replace(",", ".")
                            prikljucakt = prikljucakt.Replace(",", ".")
                            prikljucakh = prikljucakh.Replace(",", ".")
                            prikljucakc = prikljucakc.Replace(",", ".")
                            grupa = grupa.Replace(",", ".")
                            namena = namena.Replace(",", ".")
                            kanalizacija = kanalizacija.Replace(",", ".")
                        End If
                        ' The reverse rewrite for comma cultures. If the culture's separator is
                        ' neither "." nor ",", neither block runs and the fields keep the
                        ' separator they were stored with.
                        If Mid(kk.ToString, 2, 1) = "," Then

                            izmena = izmena.Replace(".", ",")
                            prostorija = prostorija.Replace(".", ",")
                            sifra = sifra.Replace(".", ",")
                            vrsta = vrsta.Replace(".", ",")
                            naziv = naziv.Replace(".", ",")
                            cena = cena.Replace(".", ",")
                            proizvodjac = proizvodjac.Replace(".", ",")
                            artikal = artikal.Replace(".", ",")
                            protok = protok.Replace(".", ",")
                            prikljucakt = prikljucakt.Replace(".", ",")
                            prikljucakh = prikljucakh.Replace(".", ",")
                            prikljucakc = prikljucakc.Replace(".", ",")
                            grupa = grupa.Replace(".", ",")
                            namena = namena.Replace(".", ",")
                            kanalizacija = kanalizacija.Replace(".", ",")
                        End If

                        ' prikljucakh holds the fixture type and prikljucakt its flow. Only the
                        ' exact string "0" selects the per-type default set below; any other text
                        ' goes through CDbl, so "0.0" adds a flow of 0. A type named in neither
                        ' list adds nothing to either sum.
                        Dim kolicina_protoka As Double
                        'Kod punjenja cevovoda sve ostale sem stajace ventile uzima kao da je u pitanju WC
                        If prikljucakh = "WC" Or prikljucakh = "PISOAR" Or prikljucakh = "BIDE" Or prikljucakh = "TUS" Or prikljucakh = "KADA" Or prikljucakh = "JAKUZZI" Or prikljucakh = "UMIVAONIK" Or prikljucakh = "VES_MASINA" Or prikljucakh = "SUD_MASINA" Or prikljucakh = "SUDOPER" Or prikljucakh = "TROCADERO" Or prikljucakh = "HOLENDER" Then

                            ' Each of these Ifs compares the same string with a different literal,
                            ' so only one can match. Together they leave kolicina_protoka holding
                            ' the matched type's default or its parsed flow.
                            If prikljucakh = "WC" Then
                                If prikljucakt = "0" Then
                                    ' WC, PISOAR and BIDE share the smallest default, 0.25.
                                    kolicina_protoka = 0.25
                                Else
                                    ' CDbl parses with the current culture, so the separator
                                    ' rewrite above must run first. Under a comma culture a stored
                                    ' "0.25" has become "0,25" and parses as 0.25.
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "PISOAR" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 0.25
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "BIDE" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 0.25
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "TUS" Then
                                If prikljucakt = "0" Then
                                    ' TUS, KADA, JAKUZZI, SUDOPER and TROCADERO all default to 1.
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "KADA" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "JAKUZZI" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "UMIVAONIK" Then
                                If prikljucakt = "0" Then
                                    ' UMIVAONIK is the only type that defaults to 0.5.
                                    kolicina_protoka = 0.5
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "VES_MASINA" Then
                                If prikljucakt = "0" Then
                                    ' VES_MASINA and SUD_MASINA default to 1.5.
                                    kolicina_protoka = 1.5
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "SUD_MASINA" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1.5
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "SUDOPER" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "TROCADERO" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "HOLENDER" Then
                                If prikljucakt = "0" Then
                                    ' HOLENDER has the largest default, 2.5, and reaches only the
                                    ' first sum. On its own it gives precnik_cevovoda = 0.25 ×
                                    ' √2.5 ≈ 0.395. At a velocity value of 1.5 the computed
                                    ' diameter is ≈ 18.32 mm, so Hv gets "25".
                                    kolicina_protoka = 2.5
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If


                            ' azurno counts fixtures added to the first sum. The first one starts
                            ' the lists without a leading ";" and later ones append. Example: WC
                            ' with default 0.25, then TUS with default 1, gives broj_toplavoda
                            ' "WC;TUS", protok_toplavoda "0.25;1" and a sum of 1.25. ToString
                            ' follows the current culture, so under a comma culture the list reads
                            ' "0,25;1"; the ";" separator does not clash with a decimal comma.
                            If azurno = 0 Then
                                broj_toplavoda = prikljucakh
                                protok_toplavoda = kolicina_protoka.ToString
                                suma_protoka_toplavoda_string = kolicina_protoka
                            Else
                                broj_toplavoda = broj_toplavoda & ";" & prikljucakh
                                protok_toplavoda = protok_toplavoda & ";" & kolicina_protoka.ToString
                                suma_protoka_toplavoda_string = suma_protoka_toplavoda_string + kolicina_protoka
                            End If


                            ' Incremented only for fixtures that entered this branch. Blocks of
                            ' other types therefore do not disturb the start-or-append rule.
                            azurno = azurno + 1
                        End If
                        'Proracun hladne vode
                        If prikljucakh = "BIDE" Or prikljucakh = "TUS" Or prikljucakh = "KADA" Or prikljucakh = "JAKUZZI" Or prikljucakh = "UMIVAONIK" Or prikljucakh = "SUDOPER" Or prikljucakh = "TROCADERO" Then

                            ' This list is a subset of the one above. These seven types are
                            ' counted in both sums, while WC, PISOAR, VES_MASINA, SUD_MASINA and
                            ' HOLENDER reach only the first. The defaults match those above.
                            If prikljucakh = "BIDE" Then
                                ' prikljucakt has not changed since the first branch. For a type
                                ' in both lists, the flow set here therefore equals the one just
                                ' added to the first sum.
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 0.25
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "TUS" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "KADA" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "JAKUZZI" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "UMIVAONIK" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 0.5
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "SUDOPER" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If
                            If prikljucakh = "TROCADERO" Then
                                If prikljucakt = "0" Then
                                    kolicina_protoka = 1
                                Else
                                    kolicina_protoka = CDbl(prikljucakt)
                                End If
                            End If

                            ' Same start-or-append rule as azurno, counted separately so this list
                            ' gets its own first entry.
                            If azurno1 = 0 Then
                                ' Example: blocks BIDE, WC and TUS, in that order, give
                                ' broj_toplavoda "BIDE;WC;TUS" with a sum of 1.5. broj_tusavi
                                ' becomes "BIDE;TUS" with a sum of 1.25, because WC never enters
                                ' this branch.
                                broj_tusavi = prikljucakh
                                protok_tusavi = kolicina_protoka.ToString
                                suma_protoka_tusavi = kolicina_protoka
                            Else
                                broj_tusavi = broj_tusavi & ";" & prikljucakh
                                protok_tusavi = protok_tusavi & ";" & kolicina_protoka.ToString
                                suma_protoka_tusavi = suma_protoka_tusavi + kolicina_protoka
                            End If

                            azurno1 = azurno1 + 1
                        End If
                    End If
                Next

                ' Commit keeps a RegAppTableRecord added above. If the Using is left without it,
                ' for example when CDbl throws on a non-numeric flow, the transaction is aborted,
                ' the exception leaves proracun_, and no label is drawn.
                acTrans.Commit()
            End Using
        Else
            Exit Sub
        End If
        ' This runs only after a successful selection. A cancelled or empty selection ends the
        ' command above, so no label is drawn for it.
        If mypalleteWD.CheckBox8.Checked = True Or mypalleteWD.CheckBox9.Checked = True Or mypalleteWD.CheckBox10.Checked = True Then
            ' Counts the checked boxes among CheckBox8 (Hv), CheckBox9 (Tv) and CheckBox10 (Cv).
            ' The count picks the branch below and so decides which label routine each pipe type
            ' gets.
            Dim izbor_cevi As Integer = 0
            If mypalleteWD.CheckBox8.Checked = True Then
                izbor_cevi = izbor_cevi + 1
            End If
            If mypalleteWD.CheckBox9.Checked = True Then
                izbor_cevi = izbor_cevi + 1
            End If
            If mypalleteWD.CheckBox10.Checked = True Then
                izbor_cevi = izbor_cevi + 1
            End If


            ' With exactly one box checked, the ElseIf chain handles only that type, and the
            ' shared call after it always uses crtaj_oznaku_protoka1.
            If izbor_cevi = 1 Then
                ' Exactly one box is checked here, so one branch of the ElseIf chain below always
                ' runs and overwrites these starting values before the call.
                Dim vrsta_cevi As String = "Hv"
                Dim broj_prikljucaka As String = ""
                Dim protok_prikljucaka As String = ""
                Dim suma_protoka_prikljucaka As Double = 0
                Dim precnik_cevovoda As Double = 0
                Dim izbor_prec_cevi As String = "20"
                Dim cevovod As String = "d20"
                ' The same NumericUpDown that supplies the velocity is also passed on as
                ' broj_cevi.
                Dim broj_cevi As String = "1"
                If mypalleteWD.CheckBox8.Checked = True Then
                    ' NumericUpDown.Value is a Decimal, and its ToString follows the current
                    ' culture, giving for example "1.5" or "1,5".
                    broj_cevi = mypalleteWD.NumericUpDown2.Value.ToString
                    vrsta_cevi = "Hv"
                    ' Hv is the only type sized from the first sum. WC, PISOAR, VES_MASINA,
                    ' SUD_MASINA and HOLENDER therefore change only its size.
                    suma_protoka_prikljucaka = suma_protoka_toplavoda_string
                    ' The ";" strings are passed on as built, so their numbers carry the decimal
                    ' separator of the culture the command ran under.
                    broj_prikljucaka = broj_toplavoda
                    protok_prikljucaka = protok_toplavoda
                    ' Example: WC (0.25) plus TUS (1) gives a sum of 1.25, so precnik_cevovoda =
                    ' 0.25 × √1.25 ≈ 0.2795 and povrsina_cevovoda ≈ 1.118. With NumericUpDown2 =
                    ' 1.5, brzina_vode ≈ 4712.39, and precnik_cevi = √(1.118 / 4712.39) × 1000 ≈
                    ' 15.40. That is under 16.2, so the size stays "20".
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    ' The 4 and the 0.25 cancel, so this is simply √sum. precnik_cevovoda itself
                    ' goes to the label, while this value feeds the diameter.
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    ' Despite the m/s note, brzina_vode holds the control value times π times
                    ' 1000, not the velocity alone. Together with povrsina_cevovoda (4 × flow) it
                    ' forms √(4Q/(π·v)), the diameter from Q = v·π·d²/4. The 1000 here and the ×
                    ' 1000 after the root scale the result to mm.
                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown2.Value) * Math.PI * 1000) 'm/s
                    ' If the NumericUpDown is 0, the Double division gives +Infinity and every
                    ' threshold is exceeded, so the largest size is chosen. If the flow sum is
                    ' also 0, the result is NaN, every ">" test is false and "20" stays.
                    Dim precnik_cevi = (Math.Sqrt(povrsina_cevovoda / brzina_vode) * 1000)
                    ' Rounding happens before the threshold tests, so 16.204 becomes 16.2 and
                    ' still gets "20".
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    ' precnik_cevovoda is rounded only after the diameter has been computed from
                    ' it, so the rounding affects only the value given to the label, e.g. 0.2795
                    ' becomes 0.28.
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    ' These Ifs are not exclusive and run in ascending order, so the last
                    ' threshold exceeded decides the size. Reordering them would return a smaller
                    ' size. A value equal to a threshold stays at the lower size because the test
                    ' is ">", and anything above 114.6 stays "160".
                    izbor_prec_cevi = "20"
                    ' Example: 21.5 mm passes 16.2 and 20.4 but not 26.2, so the last assignment
                    ' made is "32".
                    If precnik_cevi > 16.2 Then
                        izbor_prec_cevi = "25"
                    End If
                    If precnik_cevi > 20.4 Then
                        izbor_prec_cevi = "32"
                    End If
                    If precnik_cevi > 26.2 Then
                        izbor_prec_cevi = "40"
                    End If
                    If precnik_cevi > 32.6 Then
                        izbor_prec_cevi = "50"
                    End If
                    If precnik_cevi > 40.8 Then
                        izbor_prec_cevi = "63"
                    End If
                    If precnik_cevi > 51.4 Then
                        izbor_prec_cevi = "75"
                    End If
                    ' Example: 70 mm passes 61.4 but not 73.6, so the size ends at "90".
                    If precnik_cevi > 61.4 Then
                        izbor_prec_cevi = "90"
                    End If
                    If precnik_cevi > 73.6 Then
                        izbor_prec_cevi = "110"
                    End If
                    If precnik_cevi > 90 Then
                        izbor_prec_cevi = "125"
                    End If
                    If precnik_cevi > 102.2 Then
                        izbor_prec_cevi = "140"
                    End If
                    If precnik_cevi > 114.6 Then
                        izbor_prec_cevi = "160"
                    End If

                    ' cevovod is CIJEV_SUFIKS_PROFILA_SAN followed by the chosen size, e.g. the
                    ' prefix followed by "25".
                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi


                ElseIf mypalleteWD.CheckBox9.Checked = True Then
                    ' Reached only when CheckBox9 is the single checked box. Its NumericUpDown3
                    ' supplies both the velocity and broj_cevi.
                    broj_cevi = mypalleteWD.NumericUpDown3.Value.ToString
                    vrsta_cevi = "Tv"
                    ' Tv and Cv both size from the second sum and its lists; only Hv uses the
                    ' first.
                    suma_protoka_prikljucaka = suma_protoka_tusavi
                    broj_prikljucaka = broj_tusavi
                    protok_prikljucaka = protok_tusavi
                    ' Example: TUS (1) plus UMIVAONIK (0.5) gives a sum of 1.5 and
                    ' precnik_cevovoda ≈ 0.306, with √1.5 ≈ 1.225 below. With NumericUpDown3 = 1,
                    ' brzina_vode ≈ 3141.59 and the diameter is ≈ 19.74 mm. That passes 16.2 but
                    ' not 20.4, so Tv gets "25".
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown3.Value) * Math.PI * 1000) 'm/s
                    Dim precnik_cevi = (Math.Sqrt(povrsina_cevovoda / brzina_vode) * 1000)
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    izbor_prec_cevi = "20"
                    If precnik_cevi > 16.2 Then
                        izbor_prec_cevi = "25"
                    End If
                    If precnik_cevi > 20.4 Then
                        izbor_prec_cevi = "32"
                    End If
                    If precnik_cevi > 26.2 Then
                        izbor_prec_cevi = "40"
                    End If
                    If precnik_cevi > 32.6 Then
                        izbor_prec_cevi = "50"
                    End If
                    If precnik_cevi > 40.8 Then
                        izbor_prec_cevi = "63"
                    End If
                    If precnik_cevi > 51.4 Then
                        izbor_prec_cevi = "75"
                    End If
                    If precnik_cevi > 61.4 Then
                        izbor_prec_cevi = "90"
                    End If
                    If precnik_cevi > 73.6 Then
                        izbor_prec_cevi = "110"
                    End If
                    If precnik_cevi > 90 Then
                        izbor_prec_cevi = "125"
                    End If
                    If precnik_cevi > 102.2 Then
                        izbor_prec_cevi = "140"
                    End If
                    If precnik_cevi > 114.6 Then
                        izbor_prec_cevi = "160"
                    End If

                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi

                ElseIf mypalleteWD.CheckBox10.Checked = True Then
                    ' Reached only when CheckBox10 is the single checked box.
                    vrsta_cevi = "Cv"
                    broj_cevi = mypalleteWD.NumericUpDown4.Value.ToString
                    ' Same source as Tv, so with both checked the two get the same flow and differ
                    ' only in velocity and the CheckBox11 option.
                    suma_protoka_prikljucaka = suma_protoka_tusavi
                    broj_prikljucaka = broj_tusavi
                    protok_prikljucaka = protok_tusavi
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    ' Same velocity term as for Hv and Tv, taken from NumericUpDown4.
                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown4.Value) * Math.PI * 1000) 'm/s
                    ' Here the root and the × 1000 are split over two lines, but the value equals
                    ' the one-line form used for Hv and Tv.
                    Dim precnik_cevi = Math.Sqrt(povrsina_cevovoda / brzina_vode)
                    precnik_cevi = precnik_cevi * 1000 'prebaceno u mm
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    izbor_prec_cevi = "20"
                    ' With CheckBox11 checked, the same thresholds map one size lower: "20" covers
                    ' everything up to 20.4 and the top size is "140". Example: 18 mm gives "25"
                    ' when unchecked and "20" when checked.
                    If mypalleteWD.CheckBox11.Checked = False Then
                        ' Unchecked, Cv uses the same mapping as Hv and Tv.
                        If precnik_cevi > 16.2 Then
                            izbor_prec_cevi = "25"
                        End If
                        If precnik_cevi > 20.4 Then
                            izbor_prec_cevi = "32"
                        End If
                        If precnik_cevi > 26.2 Then
                            izbor_prec_cevi = "40"
                        End If
                        If precnik_cevi > 32.6 Then
                            izbor_prec_cevi = "50"
                        End If
                        If precnik_cevi > 40.8 Then
                            izbor_prec_cevi = "63"
                        End If
                        If precnik_cevi > 51.4 Then
                            izbor_prec_cevi = "75"
                        End If
                        If precnik_cevi > 61.4 Then
                            izbor_prec_cevi = "90"
                        End If
                        If precnik_cevi > 73.6 Then
                            izbor_prec_cevi = "110"
                        End If
                        If precnik_cevi > 90 Then
                            izbor_prec_cevi = "125"
                        End If
                        If precnik_cevi > 102.2 Then
                            izbor_prec_cevi = "140"
                        End If
                        If precnik_cevi > 114.6 Then
                            izbor_prec_cevi = "160"
                        End If
                    Else
                        ' Example: 30 mm passes 26.2 but not 32.6, so this chain ends at "32"
                        ' where the unchecked one gives "40".
                        If precnik_cevi > 16.2 Then
                            izbor_prec_cevi = "20"
                        End If
                        If precnik_cevi > 20.4 Then
                            izbor_prec_cevi = "25"
                        End If
                        If precnik_cevi > 26.2 Then
                            izbor_prec_cevi = "32"
                        End If
                        If precnik_cevi > 32.6 Then
                            izbor_prec_cevi = "40"
                        End If
                        If precnik_cevi > 40.8 Then
                            izbor_prec_cevi = "50"
                        End If
                        If precnik_cevi > 51.4 Then
                            izbor_prec_cevi = "63"
                        End If
                        If precnik_cevi > 61.4 Then
                            izbor_prec_cevi = "75"
                        End If
                        If precnik_cevi > 73.6 Then
                            izbor_prec_cevi = "90"
                        End If
                        If precnik_cevi > 90 Then
                            izbor_prec_cevi = "110"
                        End If
                        If precnik_cevi > 102.2 Then
                            izbor_prec_cevi = "125"
                        End If
                        If precnik_cevi > 114.6 Then
                            izbor_prec_cevi = "140"
                        End If

                    End If
                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi
                End If
                ' One call serves all three branches. It receives the rounded precnik_cevovoda,
                ' the unrounded sum, the lists of the chosen type, and broj_cevi from that type's
                ' NumericUpDown.
                crtaj_oznaku_protoka1(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, broj_cevi, izbor_prec_cevi)

            End If
            If izbor_cevi = 2 Then
                ' The branches below share these locals. Each branch assigns every value it passes
                ' before its own call, except izbor_prec_cevi, which each branch resets itself.
                Dim vrsta_cevi As String = "Hv"
                Dim broj_prikljucaka As String = ""
                Dim protok_prikljucaka As String = ""
                Dim suma_protoka_prikljucaka As Double = 0
                Dim precnik_cevovoda As Double = 0
                Dim izbor_prec_cevi As String = "20"
                Dim cevovod As String = "d20"

                ' With two boxes checked, the first type in CheckBox8, 9, 10 order gets
                ' crtaj_oznaku_protoka1 and the second gets crtaj_oznaku_protoka2. Each branch
                ' passes its own NumericUpDown value as the broj_cevi argument.
                If mypalleteWD.CheckBox8.Checked = True Then
                    vrsta_cevi = "Hv"
                    suma_protoka_prikljucaka = suma_protoka_toplavoda_string
                    broj_prikljucaka = broj_toplavoda
                    protok_prikljucaka = protok_toplavoda
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    ' Velocity from NumericUpDown2, the same control whose text is passed as the
                    ' broj_cevi argument in the call below.
                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown2.Value) * Math.PI * 1000) 'm/s
                    Dim precnik_cevi = Math.Sqrt(povrsina_cevovoda / brzina_vode) * 1000
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    izbor_prec_cevi = "20"
                    If precnik_cevi > 16.2 Then
                        izbor_prec_cevi = "25"
                    End If
                    If precnik_cevi > 20.4 Then
                        izbor_prec_cevi = "32"
                    End If
                    If precnik_cevi > 26.2 Then
                        izbor_prec_cevi = "40"
                    End If
                    If precnik_cevi > 32.6 Then
                        izbor_prec_cevi = "50"
                    End If
                    If precnik_cevi > 40.8 Then
                        izbor_prec_cevi = "63"
                    End If
                    If precnik_cevi > 51.4 Then
                        izbor_prec_cevi = "75"
                    End If
                    If precnik_cevi > 61.4 Then
                        izbor_prec_cevi = "90"
                    End If
                    If precnik_cevi > 73.6 Then
                        izbor_prec_cevi = "110"
                    End If
                    If precnik_cevi > 90 Then
                        izbor_prec_cevi = "125"
                    End If
                    If precnik_cevi > 102.2 Then
                        izbor_prec_cevi = "140"
                    End If
                    If precnik_cevi > 114.6 Then
                        izbor_prec_cevi = "160"
                    End If

                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi
                    ' The label call sits inside the branch, right after sizing, so each checked
                    ' type is handed on before the next one is computed.
                    crtaj_oznaku_protoka1(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, mypalleteWD.NumericUpDown2.Value.ToString, izbor_prec_cevi)
                End If
                ' Tv runs whenever CheckBox9 is checked, independently of the Hv branch, and reads
                ' the second sum as in the single-type case.
                If mypalleteWD.CheckBox9.Checked = True Then
                    vrsta_cevi = "Tv"
                    suma_protoka_prikljucaka = suma_protoka_tusavi
                    broj_prikljucaka = broj_tusavi
                    protok_prikljucaka = protok_tusavi
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown3.Value) * Math.PI * 1000) 'm/s
                    ' Example: a second-sum total of 2 with NumericUpDown3 = 1 gives √2 ≈ 1.414 ÷
                    ' 3141.59 ≈ 0.000450. Its root is ≈ 0.02122, so the diameter is ≈ 21.22 mm and
                    ' the size is "32".
                    Dim precnik_cevi = Math.Sqrt(povrsina_cevovoda / brzina_vode) * 1000
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    ' This reset matters when Hv ran first, because izbor_prec_cevi still holds
                    ' Hv's size. Without it, a Tv diameter of 16.2 or less would keep that size
                    ' instead of "20".
                    izbor_prec_cevi = "20"
                    If precnik_cevi > 16.2 Then
                        izbor_prec_cevi = "25"
                    End If
                    If precnik_cevi > 20.4 Then
                        izbor_prec_cevi = "32"
                    End If
                    If precnik_cevi > 26.2 Then
                        izbor_prec_cevi = "40"
                    End If
                    If precnik_cevi > 32.6 Then
                        izbor_prec_cevi = "50"
                    End If
                    If precnik_cevi > 40.8 Then
                        izbor_prec_cevi = "63"
                    End If
                    If precnik_cevi > 51.4 Then
                        izbor_prec_cevi = "75"
                    End If
                    If precnik_cevi > 61.4 Then
                        izbor_prec_cevi = "90"
                    End If
                    If precnik_cevi > 73.6 Then
                        izbor_prec_cevi = "110"
                    End If
                    If precnik_cevi > 90 Then
                        izbor_prec_cevi = "125"
                    End If
                    If precnik_cevi > 102.2 Then
                        izbor_prec_cevi = "140"
                    End If
                    If precnik_cevi > 114.6 Then
                        izbor_prec_cevi = "160"
                    End If

                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi
                    ' Tv is the second of the two only when CheckBox8 is also checked. Otherwise
                    ' it is the first and uses crtaj_oznaku_protoka1.
                    If mypalleteWD.CheckBox8.Checked = True Then
                        crtaj_oznaku_protoka2(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, mypalleteWD.NumericUpDown3.Value.ToString, izbor_prec_cevi)
                    Else
                        crtaj_oznaku_protoka1(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, mypalleteWD.NumericUpDown3.Value.ToString, izbor_prec_cevi)
                    End If
                End If
                ' Cv is handled last. It overwrites the shared locals again with the same
                ' second-sum lists that Tv used.
                If mypalleteWD.CheckBox10.Checked = True Then
                    vrsta_cevi = "Cv"
                    suma_protoka_prikljucaka = suma_protoka_tusavi
                    broj_prikljucaka = broj_tusavi
                    protok_prikljucaka = protok_tusavi
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    ' Velocity from NumericUpDown4, which is also passed as the broj_cevi argument
                    ' in the call below.
                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown4.Value) * Math.PI * 1000) 'm/s
                    Dim precnik_cevi = Math.Sqrt(povrsina_cevovoda / brzina_vode)
                    precnik_cevi = precnik_cevi * 1000 'prebaceno u mm
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    ' As for Tv, this reset clears any size left by the type computed before Cv.
                    izbor_prec_cevi = "20"
                    ' CheckBox11 is read only in the Cv branches, so it never changes the size
                    ' chosen for Hv or Tv.
                    If mypalleteWD.CheckBox11.Checked = False Then
                        If precnik_cevi > 16.2 Then
                            izbor_prec_cevi = "25"
                        End If
                        If precnik_cevi > 20.4 Then
                            izbor_prec_cevi = "32"
                        End If
                        If precnik_cevi > 26.2 Then
                            izbor_prec_cevi = "40"
                        End If
                        If precnik_cevi > 32.6 Then
                            izbor_prec_cevi = "50"
                        End If
                        If precnik_cevi > 40.8 Then
                            izbor_prec_cevi = "63"
                        End If
                        If precnik_cevi > 51.4 Then
                            izbor_prec_cevi = "75"
                        End If
                        If precnik_cevi > 61.4 Then
                            izbor_prec_cevi = "90"
                        End If
                        If precnik_cevi > 73.6 Then
                            izbor_prec_cevi = "110"
                        End If
                        If precnik_cevi > 90 Then
                            izbor_prec_cevi = "125"
                        End If
                        If precnik_cevi > 102.2 Then
                            izbor_prec_cevi = "140"
                        End If
                        If precnik_cevi > 114.6 Then
                            izbor_prec_cevi = "160"
                        End If
                    Else
                        If precnik_cevi > 16.2 Then
                            izbor_prec_cevi = "20"
                        End If
                        If precnik_cevi > 20.4 Then
                            izbor_prec_cevi = "25"
                        End If
                        If precnik_cevi > 26.2 Then
                            izbor_prec_cevi = "32"
                        End If
                        If precnik_cevi > 32.6 Then
                            izbor_prec_cevi = "40"
                        End If
                        If precnik_cevi > 40.8 Then
                            izbor_prec_cevi = "50"
                        End If
                        If precnik_cevi > 51.4 Then
                            izbor_prec_cevi = "63"
                        End If
                        If precnik_cevi > 61.4 Then
                            izbor_prec_cevi = "75"
                        End If
                        If precnik_cevi > 73.6 Then
                            izbor_prec_cevi = "90"
                        End If
                        If precnik_cevi > 90 Then
                            izbor_prec_cevi = "110"
                        End If
                        If precnik_cevi > 102.2 Then
                            izbor_prec_cevi = "125"
                        End If
                        If precnik_cevi > 114.6 Then
                            izbor_prec_cevi = "140"
                        End If

                    End If
                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi
                    ' Cv is always the second of two here, since CheckBox10 comes last in the
                    ' order.
                    crtaj_oznaku_protoka2(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, mypalleteWD.NumericUpDown4.Value.ToString, izbor_prec_cevi)
                End If
            End If
            ' With all three checked, Hv uses crtaj_oznaku_protoka1, and Tv and Cv both use
            ' crtaj_oznaku_protoka2.
            If izbor_cevi = 3 Then
                ' Same shared locals as in the two-type case. The three checks below are all true
                ' whenever this block runs, so all three types are sized in turn.
                Dim vrsta_cevi As String = "Hv"
                Dim broj_prikljucaka As String = ""
                Dim protok_prikljucaka As String = ""
                Dim suma_protoka_prikljucaka As Double = 0
                Dim precnik_cevovoda As Double = 0
                Dim izbor_prec_cevi As String = "20"
                Dim cevovod As String = "d20"
                ' Hv comes first. It sizes from the first sum and is handed to
                ' crtaj_oznaku_protoka1 before Tv and Cv are computed.
                If mypalleteWD.CheckBox8.Checked = True Then
                    vrsta_cevi = "Hv"
                    suma_protoka_prikljucaka = suma_protoka_toplavoda_string
                    broj_prikljucaka = broj_toplavoda
                    protok_prikljucaka = protok_toplavoda
                    ' Example: a first-sum total of 4 gives precnik_cevovoda = 0.25 × 2 = 0.5,
                    ' with √4 = 2 below. At NumericUpDown2 = 2, 2 ÷ 6283.19 ≈ 0.000318, whose root
                    ' is ≈ 0.01784. That gives ≈ 17.84 mm and "25".
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown2.Value) * Math.PI * 1000) 'm/s
                    Dim precnik_cevi = Math.Sqrt(povrsina_cevovoda / brzina_vode) * 1000
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    izbor_prec_cevi = "20"
                    If precnik_cevi > 16.2 Then
                        izbor_prec_cevi = "25"
                    End If
                    If precnik_cevi > 20.4 Then
                        izbor_prec_cevi = "32"
                    End If
                    If precnik_cevi > 26.2 Then
                        izbor_prec_cevi = "40"
                    End If
                    If precnik_cevi > 32.6 Then
                        izbor_prec_cevi = "50"
                    End If
                    If precnik_cevi > 40.8 Then
                        izbor_prec_cevi = "63"
                    End If
                    If precnik_cevi > 51.4 Then
                        izbor_prec_cevi = "75"
                    End If
                    If precnik_cevi > 61.4 Then
                        izbor_prec_cevi = "90"
                    End If
                    If precnik_cevi > 73.6 Then
                        izbor_prec_cevi = "110"
                    End If
                    If precnik_cevi > 90 Then
                        izbor_prec_cevi = "125"
                    End If
                    If precnik_cevi > 102.2 Then
                        izbor_prec_cevi = "140"
                    End If
                    If precnik_cevi > 114.6 Then
                        izbor_prec_cevi = "160"
                    End If

                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi
                    crtaj_oznaku_protoka1(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, mypalleteWD.NumericUpDown2.Value.ToString, izbor_prec_cevi)
                End If
                ' Tv always follows Hv here, so unlike the two-type case it uses the second label
                ' routine without a further check.
                If mypalleteWD.CheckBox9.Checked = True Then
                    vrsta_cevi = "Tv"
                    suma_protoka_prikljucaka = suma_protoka_tusavi
                    broj_prikljucaka = broj_tusavi
                    protok_prikljucaka = protok_tusavi
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown3.Value) * Math.PI * 1000) 'm/s
                    Dim precnik_cevi = Math.Sqrt(povrsina_cevovoda / brzina_vode) * 1000
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    ' Clears the size that Hv left in the shared variable.
                    izbor_prec_cevi = "20"
                    If precnik_cevi > 16.2 Then
                        izbor_prec_cevi = "25"
                    End If
                    If precnik_cevi > 20.4 Then
                        izbor_prec_cevi = "32"
                    End If
                    If precnik_cevi > 26.2 Then
                        izbor_prec_cevi = "40"
                    End If
                    If precnik_cevi > 32.6 Then
                        izbor_prec_cevi = "50"
                    End If
                    If precnik_cevi > 40.8 Then
                        izbor_prec_cevi = "63"
                    End If
                    If precnik_cevi > 51.4 Then
                        izbor_prec_cevi = "75"
                    End If
                    If precnik_cevi > 61.4 Then
                        izbor_prec_cevi = "90"
                    End If
                    If precnik_cevi > 73.6 Then
                        izbor_prec_cevi = "110"
                    End If
                    If precnik_cevi > 90 Then
                        izbor_prec_cevi = "125"
                    End If
                    If precnik_cevi > 102.2 Then
                        izbor_prec_cevi = "140"
                    End If
                    If precnik_cevi > 114.6 Then
                        izbor_prec_cevi = "160"
                    End If

                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi
                    crtaj_oznaku_protoka2(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, mypalleteWD.NumericUpDown3.Value.ToString, izbor_prec_cevi)
                End If
                ' Cv comes last and uses the same second sum as Tv. Its lists and sum are
                ' identical to those just passed for Tv.
                If mypalleteWD.CheckBox10.Checked = True Then
                    vrsta_cevi = "Cv"
                    suma_protoka_prikljucaka = suma_protoka_tusavi
                    broj_prikljucaka = broj_tusavi
                    protok_prikljucaka = protok_tusavi
                    precnik_cevovoda = 0.25 * Math.Sqrt(suma_protoka_prikljucaka)
                    Dim povrsina_cevovoda = 4 * precnik_cevovoda

                    Dim brzina_vode = (CDbl(mypalleteWD.NumericUpDown4.Value) * Math.PI * 1000) 'm/s
                    Dim precnik_cevi = Math.Sqrt(povrsina_cevovoda / brzina_vode)
                    precnik_cevi = precnik_cevi * 1000 'prebaceno u mm
                    precnik_cevi = Math.Round(precnik_cevi, 2)
                    precnik_cevovoda = Math.Round(precnik_cevovoda, 3)

                    ' Clears the size left by Tv.
                    izbor_prec_cevi = "20"
                    ' Example with CheckBox11 checked: 95 mm passes 90 but not 102.2, so it gets
                    ' "110" instead of "125".
                    If mypalleteWD.CheckBox11.Checked = False Then
                        If precnik_cevi > 16.2 Then
                            izbor_prec_cevi = "25"
                        End If
                        If precnik_cevi > 20.4 Then
                            izbor_prec_cevi = "32"
                        End If
                        If precnik_cevi > 26.2 Then
                            izbor_prec_cevi = "40"
                        End If
                        If precnik_cevi > 32.6 Then
                            izbor_prec_cevi = "50"
                        End If
                        If precnik_cevi > 40.8 Then
                            izbor_prec_cevi = "63"
                        End If
                        If precnik_cevi > 51.4 Then
                            izbor_prec_cevi = "75"
                        End If
                        If precnik_cevi > 61.4 Then
                            izbor_prec_cevi = "90"
                        End If
                        If precnik_cevi > 73.6 Then
                            izbor_prec_cevi = "110"
                        End If
                        If precnik_cevi > 90 Then
                            izbor_prec_cevi = "125"
                        End If
                        If precnik_cevi > 102.2 Then
                            izbor_prec_cevi = "140"
                        End If
                        If precnik_cevi > 114.6 Then
                            izbor_prec_cevi = "160"
                        End If
                    Else
                        If precnik_cevi > 16.2 Then
                            izbor_prec_cevi = "20"
                        End If
                        If precnik_cevi > 20.4 Then
                            izbor_prec_cevi = "25"
                        End If
                        If precnik_cevi > 26.2 Then
                            izbor_prec_cevi = "32"
                        End If
                        If precnik_cevi > 32.6 Then
                            izbor_prec_cevi = "40"
                        End If
                        If precnik_cevi > 40.8 Then
                            izbor_prec_cevi = "50"
                        End If
                        If precnik_cevi > 51.4 Then
                            izbor_prec_cevi = "63"
                        End If
                        If precnik_cevi > 61.4 Then
                            izbor_prec_cevi = "75"
                        End If
                        If precnik_cevi > 73.6 Then
                            izbor_prec_cevi = "90"
                        End If
                        If precnik_cevi > 90 Then
                            izbor_prec_cevi = "110"
                        End If
                        If precnik_cevi > 102.2 Then
                            izbor_prec_cevi = "125"
                        End If
                        If precnik_cevi > 114.6 Then
                            izbor_prec_cevi = "140"
                        End If

                    End If
                    cevovod = CIJEV_SUFIKS_PROFILA_SAN & izbor_prec_cevi
                    ' Last action of the command. The selection transaction was committed earlier,
                    ' so the label routine runs outside it.
                    crtaj_oznaku_protoka2(precnik_cevovoda, cevovod, broj_prikljucaka, protok_prikljucaka, suma_protoka_prikljucaka, vrsta_cevi, mypalleteWD.NumericUpDown4.Value.ToString, izbor_prec_cevi)
                End If

            End If
        End If
    End Sub

End Module
