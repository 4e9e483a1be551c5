' Lets the user pick LINE entities that carry SolvoZa xdata. For each one it reads sixteen
' positional xdata fields, rewrites their decimal separators to match the current culture, and
' passes the name and the Rtcalc value to one of three label routines chosen by a mode field. In
' the two-line and three-line modes, partner lines are found across the whole drawing by a name
' built from the selected line's name together with SolvoZa_CIJEV xdata, and by how close their
' start points are; their geometry decides the points handed on. All work runs under one document
' lock and one transaction, which is committed at the end.
Imports System
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Teigha.Geometry
Imports Teigha.Runtime

Partial Module Module1_WD

    ''' <summary>
    ''' Lines are handled one at a time in selection order, and each line's routine call finishes
    ''' before the next line is read. So module-level state set for one line, such as
    ''' CIJEV_SUFIKS_PROFILA, holds only until the next line overwrites it.
    ''' </summary>
    Public Sub tekstcijevi()
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database

        ' Any runtime error, such as a size value shorter than two characters, ends the command at
        ' Greska: the transaction is left uncommitted, so no label of this run is kept, and the
        ' error is shown.
        On Error GoTo Greska

        ' Called after the error handler is installed but before the document is locked and the
        ' transaction opened. A failure here therefore also ends at Greska, and no transaction
        ' exists yet.
        KREIRAJ_POTREBNE_LEJERE()

        ' The lock is held for the whole loop, including every partner search and every label
        ' routine call. It is released only when both Using blocks end. The transaction inside it
        ' is the one that every GetObject call below reads through.
        Using doclock As DocumentLock = acDoc.LockDocument()
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Dim polylineFrom As Line

                ' VB array bounds are inclusive, so (1) gives the two filter entries set below.
                Dim Filtername(1) As TypedValue
                ' Only LINE entities carrying xdata registered under SolvoZa are offered for
                ' selection.
                Filtername.SetValue(New TypedValue(DxfCode.Start, "Line,"), 0)
                Filtername.SetValue(New TypedValue(1001, "SolvoZa"), 1)
                Dim oFilter As New SelectionFilter(Filtername)
                Dim PromptSelectionResults As PromptSelectionResult

                ' GetSelection prompts the user. If the user cancels or picks nothing, the status
                ' is not OK, the loop is skipped, and the empty transaction is still committed
                ' further down.
                PromptSelectionResults = acDoc.Editor.GetSelection(oFilter)

                If PromptSelectionResults.Status = PromptStatus.OK Then

                    Dim acSSet As SelectionSet = PromptSelectionResults.Value
                    Dim objIdsTMP As ObjectIdCollection = New ObjectIdCollection()
                    ' The ids are copied into a collection before the loop. The loop opens each
                    ' one read-only; nothing in this method opens an entity for writing.
                    objIdsTMP = New ObjectIdCollection(acSSet.GetObjectIds())
                    For Each id As ObjectId In objIdsTMP
                        Dim acEnt As Entity = acTrans.GetObject(id, OpenMode.ForRead)
                        ' The filter already admits only lines. This check keeps the assignment to
                        ' the Line variable from failing for any other entity type.
                        If TypeOf acEnt Is Line Then
                            polylineFrom = acEnt
                            ' CIJEV_SUFIKS_PROFILA is module-level and is not passed to the
                            ' routines below. It is reset to "d" for every line, so a line on a
                            ' layer outside the three groups checked next never inherits the
                            ' previous line's value.
                            CIJEV_SUFIKS_PROFILA = "d"

                            ' Layer names are matched against the full name. SAN layers take
                            ' CIJEV_SUFIKS_PROFILA_SAN, TEH layers take CIJEV_SUFIKS_PROFILA_TEH,
                            ' and SolvoZa_HID_VOD takes CIJEV_SUFIKS_PROFILA_HID. A layer name can
                            ' satisfy at most one of the three checks.
                            If polylineFrom.Layer = "SolvoZa_SAN_HL_VOD" Or polylineFrom.Layer = "SolvoZa_SAN_TL_VOD" Or polylineFrom.Layer = "SolvoZa_SAN_CIR_VOD" Then
                                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                            End If

                            If polylineFrom.Layer = "SolvoZa_TEH_HL_VOD" Or polylineFrom.Layer = "SolvoZa_TEH_TL_VOD" Or polylineFrom.Layer = "SolvoZa_TEH_CIR_VOD" Then
                                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                            End If

                            If polylineFrom.Layer = "SolvoZa_HID_VOD" Then
                                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_HID
                            End If

                            'START citanje sa objekta podataka
                            Dim acXDataForApplication As ResultBuffer = polylineFrom.GetXDataForApplication("SolvoZa")

                            ' The selection filter already requires SolvoZa xdata, so this is a
                            ' guard. Disposing the transaction without Commit discards it. Exit
                            ' Sub ends the whole command, so the remaining selected lines are not
                            ' processed and the layer step after the Using blocks is skipped.
                            If acXDataForApplication Is Nothing Then
                                acTrans.Dispose()
                                Exit Sub
                            End If

                            Dim Naziv As String
                            Dim Rturb As String
                            Dim Pozicija As String
                            Dim Rtcalc As String
                            Dim vStreamX As String
                            Dim vStreamY As String
                            Dim nodeXbrTeh As String
                            Dim nodeYbrTeh As String
                            Dim nodeXbrKan As String
                            Dim nodeYbrKan As String
                            Dim nodeXbrTT As String
                            Dim nodeYbrTT As String
                            Dim Profil_cijevi_TT As String
                            Dim Profil_cijevi_KAN As String
                            Dim Profil_cijevi_PVC As String
                            Dim Profil_cijevi_ZENICA As String

                            ' Every field starts as "0", so a buffer with fewer than sixteen
                            ' entries leaves the missing fields at "0". If the buffer stops before
                            ' entry 5, Profil_cijevi_ZENICA stays "0", no mode below matches, and
                            ' the line produces no label.
                            Rturb = "0"
                            Naziv = "0"
                            vStreamX = "0"
                            vStreamY = "0"
                            Rtcalc = "0"
                            Profil_cijevi_ZENICA = "0"
                            nodeXbrKan = "0"
                            nodeYbrKan = "0"
                            nodeXbrTT = "0"
                            nodeYbrTT = "0"
                            Pozicija = "0"
                            nodeXbrTeh = "0"
                            Profil_cijevi_TT = "0"
                            Profil_cijevi_KAN = "0"
                            Profil_cijevi_PVC = "0"
                            nodeYbrTeh = "0"

                            'u slucaju da neko promijeni tekst u XData
                            Dim e As Integer
                            ' e counts the entries read so far and decides which field the current
                            ' entry fills.
                            e = 0
                            ' Fields are taken purely by position in the buffer, so the order in
                            ' which the SolvoZa xdata is written must match this list exactly: entry
                            ' 0 goes to Rturb, entry 1 to Naziv, and so on up to entry 15 for
                            ' nodeYbrTeh. Entries after 15 are ignored.
                            For Each oTv As TypedValue In acXDataForApplication
                                If e = 0 Then
                                    ' Value.ToString turns any stored type (text, real or integer)
                                    ' into text, so from here on every field, numeric ones
                                    ' included, is handled as a string.
                                    Rturb = oTv.Value.ToString
                                End If
                                If e = 1 Then
                                    Naziv = oTv.Value.ToString
                                End If
                                If e = 2 Then
                                    vStreamX = oTv.Value.ToString
                                End If
                                If e = 3 Then
                                    vStreamY = oTv.Value.ToString
                                End If
                                If e = 4 Then
                                    Rtcalc = oTv.Value.ToString
                                End If
                                If e = 5 Then
                                    Profil_cijevi_ZENICA = oTv.Value.ToString
                                End If
                                If e = 6 Then
                                    nodeXbrKan = oTv.Value.ToString
                                End If
                                If e = 7 Then
                                    nodeYbrKan = oTv.Value.ToString
                                End If
                                If e = 8 Then
                                    nodeXbrTT = oTv.Value.ToString
                                End If
                                If e = 9 Then
                                    nodeYbrTT = oTv.Value.ToString
                                End If
                                If e = 10 Then
                                    Pozicija = oTv.Value.ToString
                                End If
                                If e = 11 Then
                                    nodeXbrTeh = oTv.Value.ToString
                                End If
                                If e = 12 Then
                                    Profil_cijevi_TT = oTv.Value.ToString
                                End If
                                If e = 13 Then
                                    Profil_cijevi_KAN = oTv.Value.ToString
                                End If
                                If e = 14 Then
                                    Profil_cijevi_PVC = oTv.Value.ToString
                                End If
                                If e = 15 Then
                                    nodeYbrTeh = oTv.Value.ToString
                                End If

                                e = e + 1
                            Next

                            ' 0.6 is formatted with the current culture, so the second character
                            ' of its text (Mid is 1-based) is the decimal separator in use, as in
                            ' "0.6" or "0,6". Every other field read from the xdata is then rewritten
                            ' to that separator, so "12.5" becomes "12,5" under a comma culture.
                            ' Under a dot culture Naziv is rewritten too, so a comma in a name
                            ' becomes a dot before it is used to build partner names. If the separator is
                            ' neither character, nothing is changed.
                            Dim prviputIDe As Double
                            prviputIDe = 0.6

                            If Mid(prviputIDe.ToString, 2, 1) = "." Then
                                Rturb = Rturb.Replace(",", ".")
                                Naziv = Naziv.Replace(",", ".")
                                vStreamX = vStreamX.Replace(",", ".")
                                vStreamY = vStreamY.Replace(",", ".")
                                Rtcalc = Rtcalc.Replace(",", ".")
                                Profil_cijevi_ZENICA = Profil_cijevi_ZENICA.Replace(",", ".")
                                nodeXbrKan = nodeXbrKan.Replace(",", ".")
                                nodeYbrKan = nodeYbrKan.Replace(",", ".")
                                nodeXbrTT = nodeXbrTT.Replace(",", ".")
                                nodeYbrTT = nodeYbrTT.Replace(",", ".")
                                Pozicija = Pozicija.Replace(",", ".")
                                nodeXbrTeh = nodeXbrTeh.Replace(",", ".")
                                Profil_cijevi_TT = Profil_cijevi_TT.Replace(",", ".")
                                Profil_cijevi_KAN = Profil_cijevi_KAN.Replace(",", ".")
                                Profil_cijevi_PVC = Profil_cijevi_PVC.Replace(",", ".")
                                nodeYbrTeh = nodeYbrTeh.Replace(",", ".")
                            End If
                            If Mid(prviputIDe.ToString, 2, 1) = "," Then
                                Rturb = Rturb.Replace(".", ",")
                                vStreamX = vStreamX.Replace(".", ",")
                                vStreamY = vStreamY.Replace(".", ",")
                                Rtcalc = Rtcalc.Replace(".", ",")
                                Profil_cijevi_ZENICA = Profil_cijevi_ZENICA.Replace(".", ",")
                                nodeXbrKan = nodeXbrKan.Replace(".", ",")
                                nodeYbrKan = nodeYbrKan.Replace(".", ",")
                                nodeXbrTT = nodeXbrTT.Replace(".", ",")
                                nodeYbrTT = nodeYbrTT.Replace(".", ",")
                                Pozicija = Pozicija.Replace(".", ",")
                                nodeXbrTeh = nodeXbrTeh.Replace(".", ",")
                                Profil_cijevi_TT = Profil_cijevi_TT.Replace(".", ",")
                                Profil_cijevi_KAN = Profil_cijevi_KAN.Replace(".", ",")
                                Profil_cijevi_PVC = Profil_cijevi_PVC.Replace(".", ",")
                                nodeYbrTeh = nodeYbrTeh.Replace(".", ",")
                            End If

                            ' Profil_cijevi_ZENICA chooses the label routine by its exact text:
                            ' JEDNA_LINIJA, DVIJE_LINIJE or TRI_LINIJE. These keywords contain no
                            ' separator, so the rewrite above leaves them intact. Any other value,
                            ' including the "0" default, produces nothing for this line. Of the
                            ' sixteen fields, only Naziv and Rtcalc are passed on.
                            If Profil_cijevi_ZENICA = "JEDNA_LINIJA" Then
                                ' One-line mode needs no partner, so the selected line's own
                                ' endpoints and layer go straight to the routine.
                                Call ispis_teksta_za_jednu_liniju_cijevi_Bez_checkboxa(polylineFrom.StartPoint, polylineFrom.EndPoint, polylineFrom.Layer.ToString, Naziv, Rtcalc)
                            End If

                            ' Two-line mode pairs the selected line with a partner. A line on
                            ' either HL layer looks for a partner with the TL prefix. A line on
                            ' any other layer, not only the TL layers, looks for one with the HL
                            ' prefix.
                            If Profil_cijevi_ZENICA = "DVIJE_LINIJE" Then

                                If polylineFrom.Layer = "SolvoZa_SAN_HL_VOD" Or polylineFrom.Layer = "SolvoZa_TEH_HL_VOD" Then
                                    Dim StartPointKojaUPARDI As Point3d
                                    Dim EndPointKojaUPARDI As Point3d
                                    Dim LayerKojaUPARDI As String

                                    ' These points start as the selected line's endpoints and stay
                                    ' that way if no partner is found. In that case the routine
                                    ' receives the same points both as the computed pair and as
                                    ' the selected line's own endpoints.
                                    StartPointKojaUPARDI = polylineFrom.StartPoint
                                    EndPointKojaUPARDI = polylineFrom.EndPoint
                                    LayerKojaUPARDI = polylineFrom.Layer

                                    Dim NazivDrugeLinije As String
                                    ' The first two characters of Naziv are replaced by TL, so
                                    ' "HL12" becomes "TL12". A Naziv of exactly two characters
                                    ' gives just "TL". A Naziv shorter than two characters makes
                                    ' Right receive a negative length, which raises an error and
                                    ' ends the command at Greska.
                                    NazivDrugeLinije = Right(Naziv, Naziv.Length - 2)
                                    NazivDrugeLinije = "TL" & NazivDrugeLinije
                                    Dim objIdsTMPRISSS As ObjectIdCollection = New ObjectIdCollection()

                                    Dim aFilterlist(1) As TypedValue
                                    Dim adlayer As SelectionSet

                                    ' Filter entries are combined with AND. A line matches only if
                                    ' it carries xdata under both the derived name and SolvoZa_CIJEV
                                    ' as application names.
                                    aFilterlist.SetValue(New TypedValue(1001, NazivDrugeLinije.ToString), 0)
                                    aFilterlist.SetValue(New TypedValue(1001, "SolvoZa_CIJEV"), 1)


                                    Dim aFilter2 As New SelectionFilter(aFilterlist)
                                    Dim adlayer2 As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                                    Dim PromptSelectionResults2 As PromptSelectionResult

                                    ' SelectAll searches the drawing without prompting, so the
                                    ' partner does not need to be part of the user's selection. If
                                    ' no entity carries both application names, the status is not
                                    ' OK and the points keep the selected line's values.
                                    PromptSelectionResults2 = adlayer2.SelectAll(aFilter2)

                                    If PromptSelectionResults2.Status = PromptStatus.OK Then

                                        adlayer = PromptSelectionResults2.Value
                                        objIdsTMPRISSS = New ObjectIdCollection(adlayer.GetObjectIds())
                                        For Each id2 As Object In objIdsTMPRISSS
                                            ' Each candidate is opened read-only through the same
                                            ' transaction as the selected line.
                                            Dim acEnt2 As Entity = acTrans.GetObject(id2, OpenMode.ForRead)
                                            If TypeOf acEnt2 Is Line Then
                                                Dim linijaTMP As Line
                                                linijaTMP = acEnt2
                                                ' Only start points are compared. The partner's
                                                ' start must lie strictly within 28 drawing units of
                                                ' the selected line's start on both X and Y, which
                                                ' is an open square, not a circle. With a selected
                                                ' start of (100, 50), a partner start needs X
                                                ' between 72 and 128 and Y between 22 and 78, ends
                                                ' excluded. A partner drawn in the opposite
                                                ' direction matches only if its start also falls
                                                ' inside this square.
                                                If linijaTMP.StartPoint.Y < polylineFrom.StartPoint.Y + 28 And linijaTMP.StartPoint.Y > polylineFrom.StartPoint.Y - 28 Then
                                                    If linijaTMP.StartPoint.X < polylineFrom.StartPoint.X + 28 And linijaTMP.StartPoint.X > polylineFrom.StartPoint.X - 28 Then
                                                        Dim pnt1 As Point3d
                                                        Dim pnt2 As Point3d
                                                        Dim X11S As Double
                                                        Dim X22S As Double
                                                        Dim XAdd1 As Double

                                                        pnt1 = linijaTMP.StartPoint
                                                        pnt2 = linijaTMP.EndPoint

                                                        ' Distance and angle are measured in the XY plane
                                                        ' only, from the current start point to the
                                                        ' partner's start; Z plays no part in them.
                                                        X11S = (pnt1.X - StartPointKojaUPARDI.X) ^ 2
                                                        X22S = (pnt1.Y - StartPointKojaUPARDI.Y) ^ 2
                                                        XAdd1 = Math.Sqrt(X11S + X22S)

                                                        Dim v As Point2d
                                                        Dim vector As Vector2d
                                                        Dim RadijanGore As Double


                                                        v = New Point2d(StartPointKojaUPARDI.X, StartPointKojaUPARDI.Y)
                                                        vector = v.GetVectorTo(New Point2d(pnt1.X, pnt1.Y))

                                                        'defaultna unit vrijednost je U radijana, pa ovo vraca ugao u radijanima
                                                        RadijanGore = vector.Angle

                                                        Dim XY1 As Double
                                                        Dim XY2 As Double
                                                        Dim XAdd2 As Double
                                                        Dim RadijanDolje As Double
                                                        XY1 = (pnt2.X - EndPointKojaUPARDI.X) ^ 2
                                                        XY2 = (pnt2.Y - EndPointKojaUPARDI.Y) ^ 2
                                                        XAdd2 = Math.Sqrt(XY1 + XY2)

                                                        v = New Point2d(EndPointKojaUPARDI.X, EndPointKojaUPARDI.Y)
                                                        vector = v.GetVectorTo(New Point2d(pnt2.X, pnt2.Y))

                                                        'defaultna unit vrijednost je U radijana, pa ovo vraca ugao u radijanima
                                                        RadijanDolje = vector.Angle
                                                        ' PolarPoint receives the angle toward the partner
                                                        ' and half the distance. If it offsets a point by
                                                        ' that distance along that angle, the result is the
                                                        ' midpoint: a start of (0, 0) and a partner start of
                                                        ' (0, 10) give distance 10, angle π/2 and a new
                                                        ' start of (0, 5). The ends are treated the same
                                                        ' way. The moved points are the base for the next
                                                        ' match, so a second matching partner moves them
                                                        ' halfway again from the first midpoint. The
                                                        ' proximity test, however, keeps using the selected
                                                        ' line's original start.
                                                        StartPointKojaUPARDI = PolarPoint(StartPointKojaUPARDI, RadijanGore, XAdd1 / 2)
                                                        EndPointKojaUPARDI = PolarPoint(EndPointKojaUPARDI, RadijanDolje, XAdd2 / 2)
                                                        LayerKojaUPARDI = linijaTMP.Layer

                                                    End If
                                                End If

                                            End If

                                        Next

                                    End If

                                    ' The routine receives the computed pair of points, the
                                    ' selected line's layer in two argument positions, Naziv,
                                    ' Rtcalc, and the selected line's original endpoints. The
                                    ' layer of a matched partner is not passed.
                                    Call ispis_teksta_za_dvije_linije_cijevi_Bez_Checkboxa_ISPIS(StartPointKojaUPARDI, EndPointKojaUPARDI, polylineFrom.Layer, Naziv, Rtcalc, polylineFrom.Layer, polylineFrom.StartPoint, polylineFrom.EndPoint)

                                Else
                                    ' This is the same search as the HL branch, but with HL as the
                                    ' new prefix instead of TL, so a selected "TL12" looks for
                                    ' "HL12". The proximity test, the midpoint step and the call
                                    ' below work exactly as they do there.
                                    Dim StartPointKojaUPARDI As Point3d
                                    Dim EndPointKojaUPARDI As Point3d
                                    Dim LayerKojaUPARDI As String

                                    StartPointKojaUPARDI = polylineFrom.StartPoint
                                    EndPointKojaUPARDI = polylineFrom.EndPoint
                                    LayerKojaUPARDI = polylineFrom.Layer

                                    Dim NazivDrugeLinije As String
                                    NazivDrugeLinije = Right(Naziv, Naziv.Length - 2)
                                    NazivDrugeLinije = "HL" & NazivDrugeLinije
                                    Dim objIdsTMPRISSS As ObjectIdCollection = New ObjectIdCollection()

                                    Dim aFilterlist(1) As TypedValue
                                    Dim adlayer As SelectionSet

                                    aFilterlist.SetValue(New TypedValue(1001, NazivDrugeLinije.ToString), 0)
                                    aFilterlist.SetValue(New TypedValue(1001, "SolvoZa_CIJEV"), 1)


                                    Dim aFilter2 As New SelectionFilter(aFilterlist)
                                    Dim adlayer2 As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                                    Dim PromptSelectionResults2 As PromptSelectionResult

                                    PromptSelectionResults2 = adlayer2.SelectAll(aFilter2)

                                    If PromptSelectionResults2.Status = PromptStatus.OK Then

                                        adlayer = PromptSelectionResults2.Value
                                        objIdsTMPRISSS = New ObjectIdCollection(adlayer.GetObjectIds())
                                        For Each id2 As Object In objIdsTMPRISSS
                                            Dim acEnt2 As Entity = acTrans.GetObject(id2, OpenMode.ForRead)
                                            If TypeOf acEnt2 Is Line Then
                                                Dim linijaTMP As Line
                                                linijaTMP = acEnt2
                                                If linijaTMP.StartPoint.Y < polylineFrom.StartPoint.Y + 28 And linijaTMP.StartPoint.Y > polylineFrom.StartPoint.Y - 28 Then
                                                    If linijaTMP.StartPoint.X < polylineFrom.StartPoint.X + 28 And linijaTMP.StartPoint.X > polylineFrom.StartPoint.X - 28 Then
                                                        Dim pnt1 As Point3d
                                                        Dim pnt2 As Point3d
                                                        Dim X11S As Double
                                                        Dim X22S As Double
                                                        Dim XAdd1 As Double

                                                        pnt1 = linijaTMP.StartPoint
                                                        pnt2 = linijaTMP.EndPoint

                                                        X11S = (pnt1.X - StartPointKojaUPARDI.X) ^ 2
                                                        X22S = (pnt1.Y - StartPointKojaUPARDI.Y) ^ 2
                                                        XAdd1 = Math.Sqrt(X11S + X22S)

                                                        Dim v As Point2d
                                                        Dim vector As Vector2d
                                                        Dim RadijanGore As Double


                                                        v = New Point2d(StartPointKojaUPARDI.X, StartPointKojaUPARDI.Y)
                                                        vector = v.GetVectorTo(New Point2d(pnt1.X, pnt1.Y))

                                                        'defaultna unit vrijednost je U radijana, pa ovo vraca ugao u radijanima
                                                        RadijanGore = vector.Angle

                                                        Dim XY1 As Double
                                                        Dim XY2 As Double
                                                        Dim XAdd2 As Double
                                                        Dim RadijanDolje As Double
                                                        XY1 = (pnt2.X - EndPointKojaUPARDI.X) ^ 2
                                                        XY2 = (pnt2.Y - EndPointKojaUPARDI.Y) ^ 2
                                                        XAdd2 = Math.Sqrt(XY1 + XY2)

                                                        v = New Point2d(EndPointKojaUPARDI.X, EndPointKojaUPARDI.Y)
                                                        vector = v.GetVectorTo(New Point2d(pnt2.X, pnt2.Y))

                                                        'defaultna unit vrijednost je U radijana, pa ovo vraca ugao u radijanima
                                                        RadijanDolje = vector.Angle
                                                        ' As in the HL branch, each match moves the points
                                                        ' halfway toward that partner's ends. With exactly
                                                        ' one match, the pair ends up midway between the two
                                                        ' lines.
                                                        StartPointKojaUPARDI = PolarPoint(StartPointKojaUPARDI, RadijanGore, XAdd1 / 2)
                                                        EndPointKojaUPARDI = PolarPoint(EndPointKojaUPARDI, RadijanDolje, XAdd2 / 2)
                                                        LayerKojaUPARDI = linijaTMP.Layer

                                                    End If
                                                End If

                                            End If

                                        Next

                                    End If

                                    ' If no HL partner is found, the selected line's own endpoints
                                    ' are passed as the pair.
                                    Call ispis_teksta_za_dvije_linije_cijevi_Bez_Checkboxa_ISPIS(StartPointKojaUPARDI, EndPointKojaUPARDI, polylineFrom.Layer, Naziv, Rtcalc, polylineFrom.Layer, polylineFrom.StartPoint, polylineFrom.EndPoint)


                                End If

                            End If

                            ' Three-line mode looks for a central line whose name has the HT
                            ' prefix. Unlike two-line mode, nothing is averaged: the matching
                            ' central line's endpoints are used as they are.
                            If Profil_cijevi_ZENICA = "TRI_LINIJE" Then

                                If polylineFrom.Layer = "SolvoZa_SAN_HL_VOD" Or polylineFrom.Layer = "SolvoZa_TEH_HL_VOD" Then
                                    Dim StartPointKojaUTRI As Point3d
                                    Dim EndPointKojaUTRI As Point3d
                                    Dim LayerKojaUTRI As String

                                    StartPointKojaUTRI = polylineFrom.StartPoint
                                    EndPointKojaUTRI = polylineFrom.EndPoint
                                    LayerKojaUTRI = polylineFrom.Layer

                                    Dim NazivDrugeLinije As String
                                    NazivDrugeLinije = Right(Naziv, Naziv.Length - 2)
                                    ' "HL12" becomes "HT12". The two-character rule for Naziv
                                    ' applies here just as in two-line mode.
                                    NazivDrugeLinije = "HT" & NazivDrugeLinije
                                    Dim objIdsTMPRISSS As ObjectIdCollection = New ObjectIdCollection()

                                    Dim aFilterlist(1) As TypedValue
                                    Dim adlayer As SelectionSet

                                    aFilterlist.SetValue(New TypedValue(1001, NazivDrugeLinije.ToString), 0)
                                    aFilterlist.SetValue(New TypedValue(1001, "SolvoZa_CIJEV"), 1)


                                    Dim aFilter2 As New SelectionFilter(aFilterlist)
                                    Dim adlayer2 As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                                    Dim PromptSelectionResults2 As PromptSelectionResult

                                    PromptSelectionResults2 = adlayer2.SelectAll(aFilter2)

                                    If PromptSelectionResults2.Status = PromptStatus.OK Then

                                        adlayer = PromptSelectionResults2.Value
                                        objIdsTMPRISSS = New ObjectIdCollection(adlayer.GetObjectIds())
                                        For Each id2 As Object In objIdsTMPRISSS
                                            Dim acEnt2 As Entity = acTrans.GetObject(id2, OpenMode.ForRead)
                                            If TypeOf acEnt2 Is Line Then
                                                Dim linijaTMP As Line
                                                linijaTMP = acEnt2
                                                If linijaTMP.StartPoint.Y < polylineFrom.StartPoint.Y + 28 And linijaTMP.StartPoint.Y > polylineFrom.StartPoint.Y - 28 Then
                                                    If linijaTMP.StartPoint.X < polylineFrom.StartPoint.X + 28 And linijaTMP.StartPoint.X > polylineFrom.StartPoint.X - 28 Then
                                                        ' Each match overwrites the points, so when several
                                                        ' lines fall inside the square, the last one in
                                                        ' SelectAll's order wins. With no match, the
                                                        ' selected line's own endpoints are used.
                                                        StartPointKojaUTRI = linijaTMP.StartPoint
                                                        EndPointKojaUTRI = linijaTMP.EndPoint

                                                    End If
                                                End If

                                            End If

                                        Next

                                    End If

                                    ' The routine receives the central line's endpoints, or the
                                    ' selected line's own if none matched, together with the
                                    ' selected line's layer, Naziv, Rtcalc and its original
                                    ' endpoints.
                                    Call ispis_teksta_za_TRI_linije_cijevi_Bez_Checkboxa_ISPIS(StartPointKojaUTRI, EndPointKojaUTRI, polylineFrom.Layer, Naziv, Rtcalc, polylineFrom.Layer, polylineFrom.StartPoint, polylineFrom.EndPoint)

                                Else
                                    ' On any layer other than the two HL layers, the selected line
                                    ' may itself be the central line, which the prefix check below
                                    ' decides.
                                    Dim StartPointKojaUTRI As Point3d
                                    Dim EndPointKojaUTRI As Point3d
                                    Dim LayerKojaUTRI As String

                                    StartPointKojaUTRI = polylineFrom.StartPoint
                                    EndPointKojaUTRI = polylineFrom.EndPoint
                                    LayerKojaUTRI = polylineFrom.Layer

                                    Dim KontrolnoVodeceSlovo As String
                                    ' Left returns the whole string when Naziv has fewer than two
                                    ' characters, so this step cannot fail. A one-character Naziv
                                    ' still passes the check below and then fails in the Right
                                    ' call, ending the command at Greska.
                                    KontrolnoVodeceSlovo = Left(Naziv, 2)
                                    Dim NazivCentralne As String

                                    ' A name that already starts with HT is treated as the central
                                    ' line, so no search is made and its own endpoints are used.
                                    ' Any other prefix is swapped for HT, for example "TL12"
                                    ' becomes "HT12", and the central line is then looked up with
                                    ' the same filter and proximity square as in the HL branch.
                                    If KontrolnoVodeceSlovo <> "HT" Then
                                        NazivCentralne = Right(Naziv, Naziv.Length - 2)
                                        NazivCentralne = "HT" & NazivCentralne
                                        Dim objIdsTMPRISSS As ObjectIdCollection = New ObjectIdCollection()

                                        Dim aFilterlist(1) As TypedValue
                                        Dim adlayer As SelectionSet

                                        aFilterlist.SetValue(New TypedValue(1001, NazivCentralne.ToString), 0)
                                        aFilterlist.SetValue(New TypedValue(1001, "SolvoZa_CIJEV"), 1)


                                        Dim aFilter2 As New SelectionFilter(aFilterlist)
                                        Dim adlayer2 As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                                        Dim PromptSelectionResults2 As PromptSelectionResult

                                        PromptSelectionResults2 = adlayer2.SelectAll(aFilter2)

                                        If PromptSelectionResults2.Status = PromptStatus.OK Then

                                            adlayer = PromptSelectionResults2.Value
                                            objIdsTMPRISSS = New ObjectIdCollection(adlayer.GetObjectIds())
                                            For Each id2 As Object In objIdsTMPRISSS
                                                Dim acEnt2 As Entity = acTrans.GetObject(id2, OpenMode.ForRead)
                                                If TypeOf acEnt2 Is Line Then
                                                    Dim linijaTMP As Line
                                                    linijaTMP = acEnt2
                                                    If linijaTMP.StartPoint.Y < polylineFrom.StartPoint.Y + 28 And linijaTMP.StartPoint.Y > polylineFrom.StartPoint.Y - 28 Then
                                                        If linijaTMP.StartPoint.X < polylineFrom.StartPoint.X + 28 And linijaTMP.StartPoint.X > polylineFrom.StartPoint.X - 28 Then
                                                            StartPointKojaUTRI = linijaTMP.StartPoint
                                                            EndPointKojaUTRI = linijaTMP.EndPoint

                                                        End If
                                                    End If

                                                End If

                                            Next

                                        End If


                                    End If
                                    ' This call is reached whether or not a search ran. After a
                                    ' search that found nothing, it receives the selected line's
                                    ' endpoints.
                                    Call ispis_teksta_za_TRI_linije_cijevi_Bez_Checkboxa_ISPIS(StartPointKojaUTRI, EndPointKojaUTRI, polylineFrom.Layer, Naziv, Rtcalc, polylineFrom.Layer, polylineFrom.StartPoint, polylineFrom.EndPoint)


                                End If

                            End If
                        End If
                    Next


                End If


                ' Commit runs once, after every selected line has been handled, and also when the
                ' selection was cancelled or empty. The label routines are all called while this
                ' transaction and the document lock are open.
                acTrans.Commit()
                acTrans.Dispose()
            End Using
        End Using
        ' This runs after the lock and the transaction are released, and only on the normal path.
        ' The early Exit Sub for missing xdata and the error path both skip it. INT_GASI_LEJERE is
        ' module-level, and any value other than 1 skips the call.
        If INT_GASI_LEJERE = 1 Then
            gasi_lejere()
        End If
        ' Stops the normal path from falling through into the error handler below.
        Exit Sub
Greska:
        ' Shows only the error's description, with the module-level Naziv_aplikacije as the title.
        ' Nothing is retried or rethrown, so the command ends after the message.
        MsgBox(Err.Description, , Naziv_aplikacije)
    End Sub


End Module
