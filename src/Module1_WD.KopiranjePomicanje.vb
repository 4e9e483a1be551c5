' Two AutoCAD commands that work on SolvoZa drawing data. One finds the storey-marker circles and
' reads their SolvoZa_INFO xdata. It splits each field on semicolons into the module-wide LIST_
' collections, fills the grid of Form_kopiraj_na_sloj with the names and shows that form modally.
' The other lets the user pick SolvoZa objects and a base point, stores each selected line's
' endpoints as distance and angle around that point, runs W_jig and then translates every selected
' entity from the base point to point_KOPIRAJ. Both start with KREIRAJ_POTREBNE_LEJERE and may end
' with gasi_lejere when INT_GASI_LEJERE is 1.
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System.Math
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Newtonsoft.Json
Imports System.Net
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Windows
Imports SolvoZa.My.Resources

Partial Module Module1_WD

    ''' <summary>
    ''' Needs at least two storeys in the palette's ListView, or it only shows a message. When
    ''' marker circles are found, the LIST_ collections are cleared and refilled in step with the
    ''' new form's grid rows. If none are found, the lists keep their earlier contents and the form
    ''' still opens with an empty grid.
    ''' </summary>
    Public Sub kopirajnaslojeve()
        ' A runtime error in any statement below is skipped and execution resumes at the next
        ' statement, so errors never stop the command or reach the user.
        On Error Resume Next
        KREIRAJ_POTREBNE_LEJERE()
        Dim brojEtaza As Integer = mypalleteWD.ListView1.Items.Count
        Dim forma As Form_kopiraj_na_sloj
        Dim doc As Document
        Dim db As Database
        Dim ids As ObjectIdCollection
        Dim filterVrijednosti() As TypedValue
        Dim filter As SelectionFilter
        Dim rezOdabira As PromptSelectionResult
        Dim odabir As SelectionSet
        If brojEtaza < 2 Then
            MsgBox("Nije moguće koristiti naredbu ukoliko ne postoje minimalno dvije etaže!", MsgBoxStyle.OkOnly, Naziv_aplikacije)
        Else
            forma = New Form_kopiraj_na_sloj()
            doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            db = doc.Database
            ' The lock and the transaction cover only the reading. Both are released before the
            ' modal dialog opens.
            Using doc.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    ids = New ObjectIdCollection()
                    ReDim filterVrijednosti(1)
                    ' This selects, across the whole drawing, only circles that carry SolvoZa_INFO
                    ' xdata; those circles are the storey markers.
                    filterVrijednosti.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                    filterVrijednosti.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_INFO"), 1)
                    filter = New SelectionFilter(filterVrijednosti)
                    ' SelectAll does not prompt the user. If no matching circle exists, the status
                    ' is not OK and the whole reading block is skipped.
                    rezOdabira = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)
                    If rezOdabira.Status = PromptStatus.OK Then
                        odabir = rezOdabira.Value
                        ids = New ObjectIdCollection(odabir.GetObjectIds())
                        forma.DataGridView1.Rows.Clear()
                        LIST_Naziv_1.Clear()
                        LIST_Visina_2.Clear()
                        LIST_pt1_x_3.Clear()
                        LIST_pt1_y_4.Clear()
                        LIST_pt2_x_5.Clear()
                        LIST_pt2_y_6.Clear()
                        LIST_pt_x_7.Clear()
                        LIST_pt_y_8.Clear()
                        For Each objId As Object In ids
                            Dim brojac As Integer
                            Dim xData As ResultBuffer
                            Dim naziv, visina, pt1X, pt1Y, pt2X, pt2Y, ptX, ptY As String
                            Dim probniBroj As Double
                            Dim nizNaziv(), nizVisina(), nizPt1X(), nizPt1Y(), nizPt2X(), nizPt2Y(), nizPtX(), nizPtY() As String
                            Dim ent As Entity = CType(tr.GetObject(CType(objId, ObjectId), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                            brojac = 0
                            ' Index 0 of the returned buffer is the application name itself, so
                            ' brojac starts at 0 and the fields are taken from indices 1 to 8.
                            xData = ent.GetXDataForApplication("SolvoZa_INFO")
                            ' A marker without this xdata ends the whole command before the form
                            ' is shown, and the rows already gathered are not displayed.
                            If xData Is Nothing Then
                                tr.Dispose()
                                Exit Sub
                            End If
                            naziv = ""
                            visina = ""
                            pt1X = ""
                            pt1Y = ""
                            pt2X = ""
                            pt2Y = ""
                            ptX = ""
                            ptY = ""
                            ' Fields are positional: 1 is the name, 2 the height, then three X/Y
                            ' pairs for pt1, pt2 and pt. Values past index 8 are ignored, and
                            ' missing ones stay empty strings.
                            For Each vrijednost As TypedValue In xData
                                If brojac = 1 Then
                                    naziv = vrijednost.Value.ToString()
                                End If
                                If brojac = 2 Then
                                    visina = vrijednost.Value.ToString()
                                End If
                                If brojac = 3 Then
                                    pt1X = vrijednost.Value.ToString()
                                End If
                                If brojac = 4 Then
                                    pt1Y = vrijednost.Value.ToString()
                                End If
                                If brojac = 5 Then
                                    pt2X = vrijednost.Value.ToString()
                                End If
                                If brojac = 6 Then
                                    pt2Y = vrijednost.Value.ToString()
                                End If
                                If brojac = 7 Then
                                    ptX = vrijednost.Value.ToString()
                                End If
                                If brojac = 8 Then
                                    ptY = vrijednost.Value.ToString()
                                End If
                                brojac = brojac + 1
                            Next
                            ' Formatting 0.6 under the current culture shows the decimal separator
                            ' as its second character, "0.6" or "0,6". Every field is then
                            ' rewritten to that separator; for example, on a comma culture "3.5"
                            ' becomes "3,5". The name is rewritten too, so "P1.2" would become
                            ' "P1,2".
                            probniBroj = 0.6
                            If Mid(probniBroj.ToString(), 2, 1) = "." Then
                                naziv = naziv.Replace(",", ".")
                                visina = visina.Replace(",", ".")
                                pt1X = pt1X.Replace(",", ".")
                                pt1Y = pt1Y.Replace(",", ".")
                                pt2X = pt2X.Replace(",", ".")
                                pt2Y = pt2Y.Replace(",", ".")
                                ptX = ptX.Replace(",", ".")
                                ptY = ptY.Replace(",", ".")
                            End If
                            If Mid(probniBroj.ToString(), 2, 1) = "," Then
                                naziv = naziv.Replace(".", ",")
                                visina = visina.Replace(".", ",")
                                pt1X = pt1X.Replace(".", ",")
                                pt1Y = pt1Y.Replace(".", ",")
                                pt2X = pt2X.Replace(".", ",")
                                pt2Y = pt2Y.Replace(".", ",")
                                ptX = ptX.Replace(".", ",")
                                ptY = ptY.Replace(".", ",")
                            End If
                            ' Each field holds one value per storey, separated by semicolons, and
                            ' the same position in every field belongs to the same storey. For
                            ' example, naziv "P0;P1" with visina "0;3" gives storey P0 at height 0
                            ' and P1 at height 3.
                            nizNaziv = naziv.Split(";"c)
                            nizVisina = visina.Split(";"c)
                            nizPt1X = pt1X.Split(";"c)
                            nizPt1Y = pt1Y.Split(";"c)
                            nizPt2X = pt2X.Split(";"c)
                            nizPt2Y = pt2Y.Split(";"c)
                            nizPtX = ptX.Split(";"c)
                            nizPtY = ptY.Split(";"c)
                            ' The number of names sets how many rows are added, and every other
                            ' field is read at the same index.
                            For indeks As Integer = 0 To UBound(nizNaziv)
                                ' Only the name goes into the grid, in column 1. The other values
                                ' live only in the parallel LIST_ collections, which are added to
                                ' together with each row so that list index and row index match.
                                Dim red As Integer = forma.DataGridView1.Rows.Add()
                                forma.DataGridView1.Rows(red).Cells(1).Value = nizNaziv(indeks)
                                LIST_Naziv_1.Add(nizNaziv(indeks))
                                LIST_Visina_2.Add(nizVisina(indeks))
                                LIST_pt1_x_3.Add(nizPt1X(indeks))
                                LIST_pt1_y_4.Add(nizPt1Y(indeks))
                                LIST_pt2_x_5.Add(nizPt2X(indeks))
                                LIST_pt2_y_6.Add(nizPt2Y(indeks))
                                LIST_pt_x_7.Add(nizPtX(indeks))
                                LIST_pt_y_8.Add(nizPtY(indeks))
                            Next
                        Next
                    End If
                    ' The transaction only read data, so it is disposed without Commit.
                    tr.Dispose()
                End Using
            End Using
            ' The dialog runs with the document already unlocked and no transaction open.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(forma)
            If INT_GASI_LEJERE = 1 Then
                gasi_lejere()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lines in the selection first get their endpoints recorded relative to the base point in a
    ''' transaction that is not committed. The move itself is a pure translation of every selected
    ''' entity, applied in a second transaction that is committed.
    ''' </summary>
    Public Sub pomakniobjekte()
        On Error Resume Next
        KREIRAJ_POTREBNE_LEJERE()
        Ident_shema = 0
        Timedate()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim baznaTocka, odabranaTocka As Point3d
        Dim rezTocke As PromptPointResult
        Dim opcijeTocke As New PromptPointOptions("")
        Dim filterVrijednosti(0) As TypedValue
        ' Only objects carrying "SolvoZa" xdata can be picked; this is a different application name
        ' from the storey markers.
        filterVrijednosti.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"), 0)
        Dim filter As New SelectionFilter(filterVrijednosti)
        ' If the selection is cancelled or empty, nothing is moved, but the layer step at the end
        ' still runs.
        Dim rezOdabira As PromptSelectionResult = doc.Editor.GetSelection(filter)
        Dim ids As ObjectIdCollection
        Dim jig As W_jig
        Dim krajnjaTocka As Point3d
        Dim bt As BlockTable
        Dim objId As Object
        Dim ent As Entity
        Dim linija As Line
        Dim boja As Integer
        Dim dxPoc, dyPoc, dxKraj, dyKraj As Double
        Dim bt2 As BlockTable
        Dim odabir As SelectionSet
        Dim ids2 As ObjectIdCollection
        Dim id2 As ObjectId
        If rezOdabira.Status = PromptStatus.OK Then
            opcijeTocke.Message = vbLf & "Oznacite baznu tocku (ili pritisnite ESC za izlaz): "
            opcijeTocke.UseBasePoint = False
            rezTocke = doc.Editor.GetPoint(opcijeTocke)
            ' The value is read before the status check below, so point_START_KOPIRAJ is assigned
            ' even when the prompt is cancelled.
            odabranaTocka = rezTocke.Value
            baznaTocka = New Point3d(odabranaTocka.X, odabranaTocka.Y, 0)
            ' With CheckBox7 checked the base point is flattened to Z 0. Otherwise it keeps the
            ' picked Z, which then also enters the translation.
            If mypalleteWD.CheckBox7.Checked Then
                baznaTocka = New Point3d(odabranaTocka.X, odabranaTocka.Y, 0)
            Else
                baznaTocka = New Point3d(odabranaTocka.X, odabranaTocka.Y, rezTocke.Value.Z)
            End If
            point_START_KOPIRAJ = baznaTocka
            ' This exit and the one after the jig skip the gasi_lejere step at the end.
            If rezTocke.Status = PromptStatus.Cancel Then
                Exit Sub
            End If
            ' The reset comes before the jig, and the move below runs only if ident_kopiraj is no
            ' longer 0 after StartJig returns. This keeps a value left from an earlier run from
            ' triggering a move.
            ident_kopiraj = 0
            ids = New ObjectIdCollection()
            ids = New ObjectIdCollection(rezOdabira.Value.GetObjectIds())
            ' This transaction only collects values and is never committed, so nothing in the
            ' drawing changes here even though the entities are opened for write.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                bt = CType(tr.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), BlockTableRecord)
                DULJ_LINIJE_1.Clear()
                DULJ_LINIJE_2.Clear()
                KUT_DULJ_LINIJE_1.Clear()
                KUT_DULJ_LINIJE_2.Clear()
                BOJA_LINIJE_KOPIRAJ.Clear()
                ' Only Line entities are recorded, so the five lists index lines in selection
                ' order, not all selected objects.
                For Each objId In ids
                    ent = CType(tr.GetObject(CType(objId, ObjectId), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Entity)
                    If TypeOf ent Is Line Then
                        linija = CType(ent, Line)
                        boja = linija.ColorIndex
                        BOJA_LINIJE_KOPIRAJ.Add(boja)
                        ' Each endpoint is stored in polar form around the base point, as planar
                        ' distance plus the angle of the vector from it. For example, base (0,0)
                        ' and start (3,4) give distance 5 and an angle of about 0.927 rad; Z is
                        ' ignored.
                        dxPoc = (linija.StartPoint.X - point_START_KOPIRAJ.X) ^ 2
                        dyPoc = (linija.StartPoint.Y - point_START_KOPIRAJ.Y) ^ 2
                        DULJ_LINIJE_1.Add(Sqrt(dxPoc + dyPoc))
                        KUT_DULJ_LINIJE_1.Add(New Point2d(point_START_KOPIRAJ.X, point_START_KOPIRAJ.Y).GetVectorTo(New Point2d(linija.StartPoint.X, linija.StartPoint.Y)).Angle)
                        dxKraj = (linija.EndPoint.X - point_START_KOPIRAJ.X) ^ 2
                        dyKraj = (linija.EndPoint.Y - point_START_KOPIRAJ.Y) ^ 2
                        DULJ_LINIJE_2.Add(Sqrt(dxKraj + dyKraj))
                        KUT_DULJ_LINIJE_2.Add(New Point2d(point_START_KOPIRAJ.X, point_START_KOPIRAJ.Y).GetVectorTo(New Point2d(linija.EndPoint.X, linija.EndPoint.Y)).Angle)
                    End If
                Next
            End Using
            jig = New W_jig()
            jig.StartJig()
            If ident_kopiraj = 0 Then
                Exit Sub
            End If
            ' The target point is taken from point_KOPIRAJ once the jig has run.
            krajnjaTocka = point_KOPIRAJ
            Using tr2 As Transaction = db.TransactionManager.StartTransaction()
                bt2 = CType(tr2.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockTable)
                Dim btr2 As BlockTableRecord = CType(tr2.GetObject(bt2(BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), BlockTableRecord)
                odabir = rezOdabira.Value
                ids2 = New ObjectIdCollection()
                ids2 = New ObjectIdCollection(odabir.GetObjectIds())
                For Each id2 In ids2
                    Dim objekt As Entity = CType(tr2.GetObject(id2, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Entity)
                    Dim vektorX As New Vector3d(1, 0, 0)
                    Dim vektorY As New Vector3d(0, 1, 0)
                    Dim vektorZ As New Vector3d(0, 0, 1)
                    ' Source and target frames use the same three axes, so the axis choice cancels
                    ' out and the matrix only translates by krajnjaTocka minus baznaTocka. For
                    ' example, base (10,0,0) and target (15,5,0) move every entity by (5,5,0).
                    Dim matrica As Matrix3d = Matrix3d.AlignCoordinateSystem(baznaTocka, vektorY, vektorX, vektorZ, krajnjaTocka, vektorY, vektorX, vektorZ)
                    objekt.TransformBy(matrica)
                Next
                ' Commit makes the move permanent; this is the only step in either command that
                ' changes the drawing.
                tr2.Commit()
                tr2.Dispose()
            End Using
        End If
        ' Reached after a completed move and also when the object selection fails, but not after
        ' the exits on a cancelled point or on a jig that leaves ident_kopiraj at 0.
        If INT_GASI_LEJERE = 1 Then
            gasi_lejere()
        End If
    End Sub

End Module
