' Rebuilds 3D pipe solids from selected centre lines in the active drawing, then looks for joints
' where pipe ends meet. The user picks entities that carry SolvoZa_CIJEV or WDObjekt3D xdata.
' Selected solids are erased, and so are block references with WDObjekt3D data. Each
' non-degenerate line with SolvoZa xdata gets a circle swept along it, centred on the line's
' midpoint and tagged with the line's own fields. Each such line also leaves two endpoint entries
' in a set of parallel lists. A second pass groups entries whose rounded coordinates coincide,
' picks the largest width at each joint and hands it to crtaj_luk. Everything runs inside one
' outer transaction that commits only at the very end, so any early exit undoes the whole run.
Imports System.Data.OleDb
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports System.Runtime.InteropServices
Imports System.Runtime
Imports System.Management

Partial Module Module1_WD

    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads the user's selection from the active
    ''' document, which it expects to exist, and writes new solids into model space. It also
    ''' triggers whatever crtaj_luk draws at each joint it finds.
    ''' </summary>
    Public Sub otkrij_poziciju_luka()

        ' broj_public is declared outside this method. It is zeroed at the start of every run,
        ' before the first crtaj_luk call.
        broj_public = 0

        ' Holds one direction per endpoint entry: the owning line's start minus end, stored as a
        ' Point3d. Both entries of a line get the same value.
        Dim lijevi_donji As New List(Of Point3d)
        ' Endpoint entries. Index 2k is the start point and 2k+1 the end point of the k-th line
        ' that reached the sweep. The other entry lists (SolidX1_lista, Sirina_lista,
        ' lijevi_donji, Sirina5_lista, Sirina_lista_solid) are indexed the same way and must grow
        ' together.
        Dim zavrsni_tocki_lista1 As New List(Of Point3d)
        ' Owning line's ObjectId per entry. The joint pass overwrites an entry with ObjectId.Null
        ' once a joint has claimed it, and that is what keeps an entry from being counted at two
        ' joints.
        Dim SolidX1_lista As New List(Of ObjectId)
        ' Width text per entry: the line's sirina3a string, after it has been rewritten to the
        ' current decimal separator. Joints join these with ';' and parse them with CDbl.
        Dim Sirina_lista As New List(Of String)
        Dim Naziv_lista As New List(Of String)
        Dim simbol_lista As New List(Of String)
        Dim opis_lista As New List(Of String)
        Dim Naziv3_lista As New List(Of String)
        Dim redukcija_veci_lista As New List(Of String)
        Dim redukcija_manji_lista As New List(Of String)
        ' Rounded length of the owning line, one value per entry. The joint pass hands it to
        ' crtaj_luk as double_sirina1 or double_sirina2.
        Dim Sirina_lista_solid As New List(Of Double)
        ' Receives the line's sirina3a once per entry, in step with Sirina_lista_solid.
        Dim profil_lista As New List(Of String)
        ' Marks each entry as the start ("S") or the end ("P") of its line. It is passed to
        ' crtaj_luk as the marker of the matched entry.
        Dim Sirina5_lista As New List(Of String)
        ' Ids of the lines that reached the sweep, in selection order. The joint pass walks this
        ' list, so this order decides which line claims a shared joint first.
        Dim PUNOBJEKTA_lista_solid As New List(Of ObjectId)

        ' Filled in pairs by index with redukcija_manji_lista. Element i of each list forms one
        ' pair, and every pair holds the larger value here. For example, index 0 pairs 25 with 20
        ' and index 20 pairs 110 with 90.
        redukcija_veci_lista.Add("25")
        redukcija_manji_lista.Add("20")
        redukcija_veci_lista.Add("32")
        redukcija_manji_lista.Add("20")
        redukcija_veci_lista.Add("32")
        redukcija_manji_lista.Add("25")
        redukcija_veci_lista.Add("40")
        redukcija_manji_lista.Add("20")
        redukcija_veci_lista.Add("40")
        redukcija_manji_lista.Add("25")
        redukcija_veci_lista.Add("40")
        redukcija_manji_lista.Add("32")
        redukcija_veci_lista.Add("50")
        redukcija_manji_lista.Add("20")
        redukcija_veci_lista.Add("50")
        redukcija_manji_lista.Add("25")
        redukcija_veci_lista.Add("50")
        redukcija_manji_lista.Add("32")
        redukcija_veci_lista.Add("50")
        redukcija_manji_lista.Add("40")
        redukcija_veci_lista.Add("63")
        redukcija_manji_lista.Add("25")
        redukcija_veci_lista.Add("63")
        redukcija_manji_lista.Add("32")
        redukcija_veci_lista.Add("63")
        redukcija_manji_lista.Add("40")
        redukcija_veci_lista.Add("63")
        redukcija_manji_lista.Add("50")
        redukcija_veci_lista.Add("75")
        redukcija_manji_lista.Add("40")
        redukcija_veci_lista.Add("75")
        redukcija_manji_lista.Add("50")
        redukcija_veci_lista.Add("75")
        redukcija_manji_lista.Add("63")
        redukcija_veci_lista.Add("90")
        redukcija_manji_lista.Add("50")
        redukcija_veci_lista.Add("90")
        redukcija_manji_lista.Add("63")
        redukcija_veci_lista.Add("90")
        redukcija_manji_lista.Add("75")
        redukcija_veci_lista.Add("110")
        redukcija_manji_lista.Add("63")
        redukcija_veci_lista.Add("110")
        redukcija_manji_lista.Add("75")
        redukcija_veci_lista.Add("110")
        redukcija_manji_lista.Add("90")

        Dim sada_datum As String = Timedate()

        ' The selection and the database both come from the active document. The same database is
        ' used later for the nested sweep transaction.
        Dim pDocX1 As Document = Application.DocumentManager.MdiActiveDocument
        Dim pDbX1 As Database = pDocX1.Database

        Dim pPrKo As New PromptPointOptions("")

        ' Four-entry filter. The <OR and OR> operators wrap two xdata application-name tests, so
        ' an entity passes if it has xdata under either name, whatever its type.
        Dim f_ss(3) As TypedValue

        'FILTER za objekte cijevi
        f_ss(0) = New TypedValue(DxfCode.Operator, "<OR")
        f_ss(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV")
        f_ss(2) = New TypedValue(DxfCode.ExtendedDataRegAppName, "WDObjekt3D")
        f_ss(3) = New TypedValue(DxfCode.Operator, "OR>")
        '##
        Dim f2 As New SelectionFilter(f_ss)
        ' Prompts the user to pick entities and keeps only those that pass the filter. Any status
        ' other than OK, such as a cancelled pick, ends the method before a transaction starts, so
        ' the drawing is left untouched.
        Dim ap = pDocX1.Editor.GetSelection(f2)

        If ap.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        ' The selected ids keep the selection order. That order decides which lines get solids and
        ' endpoint entries first.
        Dim ids As New ObjectIdCollection
        ids = New ObjectIdCollection(ap.Value.GetObjectIds)

        ' Outer transaction for the whole run. The erasures, the solids committed by the nested
        ' transactions and the temporary trace entities all persist only through its Commit at the
        ' end. An Exit Sub, a Return or an exception before that disposes it uncommitted and rolls
        ' everything back.
        Using tx1 As Transaction = pDbX1.TransactionManager.StartTransaction()
            Dim b_X1 As BlockTable = CType(tx1.GetObject(pDbX1.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Model space is opened for write because each line's temporary trace circle and path
            ' line are appended to it.
            Dim RASPORED_X1 As BlockTableRecord = tx1.GetObject(b_X1(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            For Each objId In ids
                ' Every selected entity is opened for write, so Erase can be called on it
                ' directly. Solid3d, BlockReference and Line are handled below; any other type
                ' passes through unchanged.
                Dim ent As Entity = CType(tx1.GetObject(objId, OpenMode.ForWrite), Entity)
                If TypeOf (ent) Is Solid3d Then
                    ' Every selected Solid3d is erased. New solids are created only further down,
                    ' one for each qualifying line.
                    ent.Erase()
                End If
                If TypeOf (ent) Is BlockReference Then
                    Dim br As BlockReference = CType(ent, BlockReference)

                    REM Check the RegApp table for our application.
                    Dim acRegAppTbl As RegAppTable
                    ' Makes sure WDObjekt3D is in the RegApp table. The table is upgraded to write
                    ' only when the name is missing. Xdata can only be attached under a registered
                    ' application name.
                    acRegAppTbl = tx1.GetObject(pDbX1.RegAppTableId, OpenMode.ForRead)

                    If Not acRegAppTbl.Has("WDObjekt3D") Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "WDObjekt3D"

                        REM Add the new RegApp table record.
                        acRegAppTbl.Add(acRegAppTblRec)

                        REM Add the new RegApp table record to the transaction.
                        tx1.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' A block reference is erased only when it has WDObjekt3D xdata. One picked up
                    ' only through SolvoZa_CIJEV stays in the drawing.
                    Dim rbA As ResultBuffer = br.GetXDataForApplication("WDObjekt3D")
                    If rbA Is Nothing Then
                    Else
                        ent.Erase()
                    End If
                End If

                If TypeOf (ent) Is Line Then
                    Dim l2 As Line = CType(ent, Line)

                    REM Check the RegApp table for our application.
                    Dim acRegAppTbl As RegAppTable
                    ' Same registration step, done for SolvoZa before that application's xdata is
                    ' read from the line.
                    acRegAppTbl = tx1.GetObject(pDbX1.RegAppTableId, OpenMode.ForRead)

                    If Not acRegAppTbl.Has("SolvoZa") Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "SolvoZa"

                        REM Add the new RegApp table record.
                        acRegAppTbl.Add(acRegAppTblRec)

                        REM Add the new RegApp table record to the transaction.
                        tx1.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    Dim rb As ResultBuffer = l2.GetXDataForApplication("SolvoZa")

                    ' A line without SolvoZa xdata (the filter admits it by SolvoZa_CIJEV or
                    ' WDObjekt3D) gets no solid and takes no part in joints; the run goes on.
                    If rb Is Nothing Then Continue For

                    ' Every field starts as "0". A buffer with fewer than sixteen values therefore
                    ' leaves the missing fields at "0" rather than Nothing, and CDbl(sirina3a)
                    ' then yields a zero radius.
                    Dim SF As String = "0"
                    Dim Gr As String = "0"

                    '#######################
                    Dim naziv3a As String = "0"
                    Dim naziv4a As String = "0"

                    Dim sirina3a As String = "0"
                    Dim sirina4a As String = "0"

                    Dim tloc As String = "0"
                    Dim tloc_d As String = "0"
                    '#########################

                    Dim Sx As String = "0"
                    Dim Sy As String = "0"

                    Dim naziv0 As String = "0"
                    Dim naziv As String = "0"
                    Dim naziv2 As String = "0"
                    Dim Sz As String = "0"
                    Dim naziv5 As String = "0"
                    Dim opisS As String = "0"

                    Dim poz As Integer = 0

                    ' Fields are assigned purely by position in the buffer, 0 through 15. Values
                    ' past position 15 are ignored, and each value is kept as text whatever its
                    ' type code. sirina3a (position 4) drives the radius and the joint widths. All
                    ' fields except SF are later handed unchanged to XDATA_upisi_u_objekt.
                    For Each tv As TypedValue In rb
                        If poz = 0 Then SF = tv.Value.ToString
                        If poz = 1 Then Gr = tv.Value.ToString

                        If poz = 2 Then naziv3a = tv.Value.ToString
                        If poz = 3 Then naziv4a = tv.Value.ToString
                        If poz = 4 Then sirina3a = tv.Value.ToString
                        If poz = 5 Then sirina4a = tv.Value.ToString
                        If poz = 6 Then tloc = tv.Value.ToString
                        If poz = 7 Then tloc_d = tv.Value.ToString
                        If poz = 8 Then Sx = tv.Value.ToString
                        If poz = 9 Then Sy = tv.Value.ToString
                        If poz = 10 Then naziv0 = tv.Value.ToString
                        If poz = 11 Then naziv = tv.Value.ToString
                        If poz = 12 Then naziv2 = tv.Value.ToString
                        If poz = 13 Then Sz = tv.Value.ToString
                        If poz = 14 Then naziv5 = tv.Value.ToString

                        If poz = 15 Then opisS = tv.Value.ToString
                        poz += 1
                    Next

                    ' eps is a probe value. Under the current culture its text is "0.6" or "0,6",
                    ' so character 2 shows the decimal separator that CDbl will expect.
                    Dim eps As Double = 0.6

                    ' Dot culture: commas in all sixteen fields become dots, for example "32,5"
                    ' becomes "32.5", so CDbl(sirina3a) below can parse it. Text fields are
                    ' rewritten too, and the values written to the new solid are these rewritten
                    ' ones.
                    If Mid(eps.ToString, 2, 1) = "." Then
                        SF = SF.Replace(",", ".")
                        Gr = Gr.Replace(",", ".")

                        naziv3a = naziv3a.Replace(",", ".")
                        naziv4a = naziv4a.Replace(",", ".")
                        sirina3a = sirina3a.Replace(",", ".")
                        sirina4a = sirina4a.Replace(",", ".")
                        tloc = tloc.Replace(",", ".")
                        tloc_d = tloc_d.Replace(",", ".")

                        Sx = Sx.Replace(",", ".")
                        Sy = Sy.Replace(",", ".")

                        naziv0 = naziv0.Replace(",", ".")

                        naziv = naziv.Replace(",", ".")
                        naziv2 = naziv2.Replace(",", ".")
                        Sz = Sz.Replace(",", ".")
                        naziv5 = naziv5.Replace(",", ".")
                        opisS = opisS.Replace(",", ".")
                    End If

                    ' Comma culture does the reverse, turning "32.5" into "32,5". At most one of
                    ' the two blocks runs. A culture whose separator is neither character leaves
                    ' all fields as read.
                    If Mid(eps.ToString, 2, 1) = "," Then
                        SF = SF.Replace(".", ",")
                        Gr = Gr.Replace(".", ",")

                        naziv3a = naziv3a.Replace(".", ",")
                        naziv4a = naziv4a.Replace(".", ",")
                        sirina3a = sirina3a.Replace(".", ",")
                        sirina4a = sirina4a.Replace(".", ",")
                        tloc = tloc.Replace(".", ",")
                        tloc_d = tloc_d.Replace(".", ",")

                        Sx = Sx.Replace(".", ",")
                        Sy = Sy.Replace(".", ",")

                        naziv0 = naziv0.Replace(".", ",")

                        naziv = naziv.Replace(".", ",")
                        naziv2 = naziv2.Replace(".", ",")
                        Sz = Sz.Replace(".", ",")
                        naziv5 = naziv5.Replace(".", ",")
                        opisS = opisS.Replace(".", ",")
                    End If

                    ' A line whose start and end coincide exactly gets nothing here: no solid, no
                    ' endpoint entries and no part in any joint.
                    If l2.StartPoint.X = l2.EndPoint.X And l2.StartPoint.Y = l2.EndPoint.Y And l2.StartPoint.Z = l2.EndPoint.Z Then
                    Else
                        REM ------------------------START TRACE STUF----------------------------
                        Dim ptr_TRACE As Double = 20
                        ' Radius = width × 0.1 / 2, so sirina3a "32" gives 1.6. The 20 above is
                        ' always overwritten. CDbl throws on text that is not a number in the
                        ' current culture. That exception is outside the Try below, so it ends the
                        ' method with tx1 uncommitted.
                        ptr_TRACE = CDbl(sirina3a)
                        ptr_TRACE = ptr_TRACE * 0.1 / 2

                        Dim pt0_TRACE As Point3d = l2.StartPoint
                        Dim pt1_TRACE As Point3d = l2.EndPoint

                        ' On each axis where the trace start and end share a coordinate, the end
                        ' is moved back by 0.001. This leaves no zero component in the path
                        ' direction. Example: (0,0,0) to (100,0,0) becomes (0,0,0) to
                        ' (100,-0.001,-0.001). The selected line keeps its own points.
                        If pt1_TRACE.X = pt0_TRACE.X Then
                            pt1_TRACE = New Point3d(pt1_TRACE.X - 0.001, pt1_TRACE.Y, pt1_TRACE.Z)
                        End If
                        If pt1_TRACE.Y = pt0_TRACE.Y Then
                            pt1_TRACE = New Point3d(pt1_TRACE.X, pt1_TRACE.Y - 0.001, pt1_TRACE.Z)
                        End If
                        If pt1_TRACE.Z = pt0_TRACE.Z Then
                            pt1_TRACE = New Point3d(pt1_TRACE.X, pt1_TRACE.Y, pt1_TRACE.Z - 0.001)
                        End If

                        ' The profile circle is centred on the trace start with the default normal
                        ' of a new Circle. It stays in model space only until the sweep is done.
                        Dim acCirc As New Circle()
                        acCirc.SetDatabaseDefaults(pDbX1)

                        acCirc.Center = pt0_TRACE

                        acCirc.Radius = ptr_TRACE
                        acCirc.Visible = True

                        RASPORED_X1.AppendEntity(acCirc)
                        tx1.AddNewlyCreatedDBObject(acCirc, True)

                        ' Temporary sweep path from the trace start to the nudged end. Unlike the
                        ' selected line, it carries no xdata.
                        Dim acLine As New Line(pt0_TRACE, pt1_TRACE)
                        acLine.SetDatabaseDefaults(pDbX1)

                        RASPORED_X1.AppendEntity(acLine)
                        tx1.AddNewlyCreatedDBObject(acLine, True)

                        ' Midpoint of the trace, taken with the nudged end. It can differ from the
                        ' line's true midpoint by up to 0.0005 on each axis. The finished solid is
                        ' moved so that its centroid lands here.
                        Dim acPoint3dRES As New Point3d((pt0_TRACE.X + pt1_TRACE.X) / 2, (pt0_TRACE.Y + pt1_TRACE.Y) / 2, (pt0_TRACE.Z + pt1_TRACE.Z) / 2)

                        ' The active document is resolved again. acCurDb is the same database as
                        ' pDbX1, so the transaction started below is nested inside tx1.
                        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

                        Dim acCurDb As Database = acDoc.Database
                        Dim acEd As Editor = acDoc.Editor

                        ' The line is recorded before the sweep; if the sweep fails, the whole
                        ' run is undone.
                        PUNOBJEKTA_lista_solid.Add(l2.ObjectId)

                        ' The ids let the nested transaction reopen the circle and line that tx1
                        ' created.
                        Dim acCircId As ObjectId = acCirc.ObjectId
                        Dim acLineId As ObjectId = acLine.ObjectId

                        REM ------ ------start create solid---- -----------
                        Dim tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                        Using tr
                            ' Any failure in the sweep is reported, and leaving the method
                            ' disposes tx1 uncommitted, so the whole run is undone.
                            Try
                                REM ensure that both the entities are the proper type
                                Dim acEntBase As Entity = TryCast(tr.GetObject(acCircId, OpenMode.ForRead), Entity)
                                ' TryCast gives Nothing rather than throwing on a wrong type. In
                                ' that case Return leaves the whole method, and tx1 is disposed
                                ' without a commit just as on the Catch path.
                                Dim acCurve As Curve = TryCast(tr.GetObject(acLineId, OpenMode.ForRead), Curve)
                                If (acEntBase Is Nothing OrElse acCurve Is Nothing) Then
                                    acEd.WriteMessage(vbLf & "Problem opening the selected entities.")
                                    Return
                                End If

                                REM set our sweep options. They will default to very simple options,
                                REM so let's initialize them via our SweepOptionsBuilder 
                                REM class in order to benefit from some sensible defaults
                                Dim sweepOptsBdr As New SweepOptionsBuilder
                                ' The profile is aligned to the path, and its base point is the
                                ' path start, which is also the circle's centre. Bank lets the
                                ' profile follow the path's twist.
                                sweepOptsBdr.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                                sweepOptsBdr.BasePoint = acCurve.StartPoint
                                sweepOptsBdr.Bank = True

                                REM create the solid via the CreateSweptSolid method
                                Dim acSol3D As New Solid3d()
                                acSol3D.CreateSweptSolid(acEntBase, acCurve, sweepOptsBdr.ToSweepOptions())

                                REM set the transform of our solid to be coincident with the pipe
                                Dim ucsy As Vector3d = New Vector3d(1, 0, 0)
                                Dim ucsx As Vector3d = New Vector3d(0, 1, 0)
                                Dim ucsz As Vector3d = New Vector3d(0, 0, 1)

                                Dim matUCS_solid As Matrix3d

                                ' The centroid is read from the freshly swept solid before it
                                ' joins the database. It is the reference point for the move.
                                Dim props As Solid3dMassProperties = acSol3D.MassProperties

                                matUCS_solid = Matrix3d.AlignCoordinateSystem(props.Centroid, ucsx, ucsy, ucsz, acPoint3dRES, ucsx, ucsy, ucsz)

                                acSol3D.TransformBy(matUCS_solid)

                                ' Model space is reopened through the nested transaction, so the
                                ' solid is appended and registered within tr.
                                Dim ms_X1 As BlockTable = DirectCast(tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
                                Dim RASPORED_X1_ As BlockTableRecord = DirectCast(tr.GetObject(ms_X1(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                                RASPORED_X1_.AppendEntity(acSol3D)
                                tr.AddNewlyCreatedDBObject(acSol3D, True)

                                ' The solid is tagged under WDObjekt3D with the line's normalized
                                ' fields, every one except SF, and then gets the line's layer.
                                ' Both helpers receive only the new ObjectId, and they run while
                                ' tr is still open.
                                XDATA_upisi_u_objekt(acSol3D.ObjectId, "WDObjekt3D", Gr, naziv3a, naziv4a, sirina3a, sirina4a, tloc, tloc_d, Sx, Sy, naziv0, naziv, naziv2, Sz, naziv5, opisS)
                                izmjena_lejer_solida(acSol3D.ObjectId, l2.Layer)

                                REM commit the current transaction
                                tr.Commit()
                            Catch ex As Exception
                                acEd.WriteMessage(vbLf & "Problem creating the pipe solid: " & ex.Message)
                                Exit Sub
                            End Try
                        End Using
                        REM ------ ------end create solid---- -----------

                        acCirc.Erase()
                        acLine.Erase()

                        REM ------------------------END TRACE STUF----------------------------
                        '----

                        zavrsni_tocki_lista1.Add(l2.StartPoint)
                        SolidX1_lista.Add(l2.ObjectId)
                        Sirina_lista.Add(sirina3a)

                        ' The direction is stored as start − end, so (0,0,0) to (100,0,0) gives
                        ' (−100,0,0). It uses the line's real end, not the nudged trace end.
                        Dim filet_v As Point3d = New Point3d(l2.StartPoint.X - l2.EndPoint.X, l2.StartPoint.Y - l2.EndPoint.Y, l2.StartPoint.Z - l2.EndPoint.Z)
                        lijevi_donji.Add(filet_v)
                        Sirina5_lista.Add("S")
                        '---
                        zavrsni_tocki_lista1.Add(l2.EndPoint)
                        SolidX1_lista.Add(l2.ObjectId)
                        Sirina_lista.Add(sirina3a)

                        Dim filet_v2 As Point3d = New Point3d(l2.StartPoint.X - l2.EndPoint.X, l2.StartPoint.Y - l2.EndPoint.Y, l2.StartPoint.Z - l2.EndPoint.Z)
                        lijevi_donji.Add(filet_v2)
                        Sirina5_lista.Add("P")

                        '------tu je originalni dio cijevi, moze se vvaditi----
                        Dim yyy1 As Double
                        Dim xxx1 As Double
                        Dim zzz1 As Double
                        Dim bk1 As Double
                        Dim bl1 As Double
                        Dim sad_udaljenost As Double
                        Dim sad_udaljenost_br As Double

                        ' Line length is sqrt(dx² + dy² + dz²), rounded to two decimals. Example:
                        ' (0,0,0) to (300,400,0) gives sqrt(90000 + 160000) = 500.00.
                        xxx1 = l2.EndPoint.X - l2.StartPoint.X
                        yyy1 = l2.EndPoint.Y - l2.StartPoint.Y
                        zzz1 = l2.EndPoint.Z - l2.StartPoint.Z
                        Dim potencija01 As Double = 2

                        bk1 = xxx1 ^ potencija01
                        bl1 = yyy1 ^ potencija01
                        Dim bn01 As Double = zzz1 ^ potencija01
                        Dim bm1 As Double = bk1 + bl1 + bn01
                        sad_udaljenost = Math.Sqrt(bm1)

                        sad_udaljenost_br = Math.Round(sad_udaljenost, 2)

                        ' Added twice, once for each endpoint entry, so index k here matches entry
                        ' k in zavrsni_tocki_lista1.
                        Sirina_lista_solid.Add(sad_udaljenost_br)
                        profil_lista.Add(sirina3a)

                        Sirina_lista_solid.Add(sad_udaljenost_br)
                        profil_lista.Add(sirina3a)

                    End If
                End If
            Next

            Dim p As Double = 0

            ' Joint pass. For each line that reached the sweep, in the same order, its start point
            ' and then its end point are compared with every endpoint entry recorded above.
            For Each objId As ObjectId In PUNOBJEKTA_lista_solid
                p += 1

                Dim RED As Integer = 0
                Dim RED2 As Integer = 0

                ' Semicolon-joined widths gathered at this line's start (solidCrta1) and end
                ' (solidCrta2). Both start empty for every line.
                Dim solidCrta1 As String = ""
                Dim solidCrta2 As String = ""

                ' Arguments for crtaj_luk. Each match overwrites them, so every call uses the
                ' point, direction, marker and owner length of the most recently matched entry.
                Dim tocka3D_start As Point3d = New Point3d(0.0, 0.0, 0.0)
                Dim tocka3D_end As Point3d = New Point3d(0.0, 0.0, 0.0)

                Dim tocka3D_start_v As Point3d = New Point3d(0.0, 0.0, 1.0)
                Dim tocka3D_end_v As Point3d = New Point3d(0.0, 0.0, 1.0)

                Dim obj_end As Point3d = New Point3d(0.0, 0.0, 1.0)
                Dim obj_end_v_ As Point3d = New Point3d(0.0, 0.0, 1.0)

                Dim double_sirina1 As Double = 1.0
                Dim double_sirina2 As Double = 1.0

                Dim SIRINA_CIJEVI_START_udaljenost As Double = 1.0
                Dim SIRINA_CIJEVI_end_udaljenost As Double = 1.0

                Dim StartEnd_cijev_ As String = "S"
                Dim StartEnd_cijev_s As String = "S"

                Dim StartEnd_cijev_end As String = "S"
                Dim StartEnd_cijev_end_s As String = "S"

                ' Reopens the line through tx1. Its geometry is the same as in the first pass.
                Dim ent As Entity = tx1.GetObject(objId, OpenMode.ForWrite)

                If TypeOf (ent) Is Line Then
                    Dim l2 As Line = CType(ent, Line)
                    If l2.StartPoint.X = l2.EndPoint.X And l2.StartPoint.Y = l2.EndPoint.Y And l2.StartPoint.Z = l2.EndPoint.Z Then
                    Else

                        '---- start filet--------------------------'-START
                        '----
                        For brojac = 0 To SolidX1_lista.Count - 1
                            '---- odredio pozicije cijevi spojene..
                            If SolidX1_lista(brojac) = l2.ObjectId Then
                                ' Coordinates are compared after Math.Round to whole units, which
                                ' rounds halves to the even neighbour. So 99.5 and 100.5 both give
                                ' 100 and match, while 100.4 and 100.6, only 0.2 apart, give 100
                                ' and 101 and do not.
                                If Math.Round(l2.StartPoint.X, 0) = Math.Round(zavrsni_tocki_lista1(brojac).X, 0) Then
                                    If Math.Round(l2.StartPoint.Y, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Y, 0) Then
                                        If Math.Round(l2.StartPoint.Z, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Z, 0) Then

                                            ' A claimed entry becomes ObjectId.Null. The other
                                            ' branch skips Null entries, and Null never equals a
                                            ' line id, so each entry joins at most one joint. A
                                            ' joint is therefore handled once, by the first line
                                            ' in PUNOBJEKTA_lista_solid that reaches it.
                                            SolidX1_lista(brojac) = ObjectId.Null

                                            '----ovo je ko da je lista skraæena, a TRI SU PARAMETRI IME, SIRINA i POZICIJA...............
                                            '----nema usporedbe sa post ID-jem od objekta - zato je ovakva konstrukcija

                                            If solidCrta1 = "" Then
                                                ' Widths build up in match order. For example, this
                                                ' line's own "32" followed by a neighbour's "25"
                                                ' gives "32;25".
                                                solidCrta1 = Sirina_lista(brojac)
                                            Else
                                                solidCrta1 = solidCrta1 & ";" & Sirina_lista(brojac)
                                            End If

                                            ' Point, stored direction and marker come from the
                                            ' matched entry. obj_end_v_ is always this line's own
                                            ' start − end direction, whichever entry matched.
                                            tocka3D_start = zavrsni_tocki_lista1(brojac)
                                            tocka3D_start_v = lijevi_donji(brojac)
                                            obj_end_v_ = New Point3d(l2.StartPoint.X - l2.EndPoint.X, l2.StartPoint.Y - l2.EndPoint.Y, l2.StartPoint.Z - l2.EndPoint.Z)

                                            StartEnd_cijev_ = Sirina5_lista(brojac)
                                            ' "S" here, together with the final "X" argument,
                                            ' marks calls made for this line's start. The end scan
                                            ' passes "E" and "Y".
                                            StartEnd_cijev_s = "S"

                                            ' double_sirina1 receives the rounded length of the
                                            ' line that owns the matched entry.
                                            double_sirina1 = Sirina_lista_solid(brojac)

                                            '-----DIO ZA DOBIJANJE DUZINE DIJELA CIJEVI----------------
                                            Dim yyy As Double
                                            Dim xxx As Double
                                            Dim zzz As Double
                                            Dim bk As Double
                                            Dim bl As Double
                                            Dim sad_udaljenost2 As Double
                                            Dim sad_udaljenost_br2 As Double

                                            ' This line's own length, using the same formula as
                                            ' the first pass. It is passed to crtaj_luk as
                                            ' SIRINA_CIJEVI_START_udaljenost.
                                            xxx = l2.EndPoint.X - l2.StartPoint.X
                                            yyy = l2.EndPoint.Y - l2.StartPoint.Y
                                            zzz = l2.EndPoint.Z - l2.StartPoint.Z
                                            Dim potencija0 As Double = 2

                                            bk = xxx ^ potencija0
                                            bl = yyy ^ potencija0
                                            Dim bn0 As Double = zzz ^ potencija0
                                            Dim bm As Double = bk + bl + bn0
                                            sad_udaljenost2 = Math.Sqrt(bm)

                                            sad_udaljenost_br2 = Math.Round(sad_udaljenost2, 2)

                                            SIRINA_CIJEVI_START_udaljenost = sad_udaljenost_br2

                                            ' Nothing is drawn until at least two widths are
                                            ' gathered. After that, every further match calls
                                            ' crtaj_luk again. A joint with three entries yields
                                            ' one call with two widths and a second call with
                                            ' three.
                                            If InStr(1, solidCrta1, ";") = 0 Then
                                            Else
                                                ' With two widths the larger text is passed, so
                                                ' "25;32" passes "32". Equal values pass the first
                                                ' element's text.
                                                Dim DataArray() As String = solidCrta1.Split(";"c)

                                                If UBound(DataArray) = 1 Then
                                                    If CDbl(DataArray(0)) = CDbl(DataArray(1)) Then
                                                        crtaj_luk(DataArray(0), tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                    Else
                                                        Dim ukupno_double As String = DataArray(0)
                                                        Dim ukupno_double_ As String = DataArray(1)

                                                        If CDbl(DataArray(0)) > CDbl(DataArray(1)) Then
                                                            ukupno_double = DataArray(0)
                                                            ukupno_double_ = DataArray(1)
                                                        Else
                                                            ukupno_double = DataArray(1)
                                                            ukupno_double_ = DataArray(0)
                                                        End If
                                                        crtaj_luk(ukupno_double, tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                    End If
                                                End If
                                            End If

                                            If InStr(1, solidCrta1, ";") = 0 Then
                                            Else
                                                ' With three widths the largest is passed. The later
                                                ' tests overwrite the earlier ones, so among equal
                                                ' maxima the text of the last one wins.
                                                Dim DataArray() As String = solidCrta1.Split(";"c)

                                                If UBound(DataArray) = 2 Then
                                                    If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) Then
                                                        crtaj_luk(DataArray(0), tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                    Else
                                                        Dim najvece As String = DataArray(0)
                                                        Dim manje As String = DataArray(1)
                                                        If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) Then
                                                            najvece = DataArray(0)
                                                        End If
                                                        If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) Then
                                                            najvece = DataArray(1)
                                                        End If
                                                        If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) Then
                                                            najvece = DataArray(2)
                                                        End If
                                                        crtaj_luk(najvece, tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                    End If
                                                End If
                                            End If

                                            If InStr(1, solidCrta1, ";") = 0 Then
                                            Else
                                                Dim DataArray() As String = solidCrta1.Split(";"c)

                                                ' Four widths follow the same rule. Five or more
                                                ' entries at one point fit none of the UBound cases,
                                                ' so those later matches produce no call.
                                                If UBound(DataArray) = 3 Then
                                                    If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) And CDbl(DataArray(0)) = CDbl(DataArray(3)) Then
                                                        crtaj_luk(DataArray(0), tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                    Else
                                                        Dim najvece As String = DataArray(0)
                                                        Dim manje As String = DataArray(1)
                                                        If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) And CDbl(DataArray(0)) >= CDbl(DataArray(3)) Then
                                                            najvece = DataArray(0)
                                                        End If
                                                        If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) And CDbl(DataArray(1)) >= CDbl(DataArray(3)) Then
                                                            najvece = DataArray(1)
                                                        End If
                                                        If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) And CDbl(DataArray(2)) >= CDbl(DataArray(3)) Then
                                                            najvece = DataArray(2)
                                                        End If
                                                        If CDbl(DataArray(3)) >= CDbl(DataArray(1)) And CDbl(DataArray(3)) >= CDbl(DataArray(2)) And CDbl(DataArray(3)) >= CDbl(DataArray(0)) Then
                                                            najvece = DataArray(3)
                                                        End If
                                                        crtaj_luk(najvece, tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")

                                                    End If
                                                End If
                                            End If
                                            '-----------------------------------------------------------

                                        End If
                                    End If
                                End If
                            Else
                                ' Start scan, other lines. An unclaimed entry from another line
                                ' that lies at this line's start joins the same joint. Width,
                                ' point, direction, marker and length are taken from it just as in
                                ' the own-entry branch.
                                If SolidX1_lista(brojac) <> ObjectId.Null Then
                                    If Math.Round(l2.StartPoint.X, 0) = Math.Round(zavrsni_tocki_lista1(brojac).X, 0) Then
                                        If Math.Round(l2.StartPoint.Y, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Y, 0) Then
                                            If Math.Round(l2.StartPoint.Z, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Z, 0) Then
                                                '----ovo je ko da je lista skraæena, a TRI SU PARAMETRI IME, SIRINA i POZICIJA...............
                                                '----nema usporedbe sa post ID-jem od objekta - zato je ovakva konstrukcija

                                                RED += 1

                                                If solidCrta1 = "" Then
                                                    solidCrta1 = Sirina_lista(brojac)
                                                Else
                                                    solidCrta1 = solidCrta1 & ";" & Sirina_lista(brojac)
                                                End If

                                                ' Claiming the entry here means that, when its own
                                                ' line's turn comes, it will not process this joint
                                                ' again.
                                                SolidX1_lista(brojac) = ObjectId.Null

                                                tocka3D_start = zavrsni_tocki_lista1(brojac)
                                                tocka3D_start_v = lijevi_donji(brojac)
                                                ' Again this line's own direction, not the matched
                                                ' entry's, is paired with the entry's stored
                                                ' direction.
                                                obj_end_v_ = New Point3d(l2.StartPoint.X - l2.EndPoint.X, l2.StartPoint.Y - l2.EndPoint.Y, l2.StartPoint.Z - l2.EndPoint.Z)

                                                StartEnd_cijev_ = Sirina5_lista(brojac)
                                                StartEnd_cijev_s = "S"

                                                ' Length of the neighbour line that owns this entry.
                                                double_sirina1 = Sirina_lista_solid(brojac)

                                                '-----DIO ZA DOBIJANJE DUZINE DIJELA CIJEVI----------------
                                                Dim yyy As Double
                                                Dim xxx As Double
                                                Dim zzz As Double
                                                Dim bk As Double
                                                Dim bl As Double
                                                Dim sad_udaljenost2 As Double
                                                Dim sad_udaljenost_br2 As Double

                                                xxx = l2.EndPoint.X - l2.StartPoint.X
                                                yyy = l2.EndPoint.Y - l2.StartPoint.Y
                                                zzz = l2.EndPoint.Z - l2.StartPoint.Z
                                                Dim potencija0 As Double = 2

                                                bk = xxx ^ potencija0
                                                bl = yyy ^ potencija0
                                                Dim bn0 As Double = zzz ^ potencija0
                                                Dim bm As Double = bk + bl + bn0
                                                sad_udaljenost2 = Math.Sqrt(bm)

                                                sad_udaljenost_br2 = Math.Round(sad_udaljenost2, 2)

                                                SIRINA_CIJEVI_START_udaljenost = sad_udaljenost_br2

                                                ' The two-, three- and four-width selection rules
                                                ' are the same as in the own-entry branch above. The
                                                ' call is still repeated at each match after the
                                                ' first.
                                                If InStr(1, solidCrta1, ";") = 0 Then
                                                Else
                                                    Dim DataArray() As String = solidCrta1.Split(";"c)

                                                    If UBound(DataArray) = 1 Then
                                                        If CDbl(DataArray(0)) = CDbl(DataArray(1)) Then
                                                            crtaj_luk(DataArray(0), tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                        Else
                                                            Dim ukupno_double As String = DataArray(0)
                                                            Dim ukupno_double_ As String = DataArray(1)

                                                            If CDbl(DataArray(0)) > CDbl(DataArray(1)) Then
                                                                ukupno_double = DataArray(0)
                                                                ukupno_double_ = DataArray(1)
                                                            Else
                                                                ukupno_double = DataArray(1)
                                                                ukupno_double_ = DataArray(0)
                                                            End If
                                                            crtaj_luk(ukupno_double, tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                        End If
                                                    End If
                                                End If

                                                If InStr(1, solidCrta1, ";") = 0 Then
                                                Else
                                                    Dim DataArray() As String = solidCrta1.Split(";"c)

                                                    If UBound(DataArray) = 2 Then
                                                        If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) Then
                                                            crtaj_luk(DataArray(0), tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                        Else
                                                            Dim najvece As String = DataArray(0)
                                                            Dim manje As String = DataArray(1)
                                                            If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) Then
                                                                najvece = DataArray(0)
                                                            End If
                                                            If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) Then
                                                                najvece = DataArray(1)
                                                            End If
                                                            If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) Then
                                                                najvece = DataArray(2)
                                                            End If
                                                            crtaj_luk(najvece, tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                        End If
                                                    End If
                                                End If

                                                If InStr(1, solidCrta1, ";") = 0 Then
                                                Else
                                                    Dim DataArray() As String = solidCrta1.Split(";"c)

                                                    If UBound(DataArray) = 3 Then
                                                        If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) And CDbl(DataArray(0)) = CDbl(DataArray(3)) Then
                                                            crtaj_luk(DataArray(0), tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")

                                                        Else
                                                            Dim najvece As String = DataArray(0)
                                                            Dim manje As String = DataArray(1)
                                                            If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) And CDbl(DataArray(0)) >= CDbl(DataArray(3)) Then
                                                                najvece = DataArray(0)
                                                            End If
                                                            If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) And CDbl(DataArray(1)) >= CDbl(DataArray(3)) Then
                                                                najvece = DataArray(1)
                                                            End If
                                                            If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) And CDbl(DataArray(2)) >= CDbl(DataArray(3)) Then
                                                                najvece = DataArray(2)
                                                            End If
                                                            If CDbl(DataArray(3)) >= CDbl(DataArray(1)) And CDbl(DataArray(3)) >= CDbl(DataArray(2)) And CDbl(DataArray(3)) >= CDbl(DataArray(0)) Then
                                                                najvece = DataArray(3)
                                                            End If
                                                            crtaj_luk(najvece, tocka3D_start, tocka3D_start_v, obj_end_v_, StartEnd_cijev_, StartEnd_cijev_s, double_sirina1, SIRINA_CIJEVI_START_udaljenost, "X")
                                                        End If
                                                    End If
                                                End If
                                                '-----------------------------------------------------------
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Next
                        '----
                        For brojac = 0 To SolidX1_lista.Count - 1
                            '---- odredio pozicije cijevi spojene..
                            If SolidX1_lista(brojac) = l2.ObjectId Then
                                If Math.Round(l2.EndPoint.X, 0) = Math.Round(zavrsni_tocki_lista1(brojac).X, 0) Then
                                    If Math.Round(l2.EndPoint.Y, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Y, 0) Then
                                        If Math.Round(l2.EndPoint.Z, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Z, 0) Then
                                            '----ovo je ko da je lista skraæena, a TRI SU PARAMETRI IME, SIRINA i POZICIJA...............
                                            '----nema usporedbe sa post ID-jem od objekta - zato je ovakva konstrukcija

                                            SolidX1_lista(brojac) = ObjectId.Null

                                            If solidCrta2 = "" Then
                                                solidCrta2 = Sirina_lista(brojac)
                                            Else
                                                solidCrta2 = solidCrta2 & ";" & Sirina_lista(brojac)
                                            End If

                                            tocka3D_end = zavrsni_tocki_lista1(brojac)
                                            tocka3D_end_v = lijevi_donji(brojac)
                                            ' obj_end holds this line's start − end direction,
                                            ' just as obj_end_v_ does on the start side.
                                            obj_end = New Point3d(l2.StartPoint.X - l2.EndPoint.X, l2.StartPoint.Y - l2.EndPoint.Y, l2.StartPoint.Z - l2.EndPoint.Z)

                                            StartEnd_cijev_end = Sirina5_lista(brojac)
                                            ' End-side calls pass "E" and, further on, a final
                                            ' "Y", which sets them apart from the "S"/"X" calls
                                            ' made for the start.
                                            StartEnd_cijev_end_s = "E"

                                            ' double_sirina2 receives the rounded length of the
                                            ' line that owns the matched entry.
                                            double_sirina2 = Sirina_lista_solid(brojac)

                                            'END
                                            Dim yyy2 As Double
                                            Dim xxx2 As Double
                                            Dim zzz2 As Double
                                            Dim bk2 As Double
                                            Dim bl2 As Double
                                            Dim sad_udaljenost3 As Double
                                            Dim sad_udaljenost_br3 As Double

                                            xxx2 = l2.EndPoint.X - l2.StartPoint.X
                                            yyy2 = l2.EndPoint.Y - l2.StartPoint.Y
                                            zzz2 = l2.EndPoint.Z - l2.StartPoint.Z
                                            Dim potencija2 As Double = 2

                                            bk2 = xxx2 ^ potencija2
                                            bl2 = yyy2 ^ potencija2
                                            Dim bn2 As Double = zzz2 ^ potencija2
                                            Dim bm2 As Double = bk2 + bl2 + bn2
                                            sad_udaljenost3 = Math.Sqrt(bm2)

                                            sad_udaljenost_br3 = Math.Round(sad_udaljenost3, 2)

                                            ' This line's own length, passed as
                                            ' SIRINA_CIJEVI_end_udaljenost.
                                            SIRINA_CIJEVI_end_udaljenost = sad_udaljenost_br3

                                            ' Same rule as on the start side: calls begin at the
                                            ' second width gathered at this end and repeat with
                                            ' each further match.
                                            If InStr(1, solidCrta2, ";") = 0 Then
                                            Else
                                                Dim DataArray() As String = solidCrta2.Split(";"c)

                                                If UBound(DataArray) = 1 Then
                                                    If CDbl(DataArray(0)) = CDbl(DataArray(1)) Then
                                                        crtaj_luk(DataArray(0), tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                    Else
                                                        Dim ukupno_double As String = DataArray(0)
                                                        Dim ukupno_double_ As String = DataArray(1)

                                                        If CDbl(DataArray(0)) > CDbl(DataArray(1)) Then
                                                            ukupno_double = DataArray(0)
                                                            ukupno_double_ = DataArray(1)
                                                        Else
                                                            ukupno_double = DataArray(1)
                                                            ukupno_double_ = DataArray(0)
                                                        End If
                                                        crtaj_luk(ukupno_double, tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")

                                                    End If
                                                End If
                                            End If

                                            If InStr(1, solidCrta2, ";") = 0 Then
                                            Else
                                                Dim DataArray() As String = solidCrta2.Split(";"c)

                                                If UBound(DataArray) = 2 Then
                                                    If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) Then
                                                        crtaj_luk(DataArray(0), tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                    Else
                                                        Dim najvece As String = DataArray(0)
                                                        Dim manje As String = DataArray(1)
                                                        If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) Then
                                                            najvece = DataArray(0)
                                                        End If
                                                        If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) Then
                                                            najvece = DataArray(1)
                                                        End If
                                                        If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) Then
                                                            najvece = DataArray(2)
                                                        End If
                                                        crtaj_luk(najvece, tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                    End If
                                                End If
                                            End If

                                            If InStr(1, solidCrta2, ";") = 0 Then
                                            Else
                                                Dim DataArray() As String = solidCrta2.Split(";"c)

                                                If UBound(DataArray) = 3 Then
                                                    If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) And CDbl(DataArray(0)) = CDbl(DataArray(3)) Then
                                                        crtaj_luk(DataArray(0), tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                    Else
                                                        Dim najvece As String = DataArray(0)
                                                        Dim manje As String = DataArray(1)
                                                        If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) And CDbl(DataArray(0)) >= CDbl(DataArray(3)) Then
                                                            najvece = DataArray(0)
                                                        End If
                                                        If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) And CDbl(DataArray(1)) >= CDbl(DataArray(3)) Then
                                                            najvece = DataArray(1)
                                                        End If
                                                        If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) And CDbl(DataArray(2)) >= CDbl(DataArray(3)) Then
                                                            najvece = DataArray(2)
                                                        End If
                                                        If CDbl(DataArray(3)) >= CDbl(DataArray(1)) And CDbl(DataArray(3)) >= CDbl(DataArray(2)) And CDbl(DataArray(3)) >= CDbl(DataArray(0)) Then
                                                            najvece = DataArray(3)
                                                        End If
                                                        crtaj_luk(najvece, tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            Else
                                ' End scan, other lines. Unclaimed entries from other lines at
                                ' this line's end join the end joint and are claimed right away.
                                If SolidX1_lista(brojac) <> ObjectId.Null Then
                                    '---- odredio pozicije cijevi spojene..
                                    If Math.Round(l2.EndPoint.X, 0) = Math.Round(zavrsni_tocki_lista1(brojac).X, 0) Then
                                        If Math.Round(l2.EndPoint.Y, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Y, 0) Then
                                            If Math.Round(l2.EndPoint.Z, 0) = Math.Round(zavrsni_tocki_lista1(brojac).Z, 0) Then
                                                '----ovo je ko da je lista skraæena, a TRI SU PARAMETRI IME, SIRINA i POZICIJA...............
                                                '----nema usporedbe sa post ID-jem od objekta - zato je ovakva konstrukcija

                                                RED2 += 1

                                                If solidCrta2 = "" Then
                                                    solidCrta2 = Sirina_lista(brojac)
                                                Else
                                                    solidCrta2 = solidCrta2 & ";" & Sirina_lista(brojac)
                                                End If
                                                ' The point is taken before the entry is claimed two
                                                ' lines down. The order does not matter here, since
                                                ' the entry's data stays in the lists after its id
                                                ' is nulled.
                                                tocka3D_end = zavrsni_tocki_lista1(brojac)

                                                SolidX1_lista(brojac) = ObjectId.Null

                                                tocka3D_end_v = lijevi_donji(brojac)
                                                obj_end = New Point3d(l2.StartPoint.X - l2.EndPoint.X, l2.StartPoint.Y - l2.EndPoint.Y, l2.StartPoint.Z - l2.EndPoint.Z)

                                                StartEnd_cijev_end = Sirina5_lista(brojac)
                                                StartEnd_cijev_end_s = "E"

                                                ' Length of the neighbour line owning this entry,
                                                ' passed as double_sirina2.
                                                double_sirina2 = Sirina_lista_solid(brojac)

                                                'END

                                                Dim yyy2 As Double
                                                Dim xxx2 As Double
                                                Dim zzz2 As Double
                                                Dim bk2 As Double
                                                Dim bl2 As Double
                                                Dim sad_udaljenost3 As Double
                                                Dim sad_udaljenost_br3 As Double

                                                xxx2 = l2.EndPoint.X - l2.StartPoint.X
                                                yyy2 = l2.EndPoint.Y - l2.StartPoint.Y
                                                zzz2 = l2.EndPoint.Z - l2.StartPoint.Z
                                                Dim potencija2 As Double = 2

                                                bk2 = xxx2 ^ potencija2
                                                bl2 = yyy2 ^ potencija2
                                                Dim bn2 As Double = zzz2 ^ potencija2
                                                Dim bm2 As Double = bk2 + bl2 + bn2
                                                sad_udaljenost3 = Math.Sqrt(bm2)

                                                sad_udaljenost_br3 = Math.Round(sad_udaljenost3, 2)

                                                SIRINA_CIJEVI_end_udaljenost = sad_udaljenost_br3

                                                ' Same width selection as the own-entry end branch:
                                                ' the larger of two, or the largest of three or
                                                ' four, with the last maximum's text winning ties.
                                                If InStr(1, solidCrta2, ";") = 0 Then
                                                Else
                                                    Dim DataArray() As String = solidCrta2.Split(";"c)

                                                    If UBound(DataArray) = 1 Then
                                                        If CDbl(DataArray(0)) = CDbl(DataArray(1)) Then
                                                            crtaj_luk(DataArray(0), tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                        Else
                                                            Dim ukupno_double As String = DataArray(0)
                                                            Dim ukupno_double_ As String = DataArray(1)

                                                            If CDbl(DataArray(0)) > CDbl(DataArray(1)) Then
                                                                ukupno_double = DataArray(0)
                                                                ukupno_double_ = DataArray(1)
                                                            Else
                                                                ukupno_double = DataArray(1)
                                                                ukupno_double_ = DataArray(0)
                                                            End If
                                                            crtaj_luk(ukupno_double, tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                        End If
                                                    End If
                                                End If

                                                If InStr(1, solidCrta2, ";") = 0 Then
                                                Else
                                                    Dim DataArray() As String = solidCrta2.Split(";"c)

                                                    If UBound(DataArray) = 2 Then
                                                        If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) Then
                                                            crtaj_luk(DataArray(0), tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                        Else
                                                            Dim najvece As String = DataArray(0)
                                                            Dim manje As String = DataArray(1)
                                                            If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) Then
                                                                najvece = DataArray(0)
                                                            End If
                                                            If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) Then
                                                                najvece = DataArray(1)
                                                            End If
                                                            If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) Then
                                                                najvece = DataArray(2)
                                                            End If
                                                            crtaj_luk(najvece, tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                        End If
                                                    End If
                                                End If

                                                If InStr(1, solidCrta2, ";") = 0 Then
                                                Else
                                                    Dim DataArray() As String = solidCrta2.Split(";"c)

                                                    If UBound(DataArray) = 3 Then
                                                        If CDbl(DataArray(0)) = CDbl(DataArray(1)) And CDbl(DataArray(0)) = CDbl(DataArray(2)) And CDbl(DataArray(0)) = CDbl(DataArray(3)) Then
                                                            crtaj_luk(DataArray(0), tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")

                                                        Else
                                                            Dim najvece As String = DataArray(0)
                                                            Dim manje As String = DataArray(1)
                                                            If CDbl(DataArray(0)) >= CDbl(DataArray(1)) And CDbl(DataArray(0)) >= CDbl(DataArray(2)) And CDbl(DataArray(0)) >= CDbl(DataArray(3)) Then
                                                                najvece = DataArray(0)
                                                            End If
                                                            If CDbl(DataArray(1)) >= CDbl(DataArray(0)) And CDbl(DataArray(1)) >= CDbl(DataArray(2)) And CDbl(DataArray(1)) >= CDbl(DataArray(3)) Then
                                                                najvece = DataArray(1)
                                                            End If
                                                            If CDbl(DataArray(2)) >= CDbl(DataArray(0)) And CDbl(DataArray(2)) >= CDbl(DataArray(1)) And CDbl(DataArray(2)) >= CDbl(DataArray(3)) Then
                                                                najvece = DataArray(2)
                                                            End If
                                                            If CDbl(DataArray(3)) >= CDbl(DataArray(1)) And CDbl(DataArray(3)) >= CDbl(DataArray(2)) And CDbl(DataArray(3)) >= CDbl(DataArray(0)) Then
                                                                najvece = DataArray(3)
                                                            End If
                                                            crtaj_luk(najvece, tocka3D_end, tocka3D_end_v, obj_end, StartEnd_cijev_end, StartEnd_cijev_end_s, double_sirina2, SIRINA_CIJEVI_end_udaljenost, "Y")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        '---- end filet--------------------------'-END
                    End If
                End If
            Next

            ' Commits the erasures, the new solids and the removal of the temporary trace
            ' entities. None of them persists unless the run gets this far.
            tx1.Commit()
        End Using
    End Sub

End Module
