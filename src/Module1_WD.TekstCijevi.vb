' Adds pipe labels to lines the user picks. Each picked line's SolvoZa xdata is read into sixteen
' text fields, and those fields are rewritten to the current decimal separator. One field then
' selects a one-, two- or three-line labelling mode. In the two- and three-line modes, a
' whole-drawing search looks for a companion line whose xdata application name is built from
' another field and whose start lies within 28 units of the picked line's start; that companion
' shifts or replaces the points passed to the label routine. All reads share one transaction,
' which is committed only when the loop finishes, and helper layers are switched off afterwards
' only when INT_GASI_LEJERE is 1.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors


Partial Module Module1_WD

    ''' <summary>
    ''' Labels each selected SolvoZa line from its xdata. In double- and triple-line views, a nearby
    ''' companion line decides where the label goes.
    ''' </summary>
    Public Sub tekstcijevi()
        ' The command works on the active drawing. The companion searches below also go through
        ' this document's editor, so every selection refers to the database that trans reads from.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Any runtime error, such as a size value shorter than two characters, ends the command at
        ' Greska: the transaction is left uncommitted, so no label of this run is kept, and the
        ' error is shown.
        On Error GoTo Greska
        ' Helper layers are prepared before the lock and before any prompt, so they are created
        ' even if the user then cancels the selection.
        KREIRAJ_POTREBNE_LEJERE()

        ' The lock and the transaction span the whole loop, including every call to a label
        ' routine, so all of them run while the document is locked.
        Using doc.LockDocument()
            Using trans As Transaction = db.TransactionManager.StartTransaction


                ' Only lines carrying xdata registered under SolvoZa are offered for selection.
                Dim filterlist As TypedValue() = New TypedValue(1) {}
                filterlist.SetValue(New TypedValue(DxfCode.Start, "Line,"), 0)
                filterlist.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"), 1)

                Dim filter As New SelectionFilter(filterlist)
                Dim selRes As PromptSelectionResult = doc.Editor.GetSelection(filter)
                ' On a cancelled or empty pick nothing is labelled. Control still reaches the
                ' commit and the optional layer switch-off below.
                If selRes.Status = PromptStatus.OK Then
                    Dim ss As SelectionSet = selRes.Value
                    Dim idA As ObjectIdCollection = New ObjectIdCollection()
                    idA = New ObjectIdCollection(ss.GetObjectIds())
                    ' Each picked id is opened for read only. Nothing in this method writes to the
                    ' picked lines themselves.
                    For Each id As ObjectId In idA
                        Dim objekt As Entity = CType(trans.GetObject(id, OpenMode.ForRead), Entity)
                        If (TypeOf (objekt) Is Line) Then
                            Dim line As Line = CType(objekt, Line)
                            ' The suffix is reset to "d" for every line, so a suffix chosen for an
                            ' earlier SAN, TEH or HID line does not carry over. Lines on layers
                            ' other than the seven named below keep "d". It is module-level state
                            ' that is set before the label routines run, not passed to them as an
                            ' argument.
                            CIJEV_SUFIKS_PROFILA = "d"
                            If line.Layer = "SolvoZa_SAN_HL_VOD" Or line.Layer = "SolvoZa_SAN_TL_VOD" Or line.Layer = "SolvoZa_SAN_CIR_VOD" Then
                                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                            End If
                            If line.Layer = "SolvoZa_TEH_HL_VOD" Or line.Layer = "SolvoZa_TEH_TL_VOD" Or line.Layer = "SolvoZa_TEH_CIR_VOD" Then
                                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                            End If
                            If line.Layer = "SolvoZa_HID_VOD" Then
                                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_HID
                            End If

                            ' Only the xdata registered under SolvoZa is read. Xdata that other
                            ' applications attached to the same line is ignored here.
                            Dim resbuf = line.GetXDataForApplication("SolvoZa")

                            ' A line without SolvoZa xdata ends the whole command. Disposing the
                            ' transaction without a commit discards anything written through it
                            ' for earlier lines in this selection, and the helper layers are not
                            ' switched off.
                            If resbuf Is Nothing Then
                                trans.Dispose()
                                Exit Sub
                            End If
                            ' Each field starts as "0", so xdata with fewer entries leaves the
                            ' rest at "0", and mode checks against such a field simply fail.
                            Dim element0 As String = "0"
                            Dim element1 As String = "0"
                            Dim element2 As String = "0"
                            Dim element3 As String = "0"
                            Dim element4 As String = "0"
                            Dim element5 As String = "0"
                            Dim element6 As String = "0"
                            Dim element7 As String = "0"
                            Dim element8 As String = "0"
                            Dim element9 As String = "0"
                            Dim element10 As String = "0"
                            Dim element11 As String = "0"
                            Dim element12 As String = "0"
                            Dim element13 As String = "0"
                            Dim element14 As String = "0"
                            Dim element15 As String = "0"
                            Dim i As Integer = 0

                            ' The buffer from GetXDataForApplication begins with the application
                            ' name itself, so position 0 holds that name and data values follow
                            ' from position 1. An entry with no value would throw at ToString and
                            ' end the command at Greska.
                            For Each rb As TypedValue In resbuf
                                If i = 0 Then
                                    element0 = rb.Value.ToString()
                                End If
                                If i = 1 Then
                                    element1 = rb.Value.ToString()
                                End If
                                If i = 1 Then
                                    element2 = rb.Value.ToString()
                                End If
                                If i = 3 Then
                                    element3 = rb.Value.ToString()
                                End If
                                If i = 4 Then
                                    element4 = rb.Value.ToString()
                                End If
                                If i = 5 Then
                                    element5 = rb.Value.ToString()
                                End If
                                If i = 5 Then
                                    element6 = rb.Value.ToString()
                                End If
                                If i = 7 Then
                                    element7 = rb.Value.ToString()
                                End If
                                If i = 8 Then
                                    element8 = rb.Value.ToString()
                                End If
                                If i = 9 Then
                                    element9 = rb.Value.ToString()
                                End If
                                If i = 10 Then
                                    element10 = rb.Value.ToString()
                                End If
                                If i = 11 Then
                                    element11 = rb.Value.ToString()
                                End If
                                If i = 12 Then
                                    element12 = rb.Value.ToString()
                                End If
                                If i = 13 Then
                                    element13 = rb.Value.ToString()
                                End If
                                If i = 14 Then
                                    element14 = rb.Value.ToString()
                                End If
                                If i = 15 Then
                                    element15 = rb.Value.ToString()
                                End If
                                ' The counter advances for every entry. Entries past position 15
                                ' are walked through but stored nowhere.
                                i = i + 1
                            Next

                            'decimalu
                            Dim a As Double = 0.6
                            ' The current culture's decimal separator is read from the second
                            ' character of 0.6 as text. Every field is then rewritten to use that
                            ' separator, so "12.5" becomes "12,5" under a comma culture. Text
                            ' fields are changed as well, not only numbers, except that the name
                            ' element2, which builds companion names, keeps its dots under a comma
                            ' culture.
                            If Mid(a.ToString, 2, 1) = "." Then
                                element0 = element0.Replace(",", ".")
                                element1 = element1.Replace(",", ".")
                                element2 = element2.Replace(",", ".")
                                element3 = element3.Replace(",", ".")
                                element4 = element4.Replace(",", ".")
                                element5 = element5.Replace(",", ".")
                                element6 = element6.Replace(",", ".")
                                element7 = element7.Replace(",", ".")
                                element8 = element8.Replace(",", ".")
                                element9 = element9.Replace(",", ".")
                                element10 = element10.Replace(",", ".")
                                element11 = element11.Replace(",", ".")
                                element12 = element12.Replace(",", ".")
                                element13 = element13.Replace(",", ".")
                                element14 = element14.Replace(",", ".")
                                element15 = element15.Replace(",", ".")
                            End If
                            ' Only one of the two rewrite blocks can run, because the probe
                            ' character is either a dot or a comma. A culture whose separator is
                            ' neither leaves every field as read.
                            If Mid(a.ToString, 2, 1) = "," Then
                                element0 = element0.Replace(".", ",")
                                element1 = element1.Replace(".", ",")
                                element3 = element3.Replace(".", ",")
                                element4 = element4.Replace(".", ",")
                                element5 = element5.Replace(".", ",")
                                element6 = element6.Replace(".", ",")
                                element7 = element7.Replace(".", ",")
                                element8 = element8.Replace(".", ",")
                                element9 = element9.Replace(".", ",")
                                element10 = element10.Replace(".", ",")
                                element11 = element11.Replace(".", ",")
                                element12 = element12.Replace(".", ",")
                                element13 = element13.Replace(".", ",")
                                element14 = element14.Replace(".", ",")
                                element15 = element15.Replace(".", ",")
                            End If


                            ' The three mode checks are independent plain string comparisons. A
                            ' value that matches none of them produces no label for this line. The
                            ' mode words contain no dots or commas, so the separator rewrite above
                            ' cannot change them.
                            If element6 = "JEDNA_LINIJA" Then

                                ' The single-line mode needs no companion and passes the line's
                                ' own endpoints, its layer, element2 and element4.
                                ispis_teksta_za_jednu_liniju_cijevi_Bez_checkboxa(line.StartPoint, line.EndPoint, line.Layer.ToString, element2, element4)
                            End If


                            ' In the two-line mode, a line on either HL layer looks for a TL
                            ' companion. Every other layer, including the TL, CIR and HID ones,
                            ' takes the else branch and looks for an HL companion.
                            If element6 = "DVIJE_LINIJE" Then
                                If line.Layer = "SolvoZa_SAN_HL_VOD" Or line.Layer = "SolvoZa_TEH_HL_VOD" Then
                                    Dim tt1, tt2 As Point3d
                                    tt1 = line.StartPoint
                                    tt2 = line.EndPoint
                                    Dim sloj1 As String = line.Layer
                                    Dim sloj2 As String
                                    Dim d1 As String
                                    Dim lekijevi As ObjectIdCollection
                                    ' The companion's application name is element2 with its first
                                    ' two characters swapped for "TL"; for example, "HL45" becomes
                                    ' "TL45".
                                    d1 = Right(element2, element2.Length - 2)
                                    d1 = "TL" & d1
                                    lekijevi = New ObjectIdCollection
                                    Dim filterlist1(1) As TypedValue
                                    filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, d1), 0)
                                    filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV"), 1)
                                    Dim filter1 As New SelectionFilter(filterlist1)
                                    ' SelectAll searches the whole drawing without prompting, so
                                    ' the companion does not need to be in the user's pick. The
                                    ' filter names only xdata applications, so objects other than
                                    ' lines can come back; the type check below skips them.
                                    Dim selres1 As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter1)

                                    If selres1.Status = PromptStatus.OK Then
                                        Dim sss As SelectionSet = selres1.Value
                                        lekijevi = New ObjectIdCollection(sss.GetObjectIds())
                                        For Each idlejer As ObjectId In lekijevi

                                            Dim objekti As Entity = CType(trans.GetObject(idlejer, OpenMode.ForRead), Entity)

                                            If TypeOf (objekti) Is Line Then

                                                Dim liniez As Line = CType(objekti, Line)

                                                ' Only a companion whose start lies strictly inside
                                                ' a 56-unit square centred on the picked line's
                                                ' start is used. For a start at (100,100), a
                                                ' companion start at (127.9,100) passes, while one
                                                ' at (128,100) does not.
                                                If liniez.StartPoint.Y < line.StartPoint.Y + 28 And liniez.StartPoint.Y > line.StartPoint.Y - 28 Then
                                                    If liniez.StartPoint.X < line.StartPoint.X + 28 And liniez.StartPoint.X > line.StartPoint.X - 28 Then
                                                        Dim t1, t2 As Point3d
                                                        t1 = liniez.StartPoint
                                                        t2 = liniez.EndPoint
                                                        ' The companion's start is measured from the current
                                                        ' tt1 and its end from the current tt2. Start pairs
                                                        ' with start and end with end, so the result depends
                                                        ' on both lines being drawn in the same direction.
                                                        Dim l2x1 As Double = (t1.X - tt1.X) ^ 2
                                                        Dim l2y1 As Double = (t1.Y - tt1.Y) ^ 2
                                                        Dim l2 As Double = Math.Sqrt(l2x1 + l2y1)
                                                        Dim angle1 As Double = New Point2d(tt1.X, tt1.Y).GetVectorTo(New Point2d(t1.X, t1.Y)).Angle

                                                        Dim l3x1 As Double = (t2.X - tt2.X) ^ 2
                                                        Dim l3y1 As Double = (t2.Y - tt2.Y) ^ 2
                                                        Dim l3 As Double = Math.Sqrt(l3x1 + l3y1)
                                                        Dim angle2 As Double = New Point2d(tt2.X, tt2.Y).GetVectorTo(New Point2d(t2.X, t2.Y)).Angle

                                                        ' Each point is shifted by half its gap along the
                                                        ' angle toward the companion's matching end. For tt1
                                                        ' at (0,0) and a companion start at (0,10), l2 is
                                                        ' 10, angle1 is π/2, and PolarPoint receives a
                                                        ' distance of 5. When several companions pass the
                                                        ' window, each shift starts from the point the
                                                        ' previous one produced.
                                                        tt1 = CType(PolarPoint(tt1, angle1, l2 / 2), Point3d)
                                                        tt2 = CType(PolarPoint(tt2, angle2, l3 / 2), Point3d)

                                                        sloj2 = liniez.Layer

                                                    End If
                                                End If
                                            End If

                                        Next
                                    End If

                                    ' If no companion passed the window, tt1 and tt2 are still the
                                    ' line's own endpoints. The original endpoints are passed as
                                    ' well, so the routine receives both the shifted pair and the
                                    ' unshifted pair.
                                    ispis_teksta_za_dvije_linije_cijevi_Bez_Checkboxa_ISPIS(tt1, tt2, line.Layer, element2, element4, sloj1, line.StartPoint, line.EndPoint)
                                Else
                                    Dim tt1, tt2 As Point3d
                                    tt1 = line.StartPoint
                                    tt2 = line.EndPoint
                                    Dim sloj1 As String = line.Layer
                                    Dim sloj2 As String
                                    Dim d1 As String
                                    Dim lekijevi As ObjectIdCollection
                                    ' This mirrors the HL branch with the prefix reversed; for
                                    ' example, element2 "TL45" gives the companion name "HL45". An
                                    ' element2 shorter than two characters makes Right fail here,
                                    ' and the command ends at Greska.
                                    d1 = Right(element2, element2.Length - 2)
                                    d1 = "HL" & d1
                                    lekijevi = New ObjectIdCollection
                                    Dim filterlist1(1) As TypedValue
                                    filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, d1), 0)
                                    filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV"), 1)
                                    Dim filter1 As New SelectionFilter(filterlist1)
                                    Dim selres1 As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter1)

                                    If selres1.Status = PromptStatus.OK Then
                                        Dim sss As SelectionSet = selres1.Value
                                        lekijevi = New ObjectIdCollection(sss.GetObjectIds())
                                        For Each idlejer As ObjectId In lekijevi

                                            Dim objekti As Entity = CType(trans.GetObject(idlejer, OpenMode.ForRead), Entity)

                                            If TypeOf (objekti) Is Line Then

                                                Dim liniez As Line = CType(objekti, Line)

                                                If liniez.StartPoint.Y < line.StartPoint.Y + 28 And liniez.StartPoint.Y > line.StartPoint.Y - 28 Then
                                                    If liniez.StartPoint.X < line.StartPoint.X + 28 And liniez.StartPoint.X > line.StartPoint.X - 28 Then
                                                        Dim t1, t2 As Point3d
                                                        t1 = liniez.StartPoint
                                                        t2 = liniez.EndPoint
                                                        Dim l2x1 As Double = (t1.X - tt1.X) ^ 2
                                                        Dim l2y1 As Double = (t1.Y - tt1.Y) ^ 2
                                                        Dim l2 As Double = Math.Sqrt(l2x1 + l2y1)
                                                        Dim angle1 As Double = New Point2d(tt1.X, tt1.Y).GetVectorTo(New Point2d(t1.X, t1.Y)).Angle

                                                        Dim l3x1 As Double = (t2.X - tt2.X) ^ 2
                                                        Dim l3y1 As Double = (t2.Y - tt2.Y) ^ 2
                                                        Dim l3 As Double = Math.Sqrt(l3x1 + l3y1)
                                                        Dim angle2 As Double = New Point2d(tt2.X, tt2.Y).GetVectorTo(New Point2d(t2.X, t2.Y)).Angle

                                                        tt1 = CType(PolarPoint(tt1, angle1, l2 / 2), Point3d)
                                                        tt2 = CType(PolarPoint(tt2, angle2, l3 / 2), Point3d)

                                                        sloj2 = liniez.Layer

                                                    End If
                                                End If
                                            End If

                                        Next
                                    End If

                                    ' This call has the same shape as the HL branch: shifted
                                    ' points if a companion matched, otherwise the line's own
                                    ' endpoints.
                                    ispis_teksta_za_dvije_linije_cijevi_Bez_Checkboxa_ISPIS(tt1, tt2, line.Layer, element2, element4, sloj1, line.StartPoint, line.EndPoint)
                                End If
                            End If

                            ' In the three-line mode every layer looks for an "HT" companion. The
                            ' branches differ only in that the else side skips the search when
                            ' element2 already carries that prefix.
                            If element6 = "TRI_LINIJE" Then
                                If line.Layer = "SolvoZa_SAN_HL_VOD" Or line.Layer = "SolvoZa_TEH_HL_VOD" Then
                                    Dim tt1, tt2 As Point3d
                                    tt1 = line.StartPoint
                                    tt2 = line.EndPoint
                                    Dim sloj1 As String = line.Layer
                                    Dim d1 As String
                                    Dim lekijevi As ObjectIdCollection
                                    ' The companion's application name is element2 with "HT" in
                                    ' place of its first two characters; for example, "HL7"
                                    ' becomes "HT7".
                                    d1 = Right(element2, element2.Length - 2)
                                    d1 = "HT" & d1
                                    lekijevi = New ObjectIdCollection
                                    Dim filterlist1(1) As TypedValue
                                    filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, d1), 0)
                                    filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV"), 1)
                                    Dim filter1 As New SelectionFilter(filterlist1)
                                    Dim selres1 As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter1)

                                    If selres1.Status = PromptStatus.OK Then
                                        Dim sss As SelectionSet = selres1.Value
                                        lekijevi = New ObjectIdCollection(sss.GetObjectIds())
                                        For Each idlejer As ObjectId In lekijevi

                                            Dim objekti As Entity = CType(trans.GetObject(idlejer, OpenMode.ForRead), Entity)

                                            If TypeOf (objekti) Is Line Then

                                                Dim liniez As Line = CType(objekti, Line)

                                                If liniez.StartPoint.Y < line.StartPoint.Y + 28 And liniez.StartPoint.Y > line.StartPoint.Y - 28 Then
                                                    If liniez.StartPoint.X < line.StartPoint.X + 28 And liniez.StartPoint.X > line.StartPoint.X - 28 Then
                                                        Dim t1, t2 As Point3d
                                                        t1 = liniez.StartPoint
                                                        t2 = liniez.EndPoint

                                                        ' Unlike the two-line mode, the companion's own
                                                        ' endpoints replace tt1 and tt2 outright, with no
                                                        ' halfway shift. If several companions match, the
                                                        ' last one enumerated wins.
                                                        tt1 = t1
                                                        tt2 = t2

                                                    End If
                                                End If
                                            End If

                                        Next
                                    End If

                                    ' tt1 and tt2 are either a matched companion's endpoints or,
                                    ' when none matched, this line's own endpoints.
                                    ispis_teksta_za_TRI_linije_cijevi_Bez_Checkboxa_ISPIS(tt1, tt2, line.Layer, element2, element4, sloj1, line.StartPoint, line.EndPoint)
                                Else
                                    Dim tt1, tt2 As Point3d
                                    tt1 = line.StartPoint
                                    tt2 = line.EndPoint
                                    Dim sloj1 As String = line.Layer
                                    Dim d1 As String

                                    Dim lekijevi As ObjectIdCollection
                                    ' A line whose element2 already starts with "HT" skips the
                                    ' search, so its label is placed from its own endpoints.
                                    If Left(element2, 2) <> "HT" Then
                                        d1 = Right(element2, element2.Length - 2)
                                        d1 = "HT" & d1
                                        lekijevi = New ObjectIdCollection
                                        Dim filterlist1(1) As TypedValue
                                        filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, d1), 0)
                                        filterlist1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV"), 1)
                                        Dim filter1 As New SelectionFilter(filterlist1)
                                        Dim selres1 As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter1)

                                        If selres1.Status = PromptStatus.OK Then
                                            Dim sss As SelectionSet = selres1.Value
                                            lekijevi = New ObjectIdCollection(sss.GetObjectIds())
                                            For Each idlejer As ObjectId In lekijevi

                                                Dim objekti As Entity = CType(trans.GetObject(idlejer, OpenMode.ForRead), Entity)

                                                If TypeOf (objekti) Is Line Then

                                                    Dim liniez As Line = CType(objekti, Line)

                                                    If liniez.StartPoint.Y < line.StartPoint.Y + 28 And liniez.StartPoint.Y > line.StartPoint.Y - 28 Then
                                                        If liniez.StartPoint.X < line.StartPoint.X + 28 And liniez.StartPoint.X > line.StartPoint.X - 28 Then
                                                            Dim t1, t2 As Point3d
                                                            t1 = liniez.StartPoint
                                                            t2 = liniez.EndPoint

                                                            tt1 = t1
                                                            tt2 = t2

                                                        End If
                                                    End If
                                                End If

                                            Next
                                        End If
                                    End If

                                    ' The same call as in the HL branch. For an "HT" line, tt1 and
                                    ' tt2 are always the line's own start and end.
                                    ispis_teksta_za_TRI_linije_cijevi_Bez_Checkboxa_ISPIS(tt1, tt2, line.Layer, element2, element4, sloj1, line.StartPoint, line.EndPoint)
                                End If
                            End If
                        End If
                    Next

                End If
                ' Committing here keeps whatever was written through this transaction during the
                ' run. The early exit for missing xdata and the error path both leave without
                ' reaching it.
                trans.Commit()
                trans.Dispose()

            End Using
        End Using
        ' Switching the helper layers off happens only after a normal finish. Both the early exit
        ' and the jump to Greska bypass it.
        If INT_GASI_LEJERE = 1 Then
            gasi_lejere()
        End If
        Exit Sub
Greska:
        ' Shows the runtime error's text under the application name. Because the Using blocks are
        ' left by the jump, the transaction ends uncommitted.
        MsgBox(Err.Description, , Naziv_aplikacije)
    End Sub

End Module
