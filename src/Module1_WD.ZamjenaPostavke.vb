' Swaps paired pipe lines, rewrites pipe length labels and loads the drawing settings from
' WDdllv04 into module-level values. zamjeni_cijevi reads the picked line's "SolvoZa" xdata and
' builds a partner regapp name by flipping the HL/TL prefix. It finds the partners with a
' drawing-wide xdata filter and exchanges endpoints with them inside one transaction, held under a
' document lock. Its length limit and its final gasi_lejere call depend on TEKST_MIN_DULJINA_SHEMA
' and INT_GASI_LEJERE, which OCITAVANJE_POSTAVKA fills. PROVJERI_POSTAVKE calls
' OCITAVANJE_POSTAVKA only while TEKST_VEL_TEKSTA is still 0, so it acts as a lazy first load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.ExtensionLoader
Imports System.ComponentModel
Imports System.Windows

Partial Module Module1_WD

    ''' <summary>
    ''' Swaps a short hot- or cold-water pipe line with its paired line(s) by exchanging endpoints.
    ''' The pairing comes from the picked line's "SolvoZa" xdata, not from geometry.
    ''' </summary>
    Public Sub zamjeni_cijevi()
        ' With On Error Resume Next a failing statement is skipped and execution goes on at the
        ' next one. Failures below therefore surface only where Err.Number is checked explicitly,
        ' which is in the partner loop.
        On Error Resume Next
        Call KREIRAJ_POTREBNE_LEJERE()
        ' broj4 to broj18 hold xdata values 1 to 15 as strings. Each starts as "0", so a shorter
        ' xdata list leaves the missing slots at "0", and "0" never matches the
        ' "DVIJE_LINIJE"/"TRI_LINIJE" test.
        Dim broj4 As String = "0"
        Dim broj5 As String = "0"
        Dim broj6 As String = "0"
        Dim broj7 As String = "0"
        Dim broj8 As String = "0"
        Dim broj9 As String = "0"
        Dim broj10 As String = "0"
        Dim broj11 As String = "0"
        Dim broj12 As String = "0"
        Dim broj13 As String = "0"
        Dim broj14 As String = "0"
        Dim broj15 As String = "0"
        Dim broj16 As String = "0"
        Dim broj17 As String = "0"
        Dim broj18 As String = "0"
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim oznacena_linija As Object
        Dim oEnt_ln As Entity
        Dim peo As New PromptEntityOptions(vbLf & "Oznacite hladni ili topli vod:")
        Dim ed As Editor = doc.Editor
        peo.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        ' Passing True as the exact-match flag admits Line itself and not classes derived from it.
        peo.AddAllowedClass(GetType(Line), True)
        oznacena_linija = ed.GetEntity(peo)

        ' Every prompt outcome ends in the same optional gasi_lejere call, and only the OK branch
        ' does any work. The early Exit Sub paths inside it return before that call.
        Select Case oznacena_linija.status
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.OK
                ' The lock and the transaction are both Using-scoped, so each Exit Sub below still
                ' releases them. A transaction disposed without Commit rolls back everything done
                ' in it, including a newly registered regapp.
                Using MonlyDocLock As DocumentLock = doc.LockDocument
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        ' ObjectId.GetObject opens through the top transaction, which is tr here,
                        ' so changes to the picked line belong to tr.
                        oEnt_ln = oznacena_linija.objectid.getobject(OpenMode.ForWrite)
                        If TypeOf oEnt_ln Is Line Then
                            Dim oLn As Autodesk.AutoCAD.DatabaseServices.Line = oEnt_ln
                            ' Length is measured in the XY plane only, so Z differences are
                            ' ignored, and the result is rounded to two decimals.
                            Dim a2 As Double = (oLn.StartPoint.X - oLn.EndPoint.X) ^ 2
                            Dim b2 As Double = (oLn.StartPoint.Y - oLn.EndPoint.Y) ^ 2
                            Dim Duljina_linije As Double = Math.Round(Math.Sqrt(a2 + b2), 2)

                            ' Only short pipes qualify. With TEKST_MIN_DULJINA_SHEMA at its
                            ' default 0.4 the limit is 40 drawing units, so a line from (0,0) to
                            ' (30,20), of length 36.06, passes, while one of length 40 or more is
                            ' left alone.
                            If Duljina_linije < TEKST_MIN_DULJINA_SHEMA * 100 Then
                                ' Lines on any layer other than these four hot/cold pipe layers
                                ' fall through with no change and no commit.
                                If oLn.Layer = "SolvoZa_SAN_HL_VOD" Or oLn.Layer = "SolvoZa_TEH_HL_VOD" Or oLn.Layer = "SolvoZa_SAN_TL_VOD" Or oLn.Layer = "SolvoZa_TEH_TL_VOD" Then

                                    'provjera da li postoji reg app u bazi podataka
                                    Dim pRegAppTbl As RegAppTable =
                                            tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                                    ' checks to see if the regapp is already registered
                                    If Not pRegAppTbl.Has("SolvoZa") Then
                                        ' The table was opened ForRead, so it has to be upgraded
                                        ' before Add.
                                        pRegAppTbl.UpgradeOpen()
                                        Dim tblRec As New RegAppTableRecord
                                        tblRec.Name = "SolvoZa"
                                        pRegAppTbl.Add(tblRec)
                                        tr.AddNewlyCreatedDBObject(tblRec, True)
                                    End If

                                    Dim brojac As Int32 = 0
                                    ' Nothing means the line carries no SolvoZa xdata. The sub
                                    ' then leaves without Commit and without the gasi_lejere call.
                                    Dim resBuf As ResultBuffer = oEnt_ln.GetXDataForApplication("SolvoZa")
                                    If resBuf Is Nothing Then
                                        pRegAppTbl.Dispose()
                                        tr.Dispose()
                                        Exit Sub
                                    End If

                                    ' The first entry (brojac 0) is the regapp name itself and is
                                    ' skipped. Entries 1 to 15 go to broj4 to broj18, and anything
                                    ' after the sixteenth entry is ignored.
                                    For Each oTVb In resBuf
                                        If brojac = 1 Then broj4 = oTVb.Value.ToString
                                        If brojac = 2 Then broj5 = oTVb.Value.ToString
                                        If brojac = 3 Then broj6 = oTVb.Value.ToString
                                        If brojac = 4 Then broj7 = oTVb.Value.ToString
                                        If brojac = 5 Then broj8 = oTVb.Value.ToString
                                        If brojac = 6 Then broj9 = oTVb.Value.ToString
                                        If brojac = 7 Then broj10 = oTVb.Value.ToString
                                        If brojac = 8 Then broj11 = oTVb.Value.ToString
                                        If brojac = 9 Then broj12 = oTVb.Value.ToString
                                        If brojac = 10 Then broj13 = oTVb.Value.ToString
                                        If brojac = 11 Then broj14 = oTVb.Value.ToString
                                        If brojac = 12 Then broj15 = oTVb.Value.ToString
                                        If brojac = 13 Then broj16 = oTVb.Value.ToString
                                        If brojac = 14 Then broj17 = oTVb.Value.ToString
                                        If brojac = 15 Then broj18 = oTVb.Value.ToString

                                        brojac += 1
                                    Next
                                    'resolving comma / dot
                                    Dim d As Double = 0.6 'decimal
                                    'replace dot or comma with "," or "." 
                                    If Mid(d.ToString, 2, 1) = "." Then
                                        ' 0.6 formats as "0.6" or "0,6" under the current culture,
                                        ' so its second character is the culture's decimal
                                        ' separator. Every value is rewritten to use it, e.g.
                                        ' "0,5" becomes "0.5" on a "." culture. The pipe code
                                        ' broj4, which names the partner, keeps its dots on a
                                        ' "," culture.
                                        broj4 = broj4.Replace(",", ".")
                                        broj5 = broj5.Replace(",", ".")
                                        broj6 = broj6.Replace(",", ".")
                                        broj7 = broj7.Replace(",", ".")
                                        broj8 = broj8.Replace(",", ".")
                                        broj9 = broj9.Replace(",", ".")
                                        broj10 = broj10.Replace(",", ".")
                                        broj11 = broj11.Replace(",", ".")
                                        broj12 = broj12.Replace(",", ".")
                                        broj13 = broj13.Replace(",", ".")
                                        broj14 = broj14.Replace(",", ".")
                                        broj15 = broj15.Replace(",", ".")
                                        broj16 = broj16.Replace(",", ".")
                                        broj17 = broj17.Replace(",", ".")
                                        broj18 = broj18.Replace(",", ".")
                                    End If
                                    If Mid(d.ToString, 2, 1) = "," Then
                                        broj5 = broj5.Replace(".", ",")
                                        broj6 = broj6.Replace(".", ",")
                                        broj7 = broj7.Replace(".", ",")
                                        broj8 = broj8.Replace(".", ",")
                                        broj9 = broj9.Replace(".", ",")
                                        broj10 = broj10.Replace(".", ",")
                                        broj11 = broj11.Replace(".", ",")
                                        broj12 = broj12.Replace(".", ",")
                                        broj13 = broj13.Replace(".", ",")
                                        broj14 = broj14.Replace(".", ",")
                                        broj15 = broj15.Replace(".", ",")
                                        broj16 = broj16.Replace(".", ",")
                                        broj17 = broj17.Replace(".", ",")
                                        broj18 = broj18.Replace(".", ",")
                                    End If


                                    ' broj8, the fifth value after the regapp name, selects the
                                    ' paired-line mode. Any other value skips the swap, but tr is
                                    ' still committed.
                                    If broj8 = "DVIJE_LINIJE" Or broj8 = "TRI_LINIJE" Then


                                        Dim oznaka_profila_cijevi As String
                                        ' Strips the two-letter prefix: broj4 "HL32" gives "32",
                                        ' and the next step turns it into "TL32", the regapp name
                                        ' the partner must carry.
                                        oznaka_profila_cijevi = Right(broj4, broj4.Length - 2)

                                        If "HL" = Left(broj4, 2) Then
                                            oznaka_profila_cijevi = "TL" & oznaka_profila_cijevi
                                        ElseIf "TL" = Left(broj4, 2) Then
                                            oznaka_profila_cijevi = "HL" & oznaka_profila_cijevi
                                        Else

                                            ' A prefix other than HL or TL leaves without Commit,
                                            ' so tr rolls back when its Using ends and gasi_lejere
                                            ' is not called.
                                            Exit Sub
                                        End If


                                        Dim ids As ObjectIdCollection = New ObjectIdCollection

                                        ' Both conditions must hold, so a match carries xdata
                                        ' under the flipped name and under "SolvoZa_CIJEV".
                                        Dim flt As TypedValue() = New TypedValue(1) {}
                                        flt.SetValue(New TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, oznaka_profila_cijevi), 0)
                                        flt.SetValue(New TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV"), 1)

                                        Dim sf As SelectionFilter
                                        sf = New SelectionFilter(flt)

                                        Dim res8 As PromptSelectionResult
                                        ' SelectAll scans the whole drawing rather than a user
                                        ' pick, so every entity carrying both regapps takes part
                                        ' in the swap.
                                        res8 = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(sf)
                                        If res8.Status = PromptStatus.OK Then
                                            Dim ss8 As SelectionSet = _
                                                res8.Value
                                            ids = New ObjectIdCollection _
                                                (ss8.GetObjectIds())

                                            For Each id4_0 In ids
                                                ' Err is cleared before each open so that the check
                                                ' below sees only this GetObject. If a match is not
                                                ' a Line the cast fails, and the sub leaves without
                                                ' committing, which also drops swaps already done
                                                ' with earlier partners.
                                                Err.Clear()
                                                Dim oyast As Line = tr.GetObject _
                                                (id4_0, OpenMode.ForWrite)
                                                If Err.Number <> 0 Then
                                                    tr.Dispose()
                                                    Exit Sub
                                                End If

                                                ' Endpoints are read fresh from oLn on every pass,
                                                ' so with two partners the swaps chain. For picked
                                                ' line P and partners A then B, P ends at B's old
                                                ' place, A at P's old place and B at A's old place.
                                                Dim start_toc_hlVoda As Point3d = oLn.StartPoint
                                                Dim kraj_toc_hlVoda As Point3d = oLn.EndPoint
                                                Dim start_ovs_ostV As Point3d = oyast.StartPoint
                                                Dim kraj_ovs_ostV As Point3d = oyast.EndPoint
                                                oLn.StartPoint = start_ovs_ostV
                                                oLn.EndPoint = kraj_ovs_ostV
                                                oyast.StartPoint = start_toc_hlVoda
                                                oyast.EndPoint = kraj_toc_hlVoda

                                            Next

                                        End If

                                        ' Commit is also reached when SelectAll found nothing; in
                                        ' that case the only change kept is a regapp registered
                                        ' above.
                                        tr.Commit()

                                        tr.Dispose()
                                    End If

                                End If
                            End If


                        End If
                    End Using
                End Using
                ' INT_GASI_LEJERE comes from the settings, and the value 1, which is also the
                ' default, enables the gasi_lejere call after the command.
                If INT_GASI_LEJERE = 1 Then
                    Call gasi_lejere()
                End If

            Case Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel
                If INT_GASI_LEJERE = 1 Then
                    Call gasi_lejere()
                End If
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.Error
                If INT_GASI_LEJERE = 1 Then
                    Call gasi_lejere()
                End If

            Case Else
                If INT_GASI_LEJERE = 1 Then
                    Call gasi_lejere()
                End If


        End Select

    End Sub

    ''' <summary>
    ''' Rewrites every length label tied to one pipe. A label matches when it has xdata under
    ''' oib_teksta and "SolvoZa_TEKST_CIJEVI_DULJINA" and sits on the pipe layer plus "_TEKST".
    ''' Always returns True.
    ''' </summary>
    Public Function ispravi_profil_cijevi_tekst_DULJINA(ByVal Spoint As Point3d, ByVal Epoint As Point3d, ByVal duljina_cijevi As Double, ByVal STR_profil_cijevi As String, ByVal lejer_cijevi As String, ByVal oib_teksta As String)

        ' Works on the active document's database in a transaction of its own, independent of any
        ' transaction a caller holds.
        Dim dib As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using ol As Transaction = dib.TransactionManager.StartTransaction
            Dim dbk As BlockTable
            dbk = ol.GetObject(dib.BlockTableId, OpenMode.ForRead)


            Dim prostorModela As BlockTableRecord
            prostorModela = ol.GetObject(dbk(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim a1 As Double
            Dim a20 As Double
            Dim duljina4 As Double
            Dim duljina5 As Double


            Dim ids As ObjectIdCollection = New ObjectIdCollection

            ' The filter has three entries, the two regapp names and the layer name, and an entity
            ' must match all of them.
            Dim flt As TypedValue() = New TypedValue(2) {}

            flt.SetValue(New TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, oib_teksta), 0)
            flt.SetValue(New TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, "SolvoZa_TEKST_CIJEVI_DULJINA"), 1)
            ' For example, lejer_cijevi "SolvoZa_SAN_HL_VOD" gives layer
            ' "SolvoZa_SAN_HL_VOD_TEKST".
            flt.SetValue(New TypedValue(DxfCode.LayerName, lejer_cijevi & "_TEKST"), 2)

            Dim sf As SelectionFilter
            sf = New SelectionFilter(flt)

            Dim res8 As PromptSelectionResult
            res8 = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(sf)
            If res8.Status = PromptStatus.OK Then
                Dim ss8 As SelectionSet = _
                    res8.Value
                ids = New ObjectIdCollection _
                    (ss8.GetObjectIds())

                For Each id4_0 In ids
                    ' Each match is cast to DBText. This function has no On Error handler, so a
                    ' match of any other type raises an error and the transaction is disposed
                    ' without Commit.
                    Dim OText As DBText = ol.GetObject _
                    (id4_0, OpenMode.ForWrite)
                    a1 = (OText.Position.X - Spoint.X) ^ 2
                    a20 = (OText.Position.Y - Spoint.Y) ^ 2
                    duljina4 = Math.Sqrt(a1 + a20)
                    Dim duljina_cijevi_prepravak As Double = Math.Round(duljina4, 2)
                    Dim duljina_cijevi_prepravak_m As Double = Math.Round(duljina4 / 100, 2)

                    a1 = (OText.Position.X - Epoint.X) ^ 2
                    a20 = (OText.Position.Y - Epoint.Y) ^ 2
                    duljina5 = Math.Sqrt(a1 + a20)
                    duljina_cijevi_prepravak = Math.Round(duljina5, 2)
                    duljina_cijevi_prepravak_m = Math.Round(duljina5 / 100, 2)

                    ' Only duljina_cijevi reaches the label: 3.456 rounds to 3.46 and gives
                    ' "L=3.46m". ToString uses the current culture's decimal separator, so the
                    ' label reads "L=3,46m" on a "," culture.
                    Dim duljina_cijevi_za_tekst As Double = Math.Round(duljina_cijevi, 2)
                    OText.TextString = "L=" & duljina_cijevi_za_tekst.ToString & "m"
                Next
            End If
            ol.Commit()
            ol.Dispose()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Loads the module-level drawing settings from WDdllv04, using the text-size value as a probe.
    ''' If reading it raises an error or yields an empty string, every setting gets a hard-coded
    ''' default. Otherwise each value is read as text, rewritten to the culture's decimal separator
    ''' and converted with CDbl over preset defaults. Both branches return True.
    ''' </summary>
    Public Function OCITAVANJE_POSTAVKA()
        On Error Resume Next
        ' Err is cleared so that the test below reflects only the read of
        ' postavka_TEKST_VEL_TEKSTA.
        Err.Number = 0
        Dim provjera_proširene As String = WDdllv04.postavka_TEKST_VEL_TEKSTA
        ' Either a failed read or an empty value sends all settings to their defaults, for example
        ' TEKST_MIN_DULJINA_SHEMA 0.4, which zamjeni_cijevi multiplies by 100.
        If Err.Number <> 0 Or provjera_proširene = "" Then
            TEKST_VEL_TEKSTA = 1
            TEKST_VEL_TEKSTA_SHEMA = 0.5
            TEKST_MIN_DULJINA = 0.7
            TEKST_MIN_DULJINA_SHEMA = 0.4
            TEKST_SIRINA_TEKSTA = 0.6
            TEKST_SIRINA_TEKSTA_SHEMA = 0.6
            HID_CUR_PROFIL = 50
            SAN_CUR_PROFIL = 20
            TEH_CUR_PROFIL = 20
            CIJEV_SUFIKS_PROFILA_SAN = "d"
            CIJEV_SUFIKS_PROFILA_TEH = "d"
            CIJEV_SUFIKS_PROFILA_HID = "%%c"
            INT_GASI_LEJERE = 1
            ' Clears the error from the failed read so that it is not left in Err for later
            ' checks.
            Err.Number = 0
            provjera_proširene = TEKST_VEL_TEKSTA
            OCITAVANJE_POSTAVKA = True
        Else

            Dim provjera_TEKST_SIRINA_TEKSTA As String = WDdllv04.postavka_TEKST_SIRINA_TEKSTA
            Dim provjera_TEKST_MIN_DULJINA As String = WDdllv04.postavka_TEKST_MIN_DULJINA
            Dim provjera_strm_sos_profil As String = WDdllv04.postavka_SAN_CUR_PROFIL
            Dim provjera_piramidalne_prip_profil As String = WDdllv04.postavka_TEH_CUR_PROFIL
            Dim provjera_kjvp_profil As String = WDdllv04.postavka_HID_CUR_PROFIL

            ' The suffix settings are strings and are taken as read, with no separator conversion
            ' and no fallback default in this branch.
            CIJEV_SUFIKS_PROFILA_SAN = WDdllv04.postavka_CIJEV_SUFIKS_PROFILA_SAN()
            CIJEV_SUFIKS_PROFILA_TEH = WDdllv04.postavka_CIJEV_SUFIKS_PROFILA_TEH()
            CIJEV_SUFIKS_PROFILA_HID = WDdllv04.postavka_CIJEV_SUFIKS_PROFILA_HID()

            Dim provjera_TEKST_VEL_TEKSTA_SHEMA As String = WDdllv04.postavka_TEKST_VEL_TEKSTA_SHEMA
            Dim provjera_TEKST_SIRINA_TEKSTA_SHEMA As String = WDdllv04.postavka_TEKST_SIRINA_TEKSTA_SHEMA
            Dim provjera_TEKST_MIN_DULJINA_SHEMA As String = WDdllv04.postavka_TEKST_MIN_DULJINA_SHEMA


            Dim IINT_GASI_LEJERE As String = WDdllv04.postavka_INT_GASI_LEJERE

            'resolving comma / dot
            Dim d As Double = 0.6 'decimal
            'replace dot or comma with "," or "." 
            If Mid(d.ToString, 2, 1) = "." Then
                ' CDbl parses with the current culture, so each string is first rewritten to that
                ' culture's separator. For example, "0.5" becomes "0,5" on a "," culture and then
                ' converts to 0.5.
                provjera_proširene = provjera_proširene.Replace(",", ".")
                provjera_TEKST_SIRINA_TEKSTA = provjera_TEKST_SIRINA_TEKSTA.Replace(",", ".")
                provjera_TEKST_MIN_DULJINA = provjera_TEKST_MIN_DULJINA.Replace(",", ".")
                provjera_strm_sos_profil = provjera_strm_sos_profil.Replace(",", ".")
                provjera_piramidalne_prip_profil = provjera_piramidalne_prip_profil.Replace(",", ".")
                provjera_kjvp_profil = provjera_kjvp_profil.Replace(",", ".")
                provjera_TEKST_VEL_TEKSTA_SHEMA = provjera_TEKST_VEL_TEKSTA_SHEMA.Replace(",", ".")
                provjera_TEKST_SIRINA_TEKSTA_SHEMA = provjera_TEKST_SIRINA_TEKSTA_SHEMA.Replace(",", ".")
                provjera_TEKST_MIN_DULJINA_SHEMA = provjera_TEKST_MIN_DULJINA_SHEMA.Replace(",", ".")
                IINT_GASI_LEJERE = IINT_GASI_LEJERE.Replace(",", ".")
            End If
            If Mid(d.ToString, 2, 1) = "," Then
                provjera_proširene = provjera_proširene.Replace(".", ",")
                provjera_TEKST_SIRINA_TEKSTA = provjera_TEKST_SIRINA_TEKSTA.Replace(".", ",")
                provjera_TEKST_MIN_DULJINA = provjera_TEKST_MIN_DULJINA.Replace(".", ",")
                provjera_strm_sos_profil = provjera_strm_sos_profil.Replace(".", ",")
                provjera_piramidalne_prip_profil = provjera_piramidalne_prip_profil.Replace(".", ",")
                provjera_kjvp_profil = provjera_kjvp_profil.Replace(".", ",")
                provjera_TEKST_VEL_TEKSTA_SHEMA = provjera_TEKST_VEL_TEKSTA_SHEMA.Replace(".", ",")
                provjera_TEKST_SIRINA_TEKSTA_SHEMA = provjera_TEKST_SIRINA_TEKSTA_SHEMA.Replace(".", ",")
                provjera_TEKST_MIN_DULJINA_SHEMA = provjera_TEKST_MIN_DULJINA_SHEMA.Replace(".", ",")
                IINT_GASI_LEJERE = IINT_GASI_LEJERE.Replace(".", ",")
            End If

            ' Defaults stay in place for any value that does not convert.
            TEKST_SIRINA_TEKSTA = 0.6
            TEKST_MIN_DULJINA = 0.7
            SAN_CUR_PROFIL = 20
            TEH_CUR_PROFIL = 20
            HID_CUR_PROFIL = 50
            TEKST_VEL_TEKSTA_SHEMA = 0.5
            TEKST_SIRINA_TEKSTA_SHEMA = 0.6
            TEKST_MIN_DULJINA_SHEMA = 0.4
            INT_GASI_LEJERE = 1
            'provjerava je li string u numerik sa . ili numerik sa ,
            TEKST_VEL_TEKSTA = CDbl(provjera_proširene)
            TEKST_SIRINA_TEKSTA = CDbl(provjera_TEKST_SIRINA_TEKSTA)
            TEKST_MIN_DULJINA = CDbl(provjera_TEKST_MIN_DULJINA)
            SAN_CUR_PROFIL = CDbl(provjera_strm_sos_profil)
            TEH_CUR_PROFIL = CDbl(provjera_piramidalne_prip_profil)
            HID_CUR_PROFIL = CDbl(provjera_kjvp_profil)
            TEKST_VEL_TEKSTA_SHEMA = CDbl(provjera_TEKST_VEL_TEKSTA_SHEMA)
            TEKST_SIRINA_TEKSTA_SHEMA = CDbl(provjera_TEKST_SIRINA_TEKSTA_SHEMA)
            TEKST_MIN_DULJINA_SHEMA = CDbl(provjera_TEKST_MIN_DULJINA_SHEMA)
            ' INT_GASI_LEJERE is compared with 1 in zamjeni_cijevi, so any other converted value,
            ' such as 0 or 2, turns off the gasi_lejere calls there.
            INT_GASI_LEJERE = CDbl(IINT_GASI_LEJERE)
            OCITAVANJE_POSTAVKA = True
        End If

    End Function

    ''' <summary>
    ''' Treats TEKST_VEL_TEKSTA = 0 as "settings not loaded yet" and loads them. Once a nonzero text
    ''' size is set, later calls only return True.
    ''' </summary>
    Public Function PROVJERI_POSTAVKE()
        On Error Resume Next
        If TEKST_VEL_TEKSTA = 0 Then
            Call OCITAVANJE_POSTAVKA()
        Else
        End If
        Return True
    End Function


End Module
