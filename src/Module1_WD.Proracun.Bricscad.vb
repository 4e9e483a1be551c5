' Sizes water supply pipes from fixture blocks that the user selects in the active drawing, then
' hands each result to a drawing routine. proracun_ first reads each selected block's "SolvoZa"
' xdata into strings and converts decimal separators to the current culture. It turns the fixture
' name at xdata position 2 into a load value and adds it to two running totals: one for twelve
' recognised fixture names and one for a subset of seven. After the transaction commits,
' checkboxes 8, 9 and 10 on mypalleteWD choose which of the networks labelled "Hv", "Tv" and "Cv"
' are sized. Each chosen network uses its own spinner value in a diameter formula, maps the result
' onto a ladder of nominal sizes, and passes it to crtaj_oznaku_protoka1 or crtaj_oznaku_protoka2.
' The totals and semicolon lists built during selection are the only data that carry over from
' reading into sizing.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Teigha.Geometry


Imports System.Math
Partial Module Module1_WD


    ''' <summary>
    ''' Works in two phases that must run in this order. The selection loop fills Q_s_, Q_s_tv and
    ''' their name and value lists, and the sizing phase reads only those locals plus the palette
    ''' controls. Cancelling the selection leaves the procedure before any palette state is read or
    ''' anything is drawn. No value is returned; all output goes through the crtaj_oznaku_protoka
    ''' calls.
    ''' </summary>
    Public Sub proracun_()

        ' Receives xdata position 8 of the current block. Like the other per-block strings, it
        ' starts at "0" so that a missing position reads as zero after the decimal-separator
        ' conversion.
        Dim koja_je_cijev As String = "0"


        ' H_ through RT2_ receive xdata positions 1 to 7. Of these, only R1_ (position 2) affects
        ' the calculation: it is compared as text against the fixture names further down.
        Dim H_ As String = "0"
        Dim R1_ As String = "0"
        Dim R2_ As String = "0"
        Dim R3_ As String = "0"
        Dim R4_ As String = "0"
        Dim RT1_ As String = "0"
        Dim RT2_ As String = "0"


        ' These are declared outside the selection loop and reset to "0" before each block's xdata
        ' is read. A block whose xdata list is shorter than 16 entries therefore gets "0" for the
        ' missing positions.
        Dim povrsina As String = "0"
        Dim duzina_ As String = "0"
        Dim str_4 As String = "0"
        Dim str_5 As String = "0"

        Dim str_6 As String = "0"
        Dim str_7 As String = "0"

        ' Receives xdata position 9.
        Dim vel_ As String = "0"
        ' Load of the block being processed. It is not reset per block, but every block that
        ' passes either name test assigns it before it is used, so a value never leaks from one
        ' fixture to the next.
        Dim CZ_ As Double = 0
        ' koja_je and Prot grow in step as semicolon-separated lists, so the Nth name matches the
        ' Nth load. For example, a WC then a TUS, both with area "0", give "WC;TUS" and "0,25;1"
        ' under a comma-decimal culture, because CZ_.ToString follows the current culture.
        Dim koja_je As String = ""
        Dim Prot As String = ""
        ' Same pair of lists, kept only for the seven-name subset that feeds the "Tv" and "Cv"
        ' networks.
        Dim koja_je_tv As String = ""
        Dim Prot_tv As String = ""
        Dim cv_sum As Double = 0
        ' Q_s_ sums the loads of all twelve names and Q_s_tv sums the loads of the seven-name
        ' subset. Both start at 0, so a selection with no recognised fixture sizes every network
        ' at the smallest nominal size.
        Dim Q_s_ As Double = 0
        Dim Q_s_tv As Double = 0

        ' The editor prompt and the database both come from the document that is active when the
        ' command runs.
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' The filter returns only block references that carry xdata registered under "SolvoZa".
        ' The type check and the xdata read below rely on that.
        Dim acFilType(1) As Teigha.DatabaseServices.TypedValue
        ' DxfCode.Start with "INSERT" limits the selection to block references.
        acFilType.SetValue(New Teigha.DatabaseServices.TypedValue(DxfCode.Start, "INSERT"), 0)
        ' The application-name filter matches only blocks that carry xdata under exactly this
        ' name. This is the same name that GetXDataForApplication reads below.
        acFilType.SetValue(New Teigha.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, ("SolvoZa")), 1)


        Dim acrSelFtr As SelectionFilter

        acrSelFtr = New SelectionFilter(acFilType)

        Dim acrSSPrompt As PromptSelectionResult
        ' The user picks objects interactively, and the filter silently drops anything that does
        ' not match. Any status other than OK, such as a cancel, goes to the Else branch, which
        ' leaves the procedure.
        acrSSPrompt = doc.Editor.GetSelection(acrSelFtr)

        If acrSSPrompt.Status = PromptStatus.OK Then

            ' One transaction covers reading every selected block and the possible registration of
            ' the application name. The Commit at the end is what keeps that registration in the
            ' drawing.
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()

                Dim acSSet As SelectionSet = acrSSPrompt.Value
                ' Step through the objects in the selection set
                Dim idColl As New ObjectIdCollection()
                ' Makes a collection of the selected IDs so the loop can open each one through the
                ' transaction.
                idColl = New Teigha.DatabaseServices.ObjectIdCollection((acSSet.GetObjectIds()))
                ' These counters only tell the first appended fixture from later ones, so the
                ' lists never start with a separator. Each counter ends equal to the number of
                ' blocks added to its total.
                Dim zbir_voda_SA As Integer = 0
                Dim zbir_voda_TV As Integer = 0


                ' Blocks are processed in the order the selection set returns them, and that order
                ' decides the order of names and loads in the lists.
                For Each acSSObj As ObjectId In idColl

                    ' Check to make sure a valid SelectionObject object was returned
                    Dim acEnt As Entity = acTrans.GetObject(acSSObj, OpenMode.ForRead)

                    ' The filter already admits only INSERT entities; this test also guards the
                    ' cast to BlockReference.
                    If TypeOf (acEnt) Is BlockReference Then
                        Dim acBlkRef As BlockReference = acEnt

                        ' Open the AppName table in read mode.

                        Dim acRegAppTbl As RegAppTable
                        ' Opened for read on every pass; it is promoted to write only when the
                        ' record is missing.
                        acRegAppTbl = acTrans.GetObject(db.RegAppTableId,
                                                        OpenMode.ForRead)


                        ' See if the SolvoZa Regapp is present.

                        If acRegAppTbl.Has("SolvoZa") = False Then
                            ' UpgradeOpen is needed because Add requires write access. Once the
                            ' record is added, later passes find it with Has and skip this block.
                            acRegAppTbl.UpgradeOpen()
                            Dim acRegAppTblRec As New RegAppTableRecord
                            acRegAppTblRec.Name = "SolvoZa"
                            acRegAppTbl.Add(acRegAppTblRec)
                            ' Registering the new record with the transaction lets Commit write it
                            ' to the database together with everything else.
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                        End If
                        ' Resetting all fifteen strings per block keeps a short xdata list from
                        ' inheriting values from the previous block.
                        H_ = "0" : R1_ = "0" : R2_ = "0" : R3_ = "0" : R4_ = "0" : RT1_ = "0" : RT2_ = "0"
                        koja_je_cijev = "0" : vel_ = "0" : povrsina = "0" : duzina_ = "0"
                        str_4 = "0" : str_5 = "0" : str_6 = "0" : str_7 = "0"
                        ' kk is the position inside the result buffer. Position 0 is never copied,
                        ' because in a buffer for one application the first entry is the
                        ' application name, so data starts at 1.
                        Dim kk As Integer = 0
                        ' Returns only the entries registered under "SolvoZa", so data from other
                        ' applications on the same block does not shift the positions.
                        Dim contentResBuf As ResultBuffer = acBlkRef.GetXDataForApplication("SolvoZa")
                        ' Every entry is turned into text with ToString whatever its type code, so
                        ' numbers stored as reals follow the current culture's separator at this
                        ' point.
                        For Each resbuf_ As TypedValue In contentResBuf

                            If kk = 1 Then
                                H_ = resbuf_.Value.ToString()
                            End If

                            If kk = 2 Then
                                R1_ = resbuf_.Value.ToString()
                            End If
                            If kk = 3 Then
                                R2_ = resbuf_.Value.ToString()
                            End If
                            If kk = 4 Then
                                R3_ = resbuf_.Value.ToString()
                            End If
                            If kk = 5 Then
                                R4_ = resbuf_.Value.ToString()
                            End If
                            If kk = 6 Then
                                RT1_ = resbuf_.Value.ToString()
                            End If
                            If kk = 7 Then
                                RT2_ = resbuf_.Value.ToString()
                            End If


                            If kk = 8 Then
                                koja_je_cijev = resbuf_.Value.ToString()
                            End If

                            If kk = 9 Then
                                vel_ = resbuf_.Value.ToString()
                            End If

                            If kk = 10 Then
                                ' Position 10 is an explicit load for the fixture. When it is
                                ' anything other than the exact text "0", it replaces the default
                                ' load for the fixture name.
                                povrsina = resbuf_.Value.ToString()
                            End If
                            If kk = 11 Then
                                duzina_ = resbuf_.Value.ToString()
                            End If

                            If kk = 12 Then
                                str_4 = resbuf_.Value.ToString()
                            End If
                            If kk = 13 Then
                                str_5 = resbuf_.Value.ToString()
                            End If
                            If kk = 14 Then
                                str_6 = resbuf_.Value.ToString()
                            End If
                            If kk = 15 Then
                                str_7 = resbuf_.Value.ToString()
                            End If


                            ' kk advances after all checks, so entries at position 16 and beyond
                            ' are read but never stored.
                            kk = kk + 1
                        Next


                        ' 0.6 formatted with the current culture gives "0.6" or "0,6", and Mid
                        ' picks its second character, which is the culture's decimal separator.
                        ' This lets strings written under either convention be converted by the
                        ' culture-dependent String-to-Double conversion below.
                        Dim vrjednost = 0.6
                        ' Dot culture: a stored "0,75" becomes "0.75", which then converts to
                        ' 0.75.
                        If Mid(vrjednost.ToString, 2, 1) = "." Then
                            H_ = H_.Replace(",", ".")
                            R1_ = R1_.Replace(",", ".")
                            R2_ = R2_.Replace(",", ".")
                            R3_ = R3_.Replace(",", ".")
                            R4_ = R4_.Replace(",", ".")
                            RT1_ = RT1_.Replace(",", ".")
                            RT2_ = RT2_.Replace(",", ".")
                            koja_je_cijev = koja_je_cijev.Replace(",", ".")
                            vel_ = vel_.Replace(",", ".")
                            povrsina = povrsina.Replace(",", ".")
                            duzina_ = duzina_.Replace(",", ".")
                            str_4 = str_4.Replace(",", ".")
                            str_5 = str_5.Replace(",", ".")
                            str_6 = str_6.Replace(",", ".")
                            str_7 = str_7.Replace(",", ".")
                        End If

                        ' Comma culture: a stored "0.75" becomes "0,75". Only one of the two
                        ' branches can run, because the separator is a single character.
                        If Mid(vrjednost.ToString, 2, 1) = "," Then
                            H_ = H_.Replace(".", ",")
                            R1_ = R1_.Replace(".", ",")
                            R2_ = R2_.Replace(".", ",")
                            R3_ = R3_.Replace(".", ",")
                            R4_ = R4_.Replace(".", ",")
                            RT1_ = RT1_.Replace(".", ",")
                            RT2_ = RT2_.Replace(".", ",")
                            koja_je_cijev = koja_je_cijev.Replace(".", ",")
                            vel_ = vel_.Replace(".", ",")
                            povrsina = povrsina.Replace(".", ",")
                            duzina_ = duzina_.Replace(".", ",")
                            str_4 = str_4.Replace(".", ",")
                            str_5 = str_5.Replace(".", ",")
                            str_6 = str_6.Replace(".", ",")
                            str_7 = str_7.Replace(".", ",")
                        End If


                        ' Fixture names of the first group, compared by exact string equality.
                        ' Default loads when the area text is "0" are 0.25 for WC, PISOAR and
                        ' BIDE; 0.5 for UMIVAONIK; 1 for TUS, KADA, JAKUZZI, SUDOPER and
                        ' TROCADERO; 1.5 for VES_MASINA and SUD_MASINA; and 2.5 for HOLENDER.
                        ' Names outside this list add nothing to either total.
                        If R1_ = "WC" Or R1_ = "PISOAR" Or R1_ = "BIDE" Or R1_ = "TUS" Or R1_ = "KADA" Or R1_ = "JAKUZZI" Or R1_ = "UMIVAONIK" Or R1_ = "VES_MASINA" Or R1_ = "SUD_MASINA" Or R1_ = "SUDOPER" Or R1_ = "TROCADERO" Or R1_ = "HOLENDER" Then

                            ' The test compares text, so only the exact string "0" selects the
                            ' default. A text such as "0.0" is converted and gives a load of 0.
                            ' Assigning povrsina to the Double uses an implicit culture-aware
                            ' conversion; non-numeric text throws, which leaves the Using block
                            ' without committing.
                            If R1_ = "WC" Then
                                If povrsina = "0" Then
                                    CZ_ = 0.25
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "PISOAR" Then
                                If povrsina = "0" Then
                                    CZ_ = 0.25
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "BIDE" Then
                                If povrsina = "0" Then
                                    CZ_ = 0.25
                                Else
                                    CZ_ = povrsina
                                End If
                            End If

                            If R1_ = "TUS" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If

                            End If

                            If R1_ = "KADA" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "JAKUZZI" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "UMIVAONIK" Then
                                If povrsina = "0" Then
                                    CZ_ = 0.5
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "VES_MASINA" Then
                                If povrsina = "0" Then
                                    CZ_ = 1.5
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "SUD_MASINA" Then
                                If povrsina = "0" Then
                                    CZ_ = 1.5
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "SUDOPER" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "TROCADERO" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "HOLENDER" Then
                                If povrsina = "0" Then
                                    CZ_ = 2.5
                                Else
                                    CZ_ = povrsina
                                End If
                            End If

                            ' The first fixture starts the lists and the sum; later fixtures
                            ' append with ";" and add to Q_s_.
                            If zbir_voda_SA = 0 Then
                                koja_je = R1_
                                Prot = CZ_.ToString
                                Q_s_ = CZ_
                            Else
                                koja_je = koja_je + ";" + R1_
                                Prot = Prot + ";" + CZ_.ToString
                                Q_s_ = Q_s_ + CZ_
                            End If

                            zbir_voda_SA = zbir_voda_SA + 1

                        End If


                        ' Second group: the seven names that also feed the "Tv" and "Cv" totals.
                        ' WC, PISOAR, VES_MASINA, SUD_MASINA and HOLENDER count only toward Q_s_.
                        ' Each default here matches the first group, so a block in this subset
                        ' adds the same load to both totals.
                        If R1_ = "BIDE" Or R1_ = "TUS" Or R1_ = "KADA" Or R1_ = "JAKUZZI" Or R1_ = "UMIVAONIK" Or R1_ = "SUDOPER" Or R1_ = "TROCADERO" Then

                            If R1_ = "BIDE" Then
                                If povrsina = "0" Then
                                    CZ_ = 0.25
                                Else
                                    CZ_ = povrsina
                                End If

                            End If

                            If R1_ = "TUS" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If

                            If R1_ = "KADA" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "JAKUZZI" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "UMIVAONIK" Then
                                If povrsina = "0" Then
                                    CZ_ = 0.5
                                Else
                                    CZ_ = povrsina
                                End If
                            End If

                            If R1_ = "SUDOPER" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If
                            If R1_ = "TROCADERO" Then
                                If povrsina = "0" Then
                                    CZ_ = 1
                                Else
                                    CZ_ = povrsina
                                End If
                            End If


                            ' Same first-versus-later rule as for the first group, applied to the
                            ' subset lists and Q_s_tv.
                            If zbir_voda_TV = 0 Then
                                koja_je_tv = R1_
                                Prot_tv = CZ_.ToString
                                Q_s_tv = CZ_
                            Else
                                koja_je_tv = koja_je_tv + ";" + R1_
                                Prot_tv = Prot_tv + ";" + CZ_.ToString
                                Q_s_tv = Q_s_tv + CZ_
                            End If
                            zbir_voda_TV = zbir_voda_TV + 1
                        End If

                    End If

                Next

                ' Committing before the sizing phase keeps any added application-name record.
                ' Everything after the Using block works only on the locals filled above.
                acTrans.Commit()
                acTrans.Dispose()
            End Using
        Else
            ' Leaving here means a cancelled or empty selection reads no palette state and draws
            ' nothing.
            Exit Sub
        End If

        ' If none of the three network checkboxes is ticked, the totals are computed and then
        ' discarded without drawing.
        If mypalleteWD.CheckBox8.Checked = True Or mypalleteWD.CheckBox9.Checked = True Or mypalleteWD.CheckBox10.Checked = True Then

            ' broja counts the ticked networks, from 1 to 3, and chooses which of the three blocks
            ' below runs. The counts are mutually exclusive, so exactly one block runs.
            Dim broja As Integer = 0

            If mypalleteWD.CheckBox8.Checked = True Then
                broja = broja + 1
            End If
            If mypalleteWD.CheckBox9.Checked = True Then
                broja = broja + 1
            End If
            If mypalleteWD.CheckBox10.Checked = True Then
                broja = broja + 1
            End If

            ''''jedan protok
            If broja = 1 Then
                ' Defaults for the single-network case. One of the three branches always
                ' overwrites them, because exactly one checkbox is ticked when broja is 1.
                Dim koja_je_cijev_iz_dimlista_ As String = "Hv"
                Dim koja_je2_iz_dimlista_ As String = ""
                Dim koja_je3_iz_dimlista_ As String = ""
                Dim Q_total_iz_dimlista_ As Double = 0

                Dim brzina_ As Double = 0
                Dim promjer_cijevi_ As String = "20"
                Dim profil_ As String = "d20"
                Dim kom_ As String = "1"

                ' The "Hv" network uses Q_s_, the total over all twelve fixture names, together
                ' with the value of NumericUpDown2.
                If mypalleteWD.CheckBox8.Checked = True Then

                    ' kom_ carries the spinner value as text to the drawing call.
                    kom_ = mypalleteWD.NumericUpDown2.Value.ToString
                    koja_je_cijev_iz_dimlista_ = "Hv"
                    Q_total_iz_dimlista_ = Q_s_
                    koja_je2_iz_dimlista_ = koja_je
                    koja_je3_iz_dimlista_ = Prot

                    ' brzina_ = 0.25·√ΣCZ. For example, a total load of 4 gives 0.25·2 = 0.5, and
                    ' a total of 0 gives 0.
                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    ' Q_teorijsko is 4·brzina_, which equals √ΣCZ. With a total of 4 it is 2.
                    Dim Q_teorijsko = 4 * brzina_
                    ' The spinner value times π times 1000. With a spinner value of 1 this is
                    ' about 3141.59. A spinner value of 0 makes the divisor 0, so the division
                    ' gives infinity, which lands on the largest size. If the total load is also
                    ' 0, the division gives NaN, which fails every threshold and stays at the
                    ' smallest size.
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown2.Value) * PI * 1000
                    ' Together with the next line, this is the circle-area relation d =
                    ' √(4·q/(π·v)) with q = brzina_ and v = the spinner value, with a factor of
                    ' 1000 under the root and another outside it. Continuing the example: 2 /
                    ' 3141.59 ≈ 0.00063662.
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    ' √0.00063662 ≈ 0.025231, times 1000 gives 25.23.
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    ' Rounding happens before the threshold tests, so a computed 16.204 counts as
                    ' 16.2 and stays at size "20".
                    promjer_12 = Math.Round(promjer_12, 2)
                    ' brzina_ is rounded only after its unrounded value has fed the diameter, so
                    ' the rounding affects only what is drawn.
                    brzina_ = Math.Round(brzina_, 3)
                    ' The thresholds rise and each test overwrites the previous result, so the
                    ' last threshold strictly exceeded wins. 25.23 passes 16.2 and 20.4 but not
                    ' 26.2, so the size is "32". A value of exactly 20.4 stays at "25".
                    promjer_cijevi_ = "20"
                    If promjer_12 > 16.2 Then
                        promjer_cijevi_ = "25"
                    End If

                    If promjer_12 > 20.4 Then
                        promjer_cijevi_ = "32"
                    End If
                    If promjer_12 > 26.2 Then
                        promjer_cijevi_ = "40"
                    End If
                    If promjer_12 > 32.6 Then
                        promjer_cijevi_ = "50"
                    End If
                    If promjer_12 > 40.8 Then
                        promjer_cijevi_ = "63"
                    End If
                    If promjer_12 > 51.4 Then
                        promjer_cijevi_ = "75"
                    End If
                    If promjer_12 > 61.4 Then
                        promjer_cijevi_ = "90"
                    End If
                    If promjer_12 > 73.6 Then
                        promjer_cijevi_ = "110"
                    End If
                    If promjer_12 > 90 Then
                        promjer_cijevi_ = "125"
                    End If
                    If promjer_12 > 102.2 Then
                        promjer_cijevi_ = "140"
                    End If
                    ' Sizes have no upper cap: anything above 114.6, including infinity, ends at
                    ' "160".
                    If promjer_12 > 114.6 Then
                        promjer_cijevi_ = "160"
                    End If

                    ' The profile label is the shared constant followed by the nominal size, for
                    ' example the constant plus "32" for the worked example.
                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_

                ElseIf mypalleteWD.CheckBox9.Checked = True Then
                    kom_ = mypalleteWD.NumericUpDown3.Value.ToString
                    koja_je_cijev_iz_dimlista_ = "Tv"
                    Q_total_iz_dimlista_ = Q_s_tv
                    koja_je2_iz_dimlista_ = koja_je_tv
                    koja_je3_iz_dimlista_ = Prot_tv

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown3.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    If promjer_12 > 16.2 Then
                        promjer_cijevi_ = "25"
                    End If

                    If promjer_12 > 20.4 Then
                        promjer_cijevi_ = "32"
                    End If
                    If promjer_12 > 26.2 Then
                        promjer_cijevi_ = "40"
                    End If
                    If promjer_12 > 32.6 Then
                        promjer_cijevi_ = "50"
                    End If
                    If promjer_12 > 40.8 Then
                        promjer_cijevi_ = "63"
                    End If
                    If promjer_12 > 51.4 Then
                        promjer_cijevi_ = "75"
                    End If
                    If promjer_12 > 61.4 Then
                        promjer_cijevi_ = "90"
                    End If
                    If promjer_12 > 73.6 Then
                        promjer_cijevi_ = "110"
                    End If
                    If promjer_12 > 90 Then
                        promjer_cijevi_ = "125"
                    End If
                    If promjer_12 > 102.2 Then
                        promjer_cijevi_ = "140"
                    End If
                    If promjer_12 > 114.6 Then
                        promjer_cijevi_ = "160"
                    End If

                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_

                ElseIf mypalleteWD.CheckBox10.Checked = True Then
                    ' The "Cv" network uses the same subset total as "Tv" and the value of
                    ' NumericUpDown4, so the two differ only through their spinner values and the
                    ' CheckBox11 ladder.
                    koja_je_cijev_iz_dimlista_ = "Cv"
                    kom_ = mypalleteWD.NumericUpDown4.Value.ToString
                    Q_total_iz_dimlista_ = Q_s_tv
                    koja_je2_iz_dimlista_ = koja_je_tv
                    koja_je3_iz_dimlista_ = Prot_tv

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown4.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    ' CheckBox11 chooses the ladder for "Cv" only. Unchecked, it matches the other
                    ' networks. Checked, every band gives the next smaller size.
                    If mypalleteWD.CheckBox11.Checked = False Then
                        If promjer_12 > 16.2 Then
                            promjer_cijevi_ = "25"
                        End If
                        If promjer_12 > 20.4 Then
                            promjer_cijevi_ = "32"
                        End If
                        If promjer_12 > 26.2 Then
                            promjer_cijevi_ = "40"
                        End If
                        If promjer_12 > 32.6 Then
                            promjer_cijevi_ = "50"
                        End If
                        If promjer_12 > 40.8 Then
                            promjer_cijevi_ = "63"
                        End If
                        If promjer_12 > 51.4 Then
                            promjer_cijevi_ = "75"
                        End If
                        If promjer_12 > 61.4 Then
                            promjer_cijevi_ = "90"
                        End If
                        If promjer_12 > 73.6 Then
                            promjer_cijevi_ = "110"
                        End If
                        If promjer_12 > 90 Then
                            promjer_cijevi_ = "125"
                        End If
                        If promjer_12 > 102.2 Then
                            promjer_cijevi_ = "140"
                        End If
                        If promjer_12 > 114.6 Then
                            promjer_cijevi_ = "160"

                        End If
                    Else

                        ' Shifted ladder: 25.23 gives "25" instead of "32", anything up to 20.4
                        ' stays "20", and the largest size reachable is "140".
                        If promjer_12 > 16.2 Then
                            promjer_cijevi_ = "20"
                        End If
                        If promjer_12 > 20.4 Then
                            promjer_cijevi_ = "25"
                        End If
                        If promjer_12 > 26.2 Then
                            promjer_cijevi_ = "32"
                        End If
                        If promjer_12 > 32.6 Then
                            promjer_cijevi_ = "40"
                        End If
                        If promjer_12 > 40.8 Then
                            promjer_cijevi_ = "50"
                        End If
                        If promjer_12 > 51.4 Then
                            promjer_cijevi_ = "63"
                        End If
                        If promjer_12 > 61.4 Then
                            promjer_cijevi_ = "75"
                        End If
                        If promjer_12 > 73.6 Then
                            promjer_cijevi_ = "90"
                        End If
                        If promjer_12 > 90 Then
                            promjer_cijevi_ = "110"
                        End If
                        If promjer_12 > 102.2 Then
                            promjer_cijevi_ = "125"
                        End If
                        If promjer_12 > 114.6 Then
                            promjer_cijevi_ = "140"
                        End If
                    End If
                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_
                End If

                ' Single-network case: always drawn with crtaj_oznaku_protoka1, with the chosen
                ' network's speed, profile, name list, load list, total, label, spinner text and
                ' nominal size.
                crtaj_oznaku_protoka1(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, kom_, promjer_cijevi_)

            End If

            ' Two networks: the branches run in the fixed order Hv, Tv, Cv. The first ticked
            ' network is drawn with crtaj_oznaku_protoka1 and the second with
            ' crtaj_oznaku_protoka2.
            If broja = 2 Then

                ' Shared by all three branches. Each branch reassigns every one of them before its
                ' drawing call, so nothing carries over from the earlier branch.
                Dim koja_je_cijev_iz_dimlista_ As String = "Hv"
                Dim koja_je3_iz_dimlista_ As String = ""
                Dim koja_je2_iz_dimlista_ As String = ""
                Dim Q_total_iz_dimlista_ As Double = 0

                Dim brzina_ As Double = 0
                Dim promjer_cijevi_ As String = "20"
                Dim profil_ As String = "d20"


                If mypalleteWD.CheckBox8.Checked = True Then
                    koja_je_cijev_iz_dimlista_ = "Hv"
                    Q_total_iz_dimlista_ = Q_s_
                    koja_je2_iz_dimlista_ = koja_je
                    koja_je3_iz_dimlista_ = Prot

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown2.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    If promjer_12 > 16.2 Then
                        promjer_cijevi_ = "25"
                    End If

                    If promjer_12 > 20.4 Then
                        promjer_cijevi_ = "32"
                    End If
                    If promjer_12 > 26.2 Then
                        promjer_cijevi_ = "40"
                    End If
                    If promjer_12 > 32.6 Then
                        promjer_cijevi_ = "50"
                    End If
                    If promjer_12 > 40.8 Then
                        promjer_cijevi_ = "63"
                    End If
                    If promjer_12 > 51.4 Then
                        promjer_cijevi_ = "75"
                    End If
                    If promjer_12 > 61.4 Then
                        promjer_cijevi_ = "90"
                    End If
                    If promjer_12 > 73.6 Then
                        promjer_cijevi_ = "110"
                    End If
                    If promjer_12 > 90 Then
                        promjer_cijevi_ = "125"
                    End If
                    If promjer_12 > 102.2 Then
                        promjer_cijevi_ = "140"
                    End If
                    If promjer_12 > 114.6 Then
                        promjer_cijevi_ = "160"
                    End If

                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_


                    ' "Hv" is always first when ticked, so it always uses crtaj_oznaku_protoka1.
                    ' The spinner text is passed directly instead of through kom_.
                    crtaj_oznaku_protoka1(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, mypalleteWD.NumericUpDown2.Value.ToString, promjer_cijevi_)

                End If

                If mypalleteWD.CheckBox9.Checked = True Then

                    koja_je_cijev_iz_dimlista_ = "Tv"
                    Q_total_iz_dimlista_ = Q_s_tv
                    koja_je2_iz_dimlista_ = koja_je_tv
                    koja_je3_iz_dimlista_ = Prot_tv

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown3.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    If promjer_12 > 16.2 Then
                        promjer_cijevi_ = "25"
                    End If

                    If promjer_12 > 20.4 Then
                        promjer_cijevi_ = "32"
                    End If
                    If promjer_12 > 26.2 Then
                        promjer_cijevi_ = "40"
                    End If
                    If promjer_12 > 32.6 Then
                        promjer_cijevi_ = "50"
                    End If
                    If promjer_12 > 40.8 Then
                        promjer_cijevi_ = "63"
                    End If
                    If promjer_12 > 51.4 Then
                        promjer_cijevi_ = "75"
                    End If
                    If promjer_12 > 61.4 Then
                        promjer_cijevi_ = "90"
                    End If
                    If promjer_12 > 73.6 Then
                        promjer_cijevi_ = "110"
                    End If
                    If promjer_12 > 90 Then
                        promjer_cijevi_ = "125"
                    End If
                    If promjer_12 > 102.2 Then
                        promjer_cijevi_ = "140"
                    End If
                    If promjer_12 > 114.6 Then
                        promjer_cijevi_ = "160"
                    End If

                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_

                    ' "Tv" is second when "Hv" is also ticked, which calls crtaj_oznaku_protoka2.
                    ' When "Tv" and "Cv" are the ticked pair, "Tv" is first and calls
                    ' crtaj_oznaku_protoka1.
                    If mypalleteWD.CheckBox8.Checked = True Then

                        crtaj_oznaku_protoka2(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, mypalleteWD.NumericUpDown3.Value.ToString, promjer_cijevi_)
                    Else

                        crtaj_oznaku_protoka1(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, mypalleteWD.NumericUpDown3.Value.ToString, promjer_cijevi_)
                    End If


                End If

                ' With two networks ticked, "Cv" can only be the second one, because one of the
                ' other two must also be ticked.
                If mypalleteWD.CheckBox10.Checked = True Then

                    koja_je_cijev_iz_dimlista_ = "Cv"
                    Q_total_iz_dimlista_ = Q_s_tv
                    koja_je2_iz_dimlista_ = koja_je_tv
                    koja_je3_iz_dimlista_ = Prot_tv

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown4.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    ' Same CheckBox11 ladder choice as in the single-network case.
                    If mypalleteWD.CheckBox11.Checked = False Then
                        If promjer_12 > 16.2 Then
                            promjer_cijevi_ = "25"
                        End If
                        If promjer_12 > 20.4 Then
                            promjer_cijevi_ = "32"
                        End If
                        If promjer_12 > 26.2 Then
                            promjer_cijevi_ = "40"
                        End If
                        If promjer_12 > 32.6 Then
                            promjer_cijevi_ = "50"
                        End If
                        If promjer_12 > 40.8 Then
                            promjer_cijevi_ = "63"
                        End If
                        If promjer_12 > 51.4 Then
                            promjer_cijevi_ = "75"
                        End If
                        If promjer_12 > 61.4 Then
                            promjer_cijevi_ = "90"
                        End If
                        If promjer_12 > 73.6 Then
                            promjer_cijevi_ = "110"
                        End If
                        If promjer_12 > 90 Then
                            promjer_cijevi_ = "125"
                        End If
                        If promjer_12 > 102.2 Then
                            promjer_cijevi_ = "140"
                        End If
                        If promjer_12 > 114.6 Then
                            promjer_cijevi_ = "160"

                        End If
                    Else
                        ' Checked CheckBox11: every band is one size smaller, topping out at
                        ' "140".
                        If promjer_12 > 16.2 Then
                            promjer_cijevi_ = "20"
                        End If
                        If promjer_12 > 20.4 Then
                            promjer_cijevi_ = "25"
                        End If
                        If promjer_12 > 26.2 Then
                            promjer_cijevi_ = "32"
                        End If
                        If promjer_12 > 32.6 Then
                            promjer_cijevi_ = "40"
                        End If
                        If promjer_12 > 40.8 Then
                            promjer_cijevi_ = "50"
                        End If
                        If promjer_12 > 51.4 Then
                            promjer_cijevi_ = "63"
                        End If
                        If promjer_12 > 61.4 Then
                            promjer_cijevi_ = "75"
                        End If
                        If promjer_12 > 73.6 Then
                            promjer_cijevi_ = "90"
                        End If
                        If promjer_12 > 90 Then
                            promjer_cijevi_ = "110"
                        End If
                        If promjer_12 > 102.2 Then
                            promjer_cijevi_ = "125"
                        End If
                        If promjer_12 > 114.6 Then
                            promjer_cijevi_ = "140"
                        End If
                    End If
                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_

                    ' Always crtaj_oznaku_protoka2, matching "Cv" being the second network in this
                    ' case.
                    crtaj_oznaku_protoka2(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, mypalleteWD.NumericUpDown4.Value.ToString, promjer_cijevi_)
                End If
            End If

            ' All three networks: "Hv" is drawn with crtaj_oznaku_protoka1, and "Tv" and "Cv" are
            ' each drawn with crtaj_oznaku_protoka2, in that order.
            If broja = 3 Then

                Dim koja_je_cijev_iz_dimlista_ As String = "Hv"
                Dim koja_je3_iz_dimlista_ As String = ""
                Dim koja_je2_iz_dimlista_ As String = ""
                Dim Q_total_iz_dimlista_ As Double = 0

                Dim brzina_ As Double = 0
                Dim promjer_cijevi_ As String = "20"
                Dim profil_ As String = "d20"

                ' Same calculation as the single-network "Hv" branch: Q_s_, NumericUpDown2 and the
                ' standard ladder.
                If mypalleteWD.CheckBox8.Checked = True Then
                    koja_je_cijev_iz_dimlista_ = "Hv"
                    Q_total_iz_dimlista_ = Q_s_
                    koja_je2_iz_dimlista_ = koja_je
                    koja_je3_iz_dimlista_ = Prot

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown2.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    If promjer_12 > 16.2 Then
                        promjer_cijevi_ = "25"
                    End If

                    If promjer_12 > 20.4 Then
                        promjer_cijevi_ = "32"
                    End If
                    If promjer_12 > 26.2 Then
                        promjer_cijevi_ = "40"
                    End If
                    If promjer_12 > 32.6 Then
                        promjer_cijevi_ = "50"
                    End If
                    If promjer_12 > 40.8 Then
                        promjer_cijevi_ = "63"
                    End If
                    If promjer_12 > 51.4 Then
                        promjer_cijevi_ = "75"
                    End If
                    If promjer_12 > 61.4 Then
                        promjer_cijevi_ = "90"
                    End If
                    If promjer_12 > 73.6 Then
                        promjer_cijevi_ = "110"
                    End If
                    If promjer_12 > 90 Then
                        promjer_cijevi_ = "125"
                    End If
                    If promjer_12 > 102.2 Then
                        promjer_cijevi_ = "140"
                    End If
                    If promjer_12 > 114.6 Then
                        promjer_cijevi_ = "160"
                    End If

                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_


                    ' "Hv" is first, so it is drawn with crtaj_oznaku_protoka1.
                    crtaj_oznaku_protoka1(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, mypalleteWD.NumericUpDown2.Value.ToString, promjer_cijevi_)


                End If

                ' Subset total with NumericUpDown3. The worked example with a total of 4 and a
                ' spinner value of 1 again gives 25.23 and size "32".
                If mypalleteWD.CheckBox9.Checked = True Then
                    koja_je_cijev_iz_dimlista_ = "Tv"
                    Q_total_iz_dimlista_ = Q_s_tv
                    koja_je2_iz_dimlista_ = koja_je_tv
                    koja_je3_iz_dimlista_ = Prot_tv

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown3.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    If promjer_12 > 16.2 Then
                        promjer_cijevi_ = "25"
                    End If

                    If promjer_12 > 20.4 Then
                        promjer_cijevi_ = "32"
                    End If
                    If promjer_12 > 26.2 Then
                        promjer_cijevi_ = "40"
                    End If
                    If promjer_12 > 32.6 Then
                        promjer_cijevi_ = "50"
                    End If
                    If promjer_12 > 40.8 Then
                        promjer_cijevi_ = "63"
                    End If
                    If promjer_12 > 51.4 Then
                        promjer_cijevi_ = "75"
                    End If
                    If promjer_12 > 61.4 Then
                        promjer_cijevi_ = "90"
                    End If
                    If promjer_12 > 73.6 Then
                        promjer_cijevi_ = "110"
                    End If
                    If promjer_12 > 90 Then
                        promjer_cijevi_ = "125"
                    End If
                    If promjer_12 > 102.2 Then
                        promjer_cijevi_ = "140"
                    End If
                    If promjer_12 > 114.6 Then
                        promjer_cijevi_ = "160"
                    End If

                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_


                    ' With all three ticked, "Tv" is never first, so it is drawn with
                    ' crtaj_oznaku_protoka2.
                    crtaj_oznaku_protoka2(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, mypalleteWD.NumericUpDown3.Value.ToString, promjer_cijevi_)

                End If

                ' Subset total with NumericUpDown4, and CheckBox11 again chooses between the
                ' standard and the shifted ladder.
                If mypalleteWD.CheckBox10.Checked = True Then
                    koja_je_cijev_iz_dimlista_ = "Cv"
                    Q_total_iz_dimlista_ = Q_s_tv
                    koja_je2_iz_dimlista_ = koja_je_tv
                    koja_je3_iz_dimlista_ = Prot_tv

                    brzina_ = 0.25 * Math.Sqrt(Q_total_iz_dimlista_)

                    Dim Q_teorijsko = 4 * brzina_
                    Dim Q_ = Convert.ToDouble(mypalleteWD.NumericUpDown4.Value) * PI * 1000
                    Dim promjer_ As Double = Q_teorijsko / Q_
                    Dim promjer_12 As Double = Math.Sqrt(promjer_) * 1000
                    promjer_12 = Math.Round(promjer_12, 2)
                    brzina_ = Math.Round(brzina_, 3)
                    promjer_cijevi_ = "20"
                    ' Unchecked gives the same ladder as the other networks; checked gives one
                    ' size smaller per band.
                    If mypalleteWD.CheckBox11.Checked = False Then
                        If promjer_12 > 16.2 Then
                            promjer_cijevi_ = "25"
                        End If
                        If promjer_12 > 20.4 Then
                            promjer_cijevi_ = "32"
                        End If
                        If promjer_12 > 26.2 Then
                            promjer_cijevi_ = "40"
                        End If
                        If promjer_12 > 32.6 Then
                            promjer_cijevi_ = "50"
                        End If
                        If promjer_12 > 40.8 Then
                            promjer_cijevi_ = "63"
                        End If
                        If promjer_12 > 51.4 Then
                            promjer_cijevi_ = "75"
                        End If
                        If promjer_12 > 61.4 Then
                            promjer_cijevi_ = "90"
                        End If
                        If promjer_12 > 73.6 Then
                            promjer_cijevi_ = "110"
                        End If
                        If promjer_12 > 90 Then
                            promjer_cijevi_ = "125"
                        End If
                        If promjer_12 > 102.2 Then
                            promjer_cijevi_ = "140"
                        End If
                        If promjer_12 > 114.6 Then
                            promjer_cijevi_ = "160"

                        End If
                    Else
                        ' Shifted ladder, as in the other "Cv" branches: up to 20.4 gives "20",
                        ' and the largest size is "140".
                        If promjer_12 > 16.2 Then
                            promjer_cijevi_ = "20"
                        End If
                        If promjer_12 > 20.4 Then
                            promjer_cijevi_ = "25"
                        End If
                        If promjer_12 > 26.2 Then
                            promjer_cijevi_ = "32"
                        End If
                        If promjer_12 > 32.6 Then
                            promjer_cijevi_ = "40"
                        End If
                        If promjer_12 > 40.8 Then
                            promjer_cijevi_ = "50"
                        End If
                        If promjer_12 > 51.4 Then
                            promjer_cijevi_ = "63"
                        End If
                        If promjer_12 > 61.4 Then
                            promjer_cijevi_ = "75"
                        End If
                        If promjer_12 > 73.6 Then
                            promjer_cijevi_ = "90"
                        End If
                        If promjer_12 > 90 Then
                            promjer_cijevi_ = "110"
                        End If
                        If promjer_12 > 102.2 Then
                            promjer_cijevi_ = "125"
                        End If
                        If promjer_12 > 114.6 Then
                            promjer_cijevi_ = "140"
                        End If
                    End If
                    profil_ = CIJEV_SUFIKS_PROFILA_SAN + promjer_cijevi_

                    ' The last call of the three, drawn with crtaj_oznaku_protoka2 like "Tv"
                    ' before it.
                    crtaj_oznaku_protoka2(brzina_, profil_, koja_je2_iz_dimlista_, koja_je3_iz_dimlista_, Q_total_iz_dimlista_, koja_je_cijev_iz_dimlista_, mypalleteWD.NumericUpDown4.Value.ToString, promjer_cijevi_)


                End If

            End If

        End If

    End Sub

End Module
