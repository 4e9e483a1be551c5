Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Module Module1_WD
    ''' <summary>
    ''' Rebuilds each selected pipe line as a swept circular solid carrying the line's xdata.
    ''' Earlier solids and tagged blocks in the selection are erased first. It then walks the lines
    ''' again to draw bends where pipe ends meet, each sized by the largest value among the ends at
    ''' that joint.
    ''' </summary>
    Public Sub otkrij_poziciju_luka()
        ' Sets the module-level broj_public to zero. The Dim of the same name inside the line loop
        ' below declares a separate local that hides this field, so this assignment has no effect
        ' on the decimal-separator test there.
        broj_public = 0
        ' The collections declared here are filled by the first pass and read by the bend pass.
        ' They are local to this call, so every run starts with them empty and nothing carries
        ' over between runs.
        Dim lista_koord_cijevi As New List(Of Point3d)
        Dim lista_koord_kraj_cijevi As New List(Of Point3d)
        ' Entries in lista_object_id_cijevi are overwritten with ObjectId.Null as the bend pass
        ' claims pipe ends. Items are replaced rather than removed, so the list keeps its length
        ' and index kk still lines up with the point, vector, value and tag lists.
        Dim lista_object_id_cijevi As New List(Of ObjectId)
        Dim lista_duzina_cijevi As New List(Of String)
        Dim lista_dob_pod_cijevi As New List(Of String)
        Dim lista_uk_radijus_luka As New List(Of String)
        Dim lista_ugao_luka_cijevi As New List(Of String)
        Dim lista_sirina_K As New List(Of String)
        Dim lista_uk_radijus_luka_sve As New List(Of String)
        Dim lista_ugao_luka_cijevi_sve As New List(Of String)
        ' lista_duzina_izdvojena gets two equal entries per rebuilt line, at the same indices as
        ' that line's two endpoint entries. This means index kk in the bend pass also reads the
        ' length of the line that owns end kk.
        Dim lista_duzina_izdvojena As New List(Of Double)
        Dim lista_duzina_izdvojena_profil As New List(Of String)
        Dim lista_profil_cijevi As New List(Of String)
        ' lista_identifikacija holds one ID per rebuilt line, in the order the lines were
        ' processed. It drives the outer loop of the bend pass, so that order also decides which
        ' line claims a shared joint first.
        Dim lista_identifikacija As New List(Of ObjectId)
        ' The Add calls run in pairs, one into each of the two _sve lists, so index i in one list
        ' goes with index i in the other. The 23 pairs leave both lists with equal length.
        lista_uk_radijus_luka_sve.Add("25")
        lista_ugao_luka_cijevi_sve.Add("20")
        lista_uk_radijus_luka_sve.Add("32")
        lista_ugao_luka_cijevi_sve.Add("20")
        lista_uk_radijus_luka_sve.Add("32")
        lista_ugao_luka_cijevi_sve.Add("25")
        lista_uk_radijus_luka_sve.Add("40")
        lista_ugao_luka_cijevi_sve.Add("20")
        lista_uk_radijus_luka_sve.Add("40")
        lista_ugao_luka_cijevi_sve.Add("25")
        lista_uk_radijus_luka_sve.Add("40")
        lista_ugao_luka_cijevi_sve.Add("32")
        lista_uk_radijus_luka_sve.Add("50")
        lista_ugao_luka_cijevi_sve.Add("20")
        lista_uk_radijus_luka_sve.Add("50")
        lista_ugao_luka_cijevi_sve.Add("25")
        lista_uk_radijus_luka_sve.Add("50")
        lista_ugao_luka_cijevi_sve.Add("32")
        lista_uk_radijus_luka_sve.Add("50")
        lista_ugao_luka_cijevi_sve.Add("40")
        lista_uk_radijus_luka_sve.Add("63")
        lista_ugao_luka_cijevi_sve.Add("25")
        lista_uk_radijus_luka_sve.Add("63")
        lista_ugao_luka_cijevi_sve.Add("32")
        lista_uk_radijus_luka_sve.Add("63")
        lista_ugao_luka_cijevi_sve.Add("40")
        lista_uk_radijus_luka_sve.Add("63")
        lista_ugao_luka_cijevi_sve.Add("50")
        lista_uk_radijus_luka_sve.Add("75")
        lista_ugao_luka_cijevi_sve.Add("40")
        lista_uk_radijus_luka_sve.Add("75")
        lista_ugao_luka_cijevi_sve.Add("50")
        lista_uk_radijus_luka_sve.Add("75")
        lista_ugao_luka_cijevi_sve.Add("63")
        lista_uk_radijus_luka_sve.Add("90")
        lista_ugao_luka_cijevi_sve.Add("50")
        lista_uk_radijus_luka_sve.Add("90")
        lista_ugao_luka_cijevi_sve.Add("63")
        lista_uk_radijus_luka_sve.Add("90")
        lista_ugao_luka_cijevi_sve.Add("75")
        lista_uk_radijus_luka_sve.Add("110")
        lista_ugao_luka_cijevi_sve.Add("63")
        lista_uk_radijus_luka_sve.Add("110")
        lista_ugao_luka_cijevi_sve.Add("75")
        lista_uk_radijus_luka_sve.Add("110")
        lista_ugao_luka_cijevi_sve.Add("90")
        Timedate()
        ' The active document supplies both the database edited in this method and the editor that
        ' shows the selection prompt.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim PO As New PromptPointOptions("")
        ' Dim FILTERLIST1(3) declares indices 0 to 3, so the array has exactly the four slots
        ' filled below, one per filter code.
        Dim FILTERLIST1(3) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' The -4 codes "<OR" and "OR>" bracket the two 1001 tests. An entity passes when it
        ' carries xdata under either application name; entities without such xdata never pass.
        FILTERLIST1.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(-4, "<OR"), 0)
        FILTERLIST1.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "SolvoZa_CIJEV"), 1)
        FILTERLIST1.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, "WDObjekt3D"), 2)
        FILTERLIST1.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(-4, "OR>"), 3)
        ' The filter is applied while the user picks. Entities without either application name
        ' cannot be selected, so they never reach the loops below.
        Dim FILTER1 As Autodesk.AutoCAD.EditorInput.SelectionFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(FILTERLIST1)
        ' Any entity type with matching xdata can be picked. The loop below acts on solids, block
        ' references and lines, and passes over anything else without change.
        Dim Rezultat As PromptSelectionResult = doc.Editor.GetSelection(FILTER1)
        ' A cancelled or empty selection leaves the drawing untouched.
        If Rezultat.Status <> PromptStatus.OK Then Exit Sub
        'ucitava selekcionirane objekte u ObjectIdCollection
        Dim objIds As New ObjectIdCollection
        ' The IDs are copied in the order the selection returned them. That order decides which
        ' line is rebuilt first, and through lista_identifikacija, the order of the bend pass.
        objIds = New ObjectIdCollection(Rezultat.Value.GetObjectIds())

        'obradjuje element po element
        Using trans As Transaction = db.TransactionManager.StartTransaction
            ' All erasures and new pipes of this run share one outer transaction that commits only
            ' once, at the end. Any exit before that discards every change of the run.
            Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Model space is opened for write here because the temporary profile circles and path
            ' lines are appended to it in this outer transaction, before each sweep.
            Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' Each picked entity is handled once in this loop. An earlier solid or a tagged block
            ' is erased, a line with "SolvoZa" xdata and nonzero length is rebuilt, and everything
            ' else is skipped.
            For Each objId In objIds
                ' Opened for write because the entity may be erased below.
                Dim ent As Entity = DirectCast(trans.GetObject(objId, OpenMode.ForWrite), Entity)
                ' Selected solids are erased so a rerun replaces earlier pipes instead of adding a
                ' second copy.
                If TypeOf ent Is Solid3d Then
                    ' Any selected Solid3d is erased whatever its xdata, because the selection
                    ' filter already required one of the two application names.
                    ent.Erase()
                End If
                ' Block references are erased only when they carry "WDObjekt3D" xdata. The
                ' RegAppTable is upgraded to write only when that name is missing.
                If TypeOf ent Is BlockReference Then
                    ' The assignment has no explicit cast. The TypeOf test just above guarantees
                    ' the entity is a BlockReference, so the conversion succeeds.
                    Dim blr As BlockReference = ent
                    ' The table is opened for read first. UpgradeOpen switches the same open table
                    ' to write mode, which Add requires, and this happens only when the name is
                    ' missing.
                    Dim regAppTbl As RegAppTable = DirectCast(trans.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If Not regAppTbl.Has("WDObjekt3D") Then
                        regAppTbl.UpgradeOpen()
                        Dim regAppTblRcd As New RegAppTableRecord
                        regAppTblRcd.Name = "WDObjekt3D"
                        regAppTbl.Add(regAppTblRcd)
                        ' Registering the new record with the transaction ties it to the run's
                        ' single commit. If the run ends without committing, the registration is
                        ' dropped along with everything else.
                        trans.AddNewlyCreatedDBObject(regAppTblRcd, True)
                    End If
                    ' GetXDataForApplication returns Nothing when the block carries no xdata under
                    ' this name. A block admitted only through "SolvoZa_CIJEV" is therefore left
                    ' in the drawing.
                    Dim XDATA_objekt As ResultBuffer = blr.GetXDataForApplication("WDObjekt3D")
                    If XDATA_objekt IsNot Nothing Then
                        ent.Erase()
                    End If
                End If

                ' Erased solids and blocks also reach this point and are skipped; only lines are
                ' rebuilt.
                If Not TypeOf ent Is Line Then Continue For

                ' This point is reached only by lines, so the DirectCast cannot fail.
                Dim linija As Line = DirectCast(ent, Line)

                Dim regapptbl_cij As RegAppTable = DirectCast(trans.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                ' The name is registered by the first line in a run that finds it missing. Later
                ' lines reopen the same table in this transaction, find the name, and skip the
                ' block.
                If Not regapptbl_cij.Has("SolvoZa") Then
                    regapptbl_cij.UpgradeOpen()
                    Dim regAppTblRcd_cij As New RegAppTableRecord
                    regAppTblRcd_cij.Name = "SolvoZa"
                    regapptbl_cij.Add(regAppTblRcd_cij)
                    trans.AddNewlyCreatedDBObject(regAppTblRcd_cij, True)
                End If

                Dim rb As ResultBuffer = linija.GetXDataForApplication("SolvoZa")
                ' A line with no "SolvoZa" xdata (the filter admits it by "SolvoZa_CIJEV" or
                ' "WDObjekt3D") gets no solid and takes no part in joints; the run goes on.
                If rb Is Nothing Then
                    Continue For
                Else
                    ' Every field starts as "0". A buffer with fewer entries than the sixteen
                    ' positions read below still leaves each remaining field as a string that CDbl
                    ' can parse.
                    Dim ptbr_profilcijev As String = "0"
                    Dim duzina_cijev As String = "0"
                    Dim sifra_dobavljac As String = "0"
                    Dim uk_polumjer_luk As String = "0"
                    Dim ugao_luk As String = "0"
                    Dim sirina_K As String = "0"
                    Dim sirina_T As String = "0"
                    Dim duzina_izdvojena As String = "0"
                    Dim duzina_predizolovana_visevodna As String = "0"
                    Dim duzina_izdvojena_profil As String = "0"
                    Dim duzina_izdvojena_polo_pocetna As String = "0"
                    Dim duzina_izdvojena_polo_krajnja As String = "0"
                    Dim broj_zona_R As String = "0"
                    Dim broj_zona_plima As String = "0"
                    Dim broj_kom_pvc As String = "0"
                    Dim duzina_izdvojena_skz_armska As String = "0"
                    ' idx counts buffer entries from zero and maps each one to a field by its
                    ' position alone, not by its type code. Reordered xdata would therefore land
                    ' in the wrong fields.
                    Dim idx As Integer = 0
                    ' GetXDataForApplication returns the buffer with the 1001 application name as
                    ' its first entry. So idx 0 receives the application name, and the stored pipe
                    ' values follow from idx 1 onward. Entries past idx 15 are ignored, and a
                    ' shorter buffer leaves the remaining fields at "0".
                    For Each tv As TypedValue In rb
                        If idx = 0 Then
                            ' This field is not passed to XDATA_upisi_u_objekt below, so the
                            ' values written to the new solid begin with duzina_cijev at position
                            ' 1.
                            ptbr_profilcijev = tv.Value.ToString
                        End If
                        If idx = 1 Then
                            duzina_cijev = tv.Value.ToString
                        End If
                        If idx = 2 Then
                            sifra_dobavljac = tv.Value.ToString
                        End If
                        If idx = 3 Then
                            uk_polumjer_luk = tv.Value.ToString
                        End If
                        If idx = 4 Then
                            ' ugao_luk, at position 4, is the only field this method computes
                            ' with. It sets the radius of the solid and is recorded twice per line
                            ' to size the bends at joints.
                            ugao_luk = tv.Value.ToString
                        End If
                        If idx = 5 Then
                            sirina_K = tv.Value.ToString
                        End If
                        If idx = 6 Then
                            sirina_T = tv.Value.ToString
                        End If
                        If idx = 7 Then
                            duzina_izdvojena = tv.Value.ToString
                        End If
                        If idx = 8 Then
                            duzina_predizolovana_visevodna = tv.Value.ToString
                        End If
                        If idx = 9 Then
                            duzina_izdvojena_profil = tv.Value.ToString
                        End If
                        If idx = 10 Then
                            duzina_izdvojena_polo_pocetna = tv.Value.ToString
                        End If
                        If idx = 11 Then
                            duzina_izdvojena_polo_krajnja = tv.Value.ToString
                        End If
                        If idx = 12 Then
                            broj_zona_R = tv.Value.ToString
                        End If
                        If idx = 13 Then
                            broj_zona_plima = tv.Value.ToString
                        End If
                        If idx = 14 Then
                            broj_kom_pvc = tv.Value.ToString
                        End If
                        If idx = 15 Then
                            duzina_izdvojena_skz_armska = tv.Value.ToString
                        End If
                        ' Incremented for every entry, including those past position 15, which
                        ' fall through all the tests above.
                        idx += 1
                    Next
                    'zamjena decimalnog zareza zbog koristenja eng. sustava
                    Dim broj_public As Double = 0.6
                    ' The local broj_public declared just above hides the module-level one, so
                    ' this always formats 0.6. Double.ToString follows the current culture, so the
                    ' second character is that culture's decimal separator. Every stored value is
                    ' rewritten to use it, because CDbl also follows the current culture. For
                    ' example, "12,5" becomes "12.5" under a dot culture. A culture with any other
                    ' separator leaves the strings unchanged.
                    If Mid(broj_public.ToString, 2, 1) = "." Then
                        ' The application-name field goes through the same replacement as the data
                        ' fields, although only the data fields are used afterwards.
                        ptbr_profilcijev = ptbr_profilcijev.Replace(",", ".")
                        duzina_cijev = duzina_cijev.Replace(",", ".")
                        sifra_dobavljac = sifra_dobavljac.Replace(",", ".")
                        uk_polumjer_luk = uk_polumjer_luk.Replace(",", ".")
                        ugao_luk = ugao_luk.Replace(",", ".")
                        sirina_K = sirina_K.Replace(",", ".")
                        sirina_T = sirina_T.Replace(",", ".")
                        duzina_izdvojena = duzina_izdvojena.Replace(",", ".")
                        duzina_predizolovana_visevodna = duzina_predizolovana_visevodna.Replace(",", ".")
                        duzina_izdvojena_profil = duzina_izdvojena_profil.Replace(",", ".")
                        duzina_izdvojena_polo_pocetna = duzina_izdvojena_polo_pocetna.Replace(",", ".")
                        duzina_izdvojena_polo_krajnja = duzina_izdvojena_polo_krajnja.Replace(",", ".")
                        broj_zona_R = broj_zona_R.Replace(",", ".")
                        broj_zona_plima = broj_zona_plima.Replace(",", ".")
                        broj_kom_pvc = broj_kom_pvc.Replace(",", ".")
                        duzina_izdvojena_skz_armska = duzina_izdvojena_skz_armska.Replace(",", ".")
                    End If
                    ' At most one of the two replacement blocks runs, because the tested character
                    ' is a single value. A value already written with the culture's separator
                    ' passes through unchanged.
                    If Mid(broj_public.ToString, 2, 1) = "," Then
                        ptbr_profilcijev = ptbr_profilcijev.Replace(".", ",")
                        duzina_cijev = duzina_cijev.Replace(".", ",")
                        sifra_dobavljac = sifra_dobavljac.Replace(".", ",")
                        uk_polumjer_luk = uk_polumjer_luk.Replace(".", ",")
                        ugao_luk = ugao_luk.Replace(".", ",")
                        sirina_K = sirina_K.Replace(".", ",")
                        sirina_T = sirina_T.Replace(".", ",")
                        duzina_izdvojena = duzina_izdvojena.Replace(".", ",")
                        duzina_predizolovana_visevodna = duzina_predizolovana_visevodna.Replace(".", ",")
                        duzina_izdvojena_profil = duzina_izdvojena_profil.Replace(".", ",")
                        duzina_izdvojena_polo_pocetna = duzina_izdvojena_polo_pocetna.Replace(".", ",")
                        duzina_izdvojena_polo_krajnja = duzina_izdvojena_polo_krajnja.Replace(".", ",")
                        broj_zona_R = broj_zona_R.Replace(".", ",")
                        broj_zona_plima = broj_zona_plima.Replace(".", ",")
                        broj_kom_pvc = broj_kom_pvc.Replace(".", ",")
                        duzina_izdvojena_skz_armska = duzina_izdvojena_skz_armska.Replace(".", ",")
                    End If
                    ' Zero-length lines get no solid and no endpoint entries, so they take no part
                    ' in joints.
                    If Not (linija.StartPoint.X = linija.EndPoint.X And linija.StartPoint.Y = linija.EndPoint.Y And linija.StartPoint.Z = linija.EndPoint.Z) Then
                        Dim radijus_luka As Double = 20
                        ' CDbl throws on a value that is not a number in the current culture. The
                        ' exception leaves the Using block uncommitted, so nothing from this run
                        ' is kept. The value is scaled by 0.1 and halved into the circle radius,
                        ' so "110" gives 5.5.
                        radijus_luka = CDbl(ugao_luk)
                        radijus_luka = radijus_luka * 0.1 / 2
                        ' kk1 stays exactly on the line's start point. Only kk2 is nudged below,
                        ' so the profile circle is centred on the true start.
                        Dim kk1 As Point3d = linija.StartPoint
                        Dim kk2 As Point3d = linija.EndPoint
                        ' Each coordinate the end shares with the start is moved by -0.001, so the
                        ' temporary sweep path never lies along an axis or in a coordinate plane.
                        ' A line from (0,0,0) to (10,0,0) is swept to (10,-0.001,-0.001). The
                        ' solid may therefore sit up to that amount off the line.
                        If kk2.X = kk1.X Then
                            kk2 = New Point3d(kk2.X - 0.001, kk2.Y, kk2.Z)
                        End If
                        If kk2.Y = kk1.Y Then
                            kk2 = New Point3d(kk2.X, kk2.Y - 0.001, kk2.Z)
                        End If
                        If kk2.Z = kk1.Z Then
                            kk2 = New Point3d(kk2.X, kk2.Y, kk2.Z - 0.001)
                        End If

                        ' The profile circle and path line are appended only so they can be
                        ' reopened by ID in the nested transaction. Both are erased after the
                        ' sweep.
                        Dim krug As New Circle()
                        ' SetDatabaseDefaults gives the circle the database's current settings,
                        ' such as layer and color, before it is appended. Since the circle is
                        ' erased after the sweep, these settings do not reach the drawing.
                        krug.SetDatabaseDefaults(db)
                        ' Centring the profile on kk1 places it at the sweep base point that is
                        ' set to the path's start below.
                        krug.Center = kk1
                        krug.Radius = radijus_luka
                        krug.Visible = True
                        ' AppendEntity gives the circle the ObjectId read further down.
                        ' AddNewlyCreatedDBObject must follow, so the outer transaction owns the
                        ' circle and can erase it in this run.
                        btr.AppendEntity(krug)
                        trans.AddNewlyCreatedDBObject(krug, True)

                        ' The solid follows this nudged path, not the selected line. Its length
                        ' and direction are therefore those of the segment from kk1 to kk2.
                        Dim linn As New Line(kk1, kk2)
                        linn.SetDatabaseDefaults(db)
                        btr.AppendEntity(linn)
                        trans.AddNewlyCreatedDBObject(linn, True)

                        ' Midpoint of the nudged path, used below as the target for the solid's
                        ' centroid.
                        Dim c As Point3d = New Point3d((kk1.X + kk2.X) / 2, (kk1.Y + kk2.Y) / 2, (kk1.Z + kk2.Z) / 2)

                        ' The active document is read again to start the nested transaction and to
                        ' get the editor that reports sweep problems.
                        Dim doc1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                        Dim db1 As Database = doc1.Database
                        Dim ed1 As Editor = doc1.Editor

                        ' Only lines recorded here are visited in the bend pass. A line is
                        ' recorded before its sweep is attempted; if the sweep fails, the whole
                        ' run is undone.
                        lista_identifikacija.Add(linija.ObjectId)
                        ' Both IDs exist only because the circle and path were appended above. The
                        ' nested transaction reopens the entities through these IDs.
                        Dim circle_ID As ObjectId = krug.ObjectId
                        Dim line_ID As ObjectId = linn.ObjectId
                        ' This transaction is nested in the outer one, so its Commit only becomes
                        ' permanent when the outer transaction commits at the end. The temporary
                        ' circle and line created in the outer transaction can be opened here by
                        ' ID.
                        Using tr As Transaction = db1.TransactionManager.StartTransaction()
                            ' Any failure in the sweep, xdata or layer steps is reported, and
                            ' exiting disposes both transactions without committing, so the
                            ' whole run is undone.
                            Try
                                ' TryCast returns Nothing instead of throwing when an object is
                                ' not of the expected type, and the test just below catches that
                                ' case.
                                Dim circleEnt As Entity = TryCast(tr.GetObject(circle_ID, OpenMode.ForRead), Entity)
                                Dim sweepPathEnt As Curve = TryCast(tr.GetObject(line_ID, OpenMode.ForRead), Curve)
                                If circleEnt Is Nothing OrElse sweepPathEnt Is Nothing Then
                                    ed1.WriteMessage(vbLf & "Problem opening the selected entities.")
                                    ' Exiting here disposes both transactions without committing,
                                    ' so the whole run is undone.
                                    Exit Sub
                                End If
                                ' The options are collected in a builder and become a SweepOptions
                                ' object only when the sweep is created, so all settings must be
                                ' made before that call.
                                Dim sweepOptionsBuilder As New SweepOptionsBuilder()
                                ' AlignSweepEntityToPath turns the circle, whose default normal is
                                ' the Z axis, to stand perpendicular to the path at the base
                                ' point. The pipe section stays round whatever the line's
                                ' direction.
                                sweepOptionsBuilder.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                                ' The sweep starts at the path's start point, which is where the
                                ' profile circle was centred.
                                sweepOptionsBuilder.BasePoint = sweepPathEnt.StartPoint
                                ' Bank lets the profile turn with a path's own twist. A straight
                                ' segment has no twist, so the circle is not turned by this
                                ' setting here.
                                sweepOptionsBuilder.Bank = True

                                Dim sweepSolid As New Solid3d()
                                ' The solid is built in memory from the two entities. It does not
                                ' enter the database until it is appended a few lines below.
                                sweepSolid.CreateSweptSolid(circleEnt, sweepPathEnt, sweepOptionsBuilder.ToSweepOptions)
                                ' The same three unit axes are passed, in the same order, to both
                                ' sides of the alignment, so the matrix built from them contains
                                ' no rotation.
                                Dim newPosXAxis As Vector3d = New Vector3d(1, 0, 0)
                                Dim newPosYAxis As Vector3d = New Vector3d(0, 1, 0)
                                Dim newpposZAxis As Vector3d = New Vector3d(0, 0, 1)
                                ' For a straight round sweep the centroid lies halfway along the
                                ' tube's axis. Moving it to c therefore centres the tube on the
                                ' path midpoint.
                                Dim props As Solid3dMassProperties = sweepSolid.MassProperties
                                ' Both coordinate systems share the same axes, so this matrix is a
                                ' pure translation by c minus the centroid. It moves the solid's
                                ' centroid onto the midpoint of the path without rotating it.
                                Dim mat As Matrix3d = Matrix3d.AlignCoordinateSystem(props.Centroid, newPosYAxis, newPosXAxis,
                            newpposZAxis, c,
                            newPosYAxis, newPosXAxis, newpposZAxis)
                                ' The transform is applied before the solid is appended, so it
                                ' enters model space already in place.
                                sweepSolid.TransformBy(mat)
                                Dim bt1 As BlockTable = DirectCast(tr.GetObject(db1.BlockTableId, OpenMode.ForRead), BlockTable)
                                ' Model space is reopened in the nested transaction so the solid
                                ' is appended and registered through tr.
                                Dim btr1 As BlockTableRecord = DirectCast(tr.GetObject(bt1(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                                btr1.AppendEntity(sweepSolid)
                                ' AppendEntity gave the solid its ObjectId, and the solid is
                                ' registered with tr before the xdata and layer calls below
                                ' receive that ID.
                                tr.AddNewlyCreatedDBObject(sweepSolid, True)
                                ' The solid carries the line's values under "WDObjekt3D". That is
                                ' the name the selection filter and the erase step look for, so a
                                ' later run that selects this solid erases it before rebuilding.
                                XDATA_upisi_u_objekt(sweepSolid.ObjectId, "WDObjekt3D", duzina_cijev, sifra_dobavljac, uk_polumjer_luk, ugao_luk, sirina_K, sirina_T, duzina_izdvojena, duzina_predizolovana_visevodna, duzina_izdvojena_profil, duzina_izdvojena_polo_pocetna, duzina_izdvojena_polo_krajnja, broj_zona_R, broj_zona_plima, broj_kom_pvc, duzina_izdvojena_skz_armska)
                                'boji solid, s bojom linije
                                izmjena_lejer_solida(sweepSolid.ObjectId, linija.Layer)
                                ' Without this Commit, disposing tr at End Using would abort it
                                ' and drop the new solid together with its xdata and layer.
                                tr.Commit()
                            Catch ex As System.Exception
                                ed1.WriteMessage(vbLf & "Problem creating the pipe solid: " & ex.Message)
                                Exit Sub
                            End Try
                        End Using
                        ' The temporaries are erased in the outer transaction, so they never reach
                        ' the committed drawing, whether or not the sweep succeeded.
                        krug.Erase()
                        linn.Erase()

                        ' Each line adds two entries at the same index across these lists: its
                        ' start point tagged "S" and its end point tagged "P". Both carry the
                        ' start-minus-end vector and the ugao_luk value, which the bend pass
                        ' compares to size a bend. The lists must stay the same length for the
                        ' index lookups below.
                        lista_koord_kraj_cijevi.Add(linija.StartPoint)
                        ' The line's own ID is stored with both of its end entries. The bend pass
                        ' compares it with the current line's ID to tell the line's own ends apart
                        ' from other lines' ends.
                        lista_object_id_cijevi.Add(linija.ObjectId)
                        ' The value stored here is ugao_luk, which sized this line's solid. It has
                        ' already been parsed by CDbl(ugao_luk) above, so the bend pass parses
                        ' strings that have parsed once before.
                        lista_duzina_cijevi.Add(ugao_luk)
                        ' A line from (0,0,0) to (10,0,0) stores (-10,0,0). The vector is kept in
                        ' a Point3d and is the same for both end entries of a line.
                        lista_koord_cijevi.Add(New Point3d(linija.StartPoint.X - linija.EndPoint.X, linija.StartPoint.Y - linija.EndPoint.Y, linija.StartPoint.Z - linija.EndPoint.Z))
                        ' The "S" tag marks the start-point entry. The bend pass forwards it as
                        ' profil or profil_2C when this entry is matched.
                        lista_profil_cijevi.Add("S")
                        lista_koord_kraj_cijevi.Add(linija.EndPoint)
                        lista_object_id_cijevi.Add(linija.ObjectId)
                        lista_duzina_cijevi.Add(ugao_luk)
                        lista_koord_cijevi.Add(New Point3d(linija.StartPoint.X - linija.EndPoint.X, linija.StartPoint.Y - linija.EndPoint.Y, linija.StartPoint.Z - linija.EndPoint.Z))
                        ' The "P" tag marks the end-point entry.
                        lista_profil_cijevi.Add("P")
                        ' C_duzina is computed from the selected line's own endpoints, not from
                        ' the nudged sweep path.
                        Dim dx, dy, dz, C_duzina As Double
                        ' dx, dy and dz run from start to end, the opposite sign of the stored
                        ' vector. The sign does not matter for the squared length below.
                        dx = linija.EndPoint.X - linija.StartPoint.X
                        dy = linija.EndPoint.Y - linija.StartPoint.Y
                        dz = linija.EndPoint.Z - linija.StartPoint.Z
                        ' Length rounded to two decimals, so (0,0,0) to (3,4,0) gives 5. It is
                        ' added twice to match the two endpoint entries.
                        C_duzina = Math.Round(Math.Sqrt(Math.Pow(dx, 2) + Math.Pow(dy, 2) + Math.Pow(dz, 2)), 2)
                        lista_duzina_izdvojena.Add(C_duzina)
                        ' lista_duzina_izdvojena_profil receives ugao_luk once per entry, so it
                        ' keeps the same length as lista_duzina_izdvojena.
                        lista_duzina_izdvojena_profil.Add(ugao_luk)
                        lista_duzina_izdvojena.Add(C_duzina)
                        lista_duzina_izdvojena_profil.Add(ugao_luk)
                    End If
                End If
            Next objId
            Dim bojac As Double = 0
            ' Bend pass: for each rebuilt line, its start point and then its end point are matched
            ' against every recorded pipe end. Matched entries are set to ObjectId.Null. So each
            ' pipe end joins at most one joint, and a joint found from one line is not found again
            ' from another.
            For Each id In lista_identifikacija
                bojac = bojac + 1
                ' Per-line state is reset here so values from the previous line's joints cannot
                ' carry into this one.
                Dim broj_zona_plima As Integer = 0
                Dim broj_zona_vode As Integer = 0
                Dim duzinska_teksta_plime As String = ""
                Dim duzinska_teksta_vode As String = ""
                ' None of these defaults reaches crtaj_luk. Every call below sits inside a point
                ' match, and that match first overwrites each value the call passes.
                Dim koord_1 As New Point3d(0, 0, 0)
                Dim koord_2 As New Point3d(0, 0, 0)
                Dim koord_1C As New Point3d(0, 0, 1)
                Dim koord_1C_2A As New Point3d(0, 0, 1)
                Dim koord_2C As New Point3d(0, 0, 1)
                Dim koord_1C_2C As New Point3d(0, 0, 1)
                Dim visina_a As Double = 1
                Dim duz_2A As Double = 1
                Dim visina_b As Double = 1
                Dim duz_2C As Double = 1
                Dim profil As String = "S"
                Dim profil_2A As String = "S"
                Dim profil_2C As String = "S"
                Dim profil_kraj As String = "S"
                ' The outer transaction is still open, so the line's geometry is read as it stands
                ' in this run.
                Dim linija As Entity = trans.GetObject(id, OpenMode.ForWrite)
                ' The IDs come from lines that passed this type test and the zero-length test in
                ' the first pass, so both tests here repeat conditions those lines already met.
                If TypeOf linija Is Line Then
                    Dim endLine As Line = DirectCast(linija, Line)
                    If Not (endLine.StartPoint.X = endLine.EndPoint.X And endLine.StartPoint.Y = endLine.EndPoint.Y And endLine.StartPoint.Z = endLine.EndPoint.Z) Then
                        ' Worked example: line A from (0,0,0) to (10,0,0), then line B from
                        ' (10,0,0) to (10,10,0), give entries 0 A-S, 1 A-P, 2 B-S and 3 B-P. For
                        ' A, this start pass clears only entry 0, so one value and no bend. A's
                        ' end pass clears entries 1 and 2 and draws one bend at (10,0,0). B finds
                        ' entries 0 to 2 cleared, so it only clears entry 3 and draws nothing.
                        For kk As Integer = 0 To lista_object_id_cijevi.Count - 1
                            ' The entry with this line's own ID at this point is its own end. It
                            ' is cleared and its value joins the list like any other end. Its
                            ' entry for the other end fails the point test and, being caught by
                            ' this If, is never tried by the ElseIf.
                            If lista_object_id_cijevi.Item(kk) = endLine.ObjectId Then
                                ' Points match when every coordinate rounds to the same whole
                                ' number. Math.Round uses banker's rounding, so 1.5 and 2.5 both
                                ' become 2. Meanwhile 0.49 and 0.51 become 0 and 1 and do not
                                ' match, although they are only 0.02 apart.
                                If Math.Round(endLine.StartPoint.X, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).X, 0) Then
                                    ' The three nested tests compare X, then Y, then Z. A mismatch
                                    ' in any of them leaves the entry untouched for later lines.
                                    If Math.Round(endLine.StartPoint.Y, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Y, 0) Then
                                        If Math.Round(endLine.StartPoint.Z, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Z, 0) Then
                                            ' Once cleared, this entry fails both the own-ID test
                                            ' and the ElseIf in every later scan, so this start
                                            ' point is counted at one joint only.
                                            lista_object_id_cijevi.Item(kk) = ObjectId.Null
                                            ' The first value is stored without a separator. A
                                            ' joint that has collected only one end has no ";" in
                                            ' its string, and none of the sizing blocks below
                                            ' runs.
                                            If duzinska_teksta_plime = "" Then
                                                duzinska_teksta_plime = lista_duzina_cijevi.Item(kk)
                                            Else
                                                ' Values are joined in kk order, which is the order
                                                ' the lines were rebuilt. A 63 line recorded before
                                                ' a 110 line gives "63;110".
                                                duzinska_teksta_plime = duzinska_teksta_plime & ";" & lista_duzina_cijevi.Item(kk)
                                            End If
                                            ' koord_1 is the matched end's own point. It rounds to
                                            ' this line's start point but may differ from it by up
                                            ' to one drawing unit per coordinate.
                                            koord_1 = lista_koord_kraj_cijevi.Item(kk)
                                            ' koord_1C is the matched line's start-minus-end
                                            ' vector, read from the entry at kk.
                                            koord_1C = lista_koord_cijevi.Item(kk)
                                            ' koord_1C_2A is this line's own start-minus-end
                                            ' vector. koord_1, koord_1C, profil and visina_a come
                                            ' from the last end matched at this joint.
                                            koord_1C_2A = New Point3d(endLine.StartPoint.X - endLine.EndPoint.X, endLine.StartPoint.Y - endLine.EndPoint.Y, endLine.StartPoint.Z - endLine.EndPoint.Z)
                                            ' profil is "S" or "P" from the matched entry and
                                            ' shows which end of that line sits at this joint.
                                            ' profil_2A is fixed to "S" because the joint lies at
                                            ' this line's start.
                                            profil = lista_profil_cijevi.Item(kk)
                                            profil_2A = "S"
                                            ' visina_a is the matched line's length, rounded to
                                            ' two decimals when it was recorded. duz_2A is this
                                            ' line's length rounded the same way, so both are
                                            ' equal when the match is the line's own entry.
                                            visina_a = lista_duzina_izdvojena.Item(kk)
                                            duz_2A = Math.Round(Math.Sqrt(Math.Pow((endLine.EndPoint.X - endLine.StartPoint.X), 2) + Math.Pow((endLine.EndPoint.Y - endLine.StartPoint.Y), 2) + Math.Pow((endLine.EndPoint.Z - endLine.StartPoint.Z), 2)), 2)
                                            ' crtaj_luk runs after each new end once two or more
                                            ' values are collected. A joint of three ends
                                            ' therefore gets one call with the larger of two
                                            ' values and a second call with the largest of three.
                                            ' A single value draws nothing. More than four values
                                            ' fall outside all three branches and draw nothing
                                            ' further.
                                            If InStr(1, duzinska_teksta_plime, ";") <> 0 Then
                                                ' Split on ";" gives one string per collected end,
                                                ' so UBound is the count minus one. That selects at
                                                ' most one of the three blocks below.
                                                Dim splitpCijevi_01 As String() = duzinska_teksta_plime.Split(New Char() {";"c})
                                                ' UBound 1 means exactly two ends have been
                                                ' collected at this joint.
                                                If UBound(splitpCijevi_01) = 1 Then
                                                    ' Values are compared as numbers, not strings, so
                                                    ' 110 outranks 63, which a string comparison would
                                                    ' not.
                                                    If CDbl(splitpCijevi_01(0)) = CDbl(splitpCijevi_01(1)) Then
                                                        ' "X" marks a bend found at a line's start point.
                                                        ' The end-point pass passes "Y" instead, with
                                                        ' profil_kraj set to "E".
                                                        crtaj_luk(CDbl(splitpCijevi_01(0)), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    Else
                                                        ' najduzina_01 ends as the larger of the two values
                                                        ' and najduzina_02 as the other.
                                                        Dim najduzina_01 As String = splitpCijevi_01(0)
                                                        Dim najduzina_02 As String = splitpCijevi_01(1)
                                                        ' The values differ in this branch, so the strict >
                                                        ' picks the larger either way. Both "110;63" and
                                                        ' "63;110" give 110.
                                                        If CDbl(splitpCijevi_01(0)) > CDbl(splitpCijevi_01(1)) Then
                                                            najduzina_01 = splitpCijevi_01(0)
                                                            najduzina_02 = splitpCijevi_01(1)
                                                        Else
                                                            ' On this side the second value is the larger one.
                                                            najduzina_01 = splitpCijevi_01(1)
                                                            najduzina_02 = splitpCijevi_01(0)
                                                        End If
                                                        ' The bend is sized by the larger value. The points,
                                                        ' vectors and lengths passed with it are those of
                                                        ' the last end matched.
                                                        crtaj_luk(CDbl(najduzina_01), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    End If
                                                End If
                                            End If
                                            ' The string is tested again because this block does
                                            ' not depend on the two-value block above. Only its
                                            ' own UBound check decides whether it runs.
                                            If InStr(1, duzinska_teksta_plime, ";") <> 0 Then
                                                Dim splitpCijevi_02 As String() = duzinska_teksta_plime.Split(New Char() {";"c})
                                                ' UBound 2 means exactly three ends have been
                                                ' collected at this joint.
                                                If UBound(splitpCijevi_02) = 2 Then
                                                    ' When all three values are equal, any one of them
                                                    ' gives the same size, so the first is passed.
                                                    If CDbl(splitpCijevi_02(0)) = CDbl(splitpCijevi_02(1)) And CDbl(splitpCijevi_02(0)) = CDbl(splitpCijevi_02(2)) Then
                                                        crtaj_luk(CDbl(splitpCijevi_02(0)), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    Else
                                                        Dim najduzina_01 As String = splitpCijevi_02(0)
                                                        Dim najduzina_02 As String = splitpCijevi_02(1)
                                                        ' Each test keeps a value only if it is not smaller
                                                        ' than the others. On a tie the later index wins,
                                                        ' but tied values are equal, so the size is the
                                                        ' same. For example, "63;110;90" gives 110.
                                                        If CDbl(splitpCijevi_02(0)) >= CDbl(splitpCijevi_02(1)) And CDbl(splitpCijevi_02(0)) >= CDbl(splitpCijevi_02(2)) Then
                                                            najduzina_01 = splitpCijevi_02(0)
                                                        End If
                                                        If CDbl(splitpCijevi_02(1)) >= CDbl(splitpCijevi_02(0)) And CDbl(splitpCijevi_02(1)) >= CDbl(splitpCijevi_02(2)) Then
                                                            najduzina_01 = splitpCijevi_02(1)
                                                        End If
                                                        If CDbl(splitpCijevi_02(2)) >= CDbl(splitpCijevi_02(0)) And CDbl(splitpCijevi_02(2)) >= CDbl(splitpCijevi_02(1)) Then
                                                            najduzina_01 = splitpCijevi_02(2)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    End If
                                                End If
                                            End If
                                            ' This block also repeats the separator test and runs
                                            ' only when its own UBound check matches.
                                            If InStr(1, duzinska_teksta_plime, ";") <> 0 Then
                                                Dim splitpCijevi_03 As String() = duzinska_teksta_plime.Split(New Char() {";"c})
                                                If UBound(splitpCijevi_03) = 3 Then
                                                    ' When all four values are equal, the first value
                                                    ' sizes the bend.
                                                    If CDbl(splitpCijevi_03(0)) = CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(0)) = CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(0)) = CDbl(splitpCijevi_03(3)) Then
                                                        crtaj_luk(CDbl(splitpCijevi_03(0)), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    Else
                                                        Dim najduzina_01 As String = splitpCijevi_03(0)
                                                        Dim najduzina_02 As String = splitpCijevi_03(1)
                                                        ' The four tests keep the largest value, as in the
                                                        ' three-value case. With "90;110;63;110", both index
                                                        ' 1 and index 3 pass; index 3 is tested last, so the
                                                        ' bend is sized 110.
                                                        If CDbl(splitpCijevi_03(0)) >= CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(0)) >= CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(0)) >= CDbl(splitpCijevi_03(3)) Then
                                                            najduzina_01 = splitpCijevi_03(0)
                                                        End If
                                                        If CDbl(splitpCijevi_03(1)) >= CDbl(splitpCijevi_03(0)) And CDbl(splitpCijevi_03(1)) >= CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(1)) >= CDbl(splitpCijevi_03(3)) Then
                                                            najduzina_01 = splitpCijevi_03(1)
                                                        End If
                                                        If CDbl(splitpCijevi_03(2)) >= CDbl(splitpCijevi_03(0)) And CDbl(splitpCijevi_03(2)) >= CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(2)) >= CDbl(splitpCijevi_03(3)) Then
                                                            najduzina_01 = splitpCijevi_03(2)
                                                        End If
                                                        If CDbl(splitpCijevi_03(3)) >= CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(3)) >= CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(3)) >= CDbl(splitpCijevi_03(0)) Then
                                                            najduzina_01 = splitpCijevi_03(3)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf lista_object_id_cijevi.Item(kk) <> ObjectId.Null Then
                                ' An entry already cleared to ObjectId.Null is never matched
                                ' again.
                                If Math.Round(endLine.StartPoint.X, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).X, 0) Then
                                    If Math.Round(endLine.StartPoint.Y, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Y, 0) Then
                                        If Math.Round(endLine.StartPoint.Z, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Z, 0) Then
                                            ' broj_zona_plima counts only other lines' ends found
                                            ' at this start point. The own-entry branch above does
                                            ' not add to it.
                                            broj_zona_plima += 1
                                            ' Whichever branch matches first in kk order starts
                                            ' the string, so the other line's value can come
                                            ' before this line's own value.
                                            If duzinska_teksta_plime = "" Then
                                                duzinska_teksta_plime = lista_duzina_cijevi.Item(kk)
                                            Else
                                                duzinska_teksta_plime = duzinska_teksta_plime & ";" & lista_duzina_cijevi.Item(kk)
                                            End If
                                            ' Clearing marks the other line's end as claimed by
                                            ' this joint. When that line's turn comes, its own-ID
                                            ' test and the ElseIf both skip this entry.
                                            lista_object_id_cijevi.Item(kk) = ObjectId.Null
                                            ' From here the branch records the same values as the
                                            ' own-entry branch, all taken from entry kk.
                                            koord_1 = lista_koord_kraj_cijevi.Item(kk)
                                            koord_1C = lista_koord_cijevi.Item(kk)
                                            koord_1C_2A = New Point3d(endLine.StartPoint.X - endLine.EndPoint.X, endLine.StartPoint.Y - endLine.EndPoint.Y, endLine.StartPoint.Z - endLine.EndPoint.Z)
                                            profil = lista_profil_cijevi.Item(kk)
                                            profil_2A = "S"
                                            visina_a = lista_duzina_izdvojena.Item(kk)
                                            duz_2A = Math.Round(Math.Sqrt(Math.Pow((endLine.EndPoint.X - endLine.StartPoint.X), 2) + Math.Pow((endLine.EndPoint.Y - endLine.StartPoint.Y), 2) + Math.Pow((endLine.EndPoint.Z - endLine.StartPoint.Z), 2)), 2)
                                            ' The sizing below repeats the own-entry branch's
                                            ' blocks on the same collected string, so a joint is
                                            ' sized the same way whichever branch adds its last
                                            ' value.
                                            If InStr(1, duzinska_teksta_plime, ";") <> 0 Then
                                                Dim splitpCijevi_01 As String() = duzinska_teksta_plime.Split(New Char() {";"c})
                                                If UBound(splitpCijevi_01) = 1 Then
                                                    If CDbl(splitpCijevi_01(0)) = CDbl(splitpCijevi_01(1)) Then
                                                        crtaj_luk(CDbl(splitpCijevi_01(0)), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    Else
                                                        Dim najduzina_01 As String = splitpCijevi_01(0)
                                                        Dim najduzina_02 As String = splitpCijevi_01(1)
                                                        If CDbl(splitpCijevi_01(0)) > CDbl(splitpCijevi_01(1)) Then
                                                            najduzina_01 = splitpCijevi_01(0)
                                                            najduzina_02 = splitpCijevi_01(1)
                                                        Else
                                                            najduzina_01 = splitpCijevi_01(1)
                                                            najduzina_02 = splitpCijevi_01(0)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    End If
                                                End If
                                            End If
                                            If InStr(1, duzinska_teksta_plime, ";") <> 0 Then
                                                Dim splitpCijevi_02 As String() = duzinska_teksta_plime.Split(New Char() {";"c})
                                                If UBound(splitpCijevi_02) = 2 Then
                                                    If CDbl(splitpCijevi_02(0)) = CDbl(splitpCijevi_02(1)) And CDbl(splitpCijevi_02(0)) = CDbl(splitpCijevi_02(2)) Then
                                                        crtaj_luk(CDbl(splitpCijevi_02(0)), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    Else
                                                        Dim najduzina_01 As String = splitpCijevi_02(0)
                                                        Dim najduzina_02 As String = splitpCijevi_02(1)
                                                        If CDbl(splitpCijevi_02(0)) >= CDbl(splitpCijevi_02(1)) And CDbl(splitpCijevi_02(0)) >= CDbl(splitpCijevi_02(2)) Then
                                                            najduzina_01 = splitpCijevi_02(0)
                                                        End If
                                                        If CDbl(splitpCijevi_02(1)) >= CDbl(splitpCijevi_02(0)) And CDbl(splitpCijevi_02(1)) >= CDbl(splitpCijevi_02(2)) Then
                                                            najduzina_01 = splitpCijevi_02(1)
                                                        End If
                                                        If CDbl(splitpCijevi_02(2)) >= CDbl(splitpCijevi_02(0)) And CDbl(splitpCijevi_02(2)) >= CDbl(splitpCijevi_02(1)) Then
                                                            najduzina_01 = splitpCijevi_02(2)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    End If
                                                End If
                                            End If
                                            If InStr(1, duzinska_teksta_plime, ";") <> 0 Then
                                                Dim splitpCijevi_03 As String() = duzinska_teksta_plime.Split(New Char() {";"c})
                                                If UBound(splitpCijevi_03) = 3 Then
                                                    If CDbl(splitpCijevi_03(0)) = CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(0)) = CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(0)) = CDbl(splitpCijevi_03(3)) Then
                                                        crtaj_luk(CDbl(splitpCijevi_03(0)), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    Else
                                                        Dim najduzina_01 As String = splitpCijevi_03(0)
                                                        Dim najduzina_02 As String = splitpCijevi_03(1)
                                                        If CDbl(splitpCijevi_03(0)) >= CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(0)) >= CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(0)) >= CDbl(splitpCijevi_03(3)) Then
                                                            najduzina_01 = splitpCijevi_03(0)
                                                        End If
                                                        If CDbl(splitpCijevi_03(1)) >= CDbl(splitpCijevi_03(0)) And CDbl(splitpCijevi_03(1)) >= CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(1)) >= CDbl(splitpCijevi_03(3)) Then
                                                            najduzina_01 = splitpCijevi_03(1)
                                                        End If
                                                        If CDbl(splitpCijevi_03(2)) >= CDbl(splitpCijevi_03(0)) And CDbl(splitpCijevi_03(2)) >= CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(2)) >= CDbl(splitpCijevi_03(3)) Then
                                                            najduzina_01 = splitpCijevi_03(2)
                                                        End If
                                                        If CDbl(splitpCijevi_03(3)) >= CDbl(splitpCijevi_03(1)) And CDbl(splitpCijevi_03(3)) >= CDbl(splitpCijevi_03(2)) And CDbl(splitpCijevi_03(3)) >= CDbl(splitpCijevi_03(0)) Then
                                                            najduzina_01 = splitpCijevi_03(3)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_1, koord_1C, koord_1C_2A, profil, profil_2A, visina_a, duz_2A, "X")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The end-point pass runs after the start-point pass, so entries cleared
                        ' there are skipped here. It collects into the separate
                        ' duzinska_teksta_vode list, so start and end joints are sized
                        ' independently.
                        For kk As Integer = 0 To lista_object_id_cijevi.Count - 1
                            ' As in the start pass, the own-ID test catches both of this line's
                            ' entries. Only the entry whose point matches EndPoint is used.
                            If lista_object_id_cijevi.Item(kk) = endLine.ObjectId Then
                                If Math.Round(endLine.EndPoint.X, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).X, 0) Then
                                    If Math.Round(endLine.EndPoint.Y, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Y, 0) Then
                                        If Math.Round(endLine.EndPoint.Z, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Z, 0) Then
                                            ' Clears the line's own end entry so later lines skip
                                            ' it in both of their passes.
                                            lista_object_id_cijevi.Item(kk) = ObjectId.Null
                                            ' Values join the end-point string in kk order, as
                                            ' they do in the start pass.
                                            If duzinska_teksta_vode = "" Then
                                                duzinska_teksta_vode = lista_duzina_cijevi.Item(kk)
                                            Else
                                                duzinska_teksta_vode = duzinska_teksta_vode & ";" & lista_duzina_cijevi.Item(kk)
                                            End If
                                            ' koord_2 and koord_2C take the matched end's point
                                            ' and its line's vector.
                                            koord_2 = lista_koord_kraj_cijevi.Item(kk)
                                            koord_2C = lista_koord_cijevi.Item(kk)
                                            ' koord_1C_2C is this line's own start-minus-end
                                            ' vector, whichever end was matched.
                                            koord_1C_2C = New Point3d(endLine.StartPoint.X - endLine.EndPoint.X, endLine.StartPoint.Y - endLine.EndPoint.Y, endLine.StartPoint.Z - endLine.EndPoint.Z)
                                            profil_2C = lista_profil_cijevi.Item(kk)
                                            ' profil_kraj becomes "E" only when an end matches, so
                                            ' every "Y" call below passes "E".
                                            profil_kraj = "E"
                                            ' visina_b is the matched line's recorded length and
                                            ' duz_2C is this line's length, both rounded to two
                                            ' decimals.
                                            visina_b = lista_duzina_izdvojena.Item(kk)
                                            duz_2C = Math.Round(Math.Sqrt(Math.Pow((endLine.EndPoint.X - endLine.StartPoint.X), 2) + Math.Pow((endLine.EndPoint.Y - endLine.StartPoint.Y), 2) + Math.Pow((endLine.EndPoint.Z - endLine.StartPoint.Z), 2)), 2)
                                            ' Two, three and four collected values are handled by
                                            ' the same three blocks as in the start pass, reading
                                            ' duzinska_teksta_vode instead.
                                            If InStr(1, duzinska_teksta_vode, ";") <> 0 Then
                                                Dim splitVCijevi_01 As String() = duzinska_teksta_vode.Split(New Char() {";"c})
                                                If UBound(splitVCijevi_01) = 1 Then
                                                    If CDbl(splitVCijevi_01(0)) = CDbl(splitVCijevi_01(1)) Then
                                                        ' For equal sizes the first value is passed, with
                                                        ' the marker "Y" for a joint at a line's end point.
                                                        crtaj_luk(CDbl(splitVCijevi_01(0)), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    Else
                                                        Dim najduzina_01 As String = splitVCijevi_01(0)
                                                        Dim najduzina_02 As String = splitVCijevi_01(1)
                                                        If CDbl(splitVCijevi_01(0)) > CDbl(splitVCijevi_01(1)) Then
                                                            najduzina_01 = splitVCijevi_01(0)
                                                            najduzina_02 = splitVCijevi_01(1)
                                                        Else
                                                            najduzina_01 = splitVCijevi_01(1)
                                                            najduzina_02 = splitVCijevi_01(0)
                                                        End If
                                                        ' In the example, A's end pass collects the values
                                                        ' of A and B, and this call receives the larger of
                                                        ' the two.
                                                        crtaj_luk(CDbl(najduzina_01), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    End If
                                                End If
                                            End If
                                            If InStr(1, duzinska_teksta_vode, ";") <> 0 Then
                                                Dim splitVCijevi_02 As String() = duzinska_teksta_vode.Split(New Char() {";"c})
                                                If UBound(splitVCijevi_02) = 2 Then
                                                    If CDbl(splitVCijevi_02(0)) = CDbl(splitVCijevi_02(1)) And CDbl(splitVCijevi_02(0)) = CDbl(splitVCijevi_02(2)) Then
                                                        crtaj_luk(CDbl(splitVCijevi_02(0)), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    Else
                                                        Dim najduzina_01 As String = splitVCijevi_02(0)
                                                        Dim najduzina_02 As String = splitVCijevi_02(1)
                                                        If CDbl(splitVCijevi_02(0)) >= CDbl(splitVCijevi_02(1)) And CDbl(splitVCijevi_02(0)) >= CDbl(splitVCijevi_02(2)) Then
                                                            najduzina_01 = splitVCijevi_02(0)
                                                        End If
                                                        If CDbl(splitVCijevi_02(1)) >= CDbl(splitVCijevi_02(0)) And CDbl(splitVCijevi_02(1)) >= CDbl(splitVCijevi_02(2)) Then
                                                            najduzina_01 = splitVCijevi_02(1)
                                                        End If
                                                        If CDbl(splitVCijevi_02(2)) >= CDbl(splitVCijevi_02(0)) And CDbl(splitVCijevi_02(2)) >= CDbl(splitVCijevi_02(1)) Then
                                                            najduzina_01 = splitVCijevi_02(2)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    End If
                                                End If
                                            End If
                                            If InStr(1, duzinska_teksta_vode, ";") <> 0 Then
                                                Dim splitVCijevi_03 As String() = duzinska_teksta_vode.Split(New Char() {";"c})
                                                If UBound(splitVCijevi_03) = 3 Then
                                                    If CDbl(splitVCijevi_03(0)) = CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(0)) = CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(0)) = CDbl(splitVCijevi_03(3)) Then
                                                        crtaj_luk(CDbl(splitVCijevi_03(0)), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    Else
                                                        Dim najduzina_01 As String = splitVCijevi_03(0)
                                                        Dim najduzina_02 As String = splitVCijevi_03(1)
                                                        If CDbl(splitVCijevi_03(0)) >= CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(0)) >= CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(0)) >= CDbl(splitVCijevi_03(3)) Then
                                                            najduzina_01 = splitVCijevi_03(0)
                                                        End If
                                                        If CDbl(splitVCijevi_03(1)) >= CDbl(splitVCijevi_03(0)) And CDbl(splitVCijevi_03(1)) >= CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(1)) >= CDbl(splitVCijevi_03(3)) Then
                                                            najduzina_01 = splitVCijevi_03(1)
                                                        End If
                                                        If CDbl(splitVCijevi_03(2)) >= CDbl(splitVCijevi_03(0)) And CDbl(splitVCijevi_03(2)) >= CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(2)) >= CDbl(splitVCijevi_03(3)) Then
                                                            najduzina_01 = splitVCijevi_03(2)
                                                        End If
                                                        If CDbl(splitVCijevi_03(3)) >= CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(3)) >= CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(3)) >= CDbl(splitVCijevi_03(0)) Then
                                                            najduzina_01 = splitVCijevi_03(3)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf lista_object_id_cijevi.Item(kk) <> ObjectId.Null Then
                                ' Another line's unclaimed end that rounds to this line's end
                                ' point joins the end-point joint.
                                If Math.Round(endLine.EndPoint.X, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).X, 0) Then
                                    If Math.Round(endLine.EndPoint.Y, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Y, 0) Then
                                        If Math.Round(endLine.EndPoint.Z, 0) = Math.Round(lista_koord_kraj_cijevi.Item(kk).Z, 0) Then
                                            ' broj_zona_vode counts only other lines' ends at the
                                            ' end point, as broj_zona_plima does at the start.
                                            broj_zona_vode += 1
                                            If duzinska_teksta_vode = "" Then
                                                duzinska_teksta_vode = lista_duzina_cijevi.Item(kk)
                                            Else
                                                duzinska_teksta_vode = duzinska_teksta_vode & ";" & lista_duzina_cijevi.Item(kk)
                                            End If
                                            koord_2 = lista_koord_kraj_cijevi.Item(kk)
                                            ' Clearing changes only the ID list, so the point and
                                            ' vector read from entry kk just before and after are
                                            ' not affected by the order of these lines.
                                            lista_object_id_cijevi.Item(kk) = ObjectId.Null
                                            koord_2C = lista_koord_cijevi.Item(kk)
                                            koord_1C_2C = New Point3d(endLine.StartPoint.X - endLine.EndPoint.X, endLine.StartPoint.Y - endLine.EndPoint.Y, endLine.StartPoint.Z - endLine.EndPoint.Z)
                                            profil_2C = lista_profil_cijevi.Item(kk)
                                            profil_kraj = "E"
                                            visina_b = lista_duzina_izdvojena.Item(kk)
                                            duz_2C = Math.Round(Math.Sqrt(Math.Pow((endLine.EndPoint.X - endLine.StartPoint.X), 2) + Math.Pow((endLine.EndPoint.Y - endLine.StartPoint.Y), 2) + Math.Pow((endLine.EndPoint.Z - endLine.StartPoint.Z), 2)), 2)
                                            ' These blocks size the end-point joint exactly as the
                                            ' own-entry branch above does, using the same string
                                            ' that now includes this other line's value.
                                            If InStr(1, duzinska_teksta_vode, ";") <> 0 Then
                                                Dim splitVCijevi_01 As String() = duzinska_teksta_vode.Split(New Char() {";"c})
                                                If UBound(splitVCijevi_01) = 1 Then
                                                    If CDbl(splitVCijevi_01(0)) = CDbl(splitVCijevi_01(1)) Then
                                                        crtaj_luk(CDbl(splitVCijevi_01(0)), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    Else
                                                        Dim najduzina_01 As String = splitVCijevi_01(0)
                                                        Dim najduzina_02 As String = splitVCijevi_01(1)
                                                        If CDbl(splitVCijevi_01(0)) > CDbl(splitVCijevi_01(1)) Then
                                                            najduzina_01 = splitVCijevi_01(0)
                                                            najduzina_02 = splitVCijevi_01(1)
                                                        Else
                                                            najduzina_01 = splitVCijevi_01(1)
                                                            najduzina_02 = splitVCijevi_01(0)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    End If
                                                End If
                                            End If
                                            If InStr(1, duzinska_teksta_vode, ";") <> 0 Then
                                                Dim splitVCijevi_02 As String() = duzinska_teksta_vode.Split(New Char() {";"c})
                                                If UBound(splitVCijevi_02) = 2 Then
                                                    If CDbl(splitVCijevi_02(0)) = CDbl(splitVCijevi_02(1)) And CDbl(splitVCijevi_02(0)) = CDbl(splitVCijevi_02(2)) Then
                                                        crtaj_luk(CDbl(splitVCijevi_02(0)), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    Else
                                                        Dim najduzina_01 As String = splitVCijevi_02(0)
                                                        Dim najduzina_02 As String = splitVCijevi_02(1)
                                                        If CDbl(splitVCijevi_02(0)) >= CDbl(splitVCijevi_02(1)) And CDbl(splitVCijevi_02(0)) >= CDbl(splitVCijevi_02(2)) Then
                                                            najduzina_01 = splitVCijevi_02(0)
                                                        End If
                                                        If CDbl(splitVCijevi_02(1)) >= CDbl(splitVCijevi_02(0)) And CDbl(splitVCijevi_02(1)) >= CDbl(splitVCijevi_02(2)) Then
                                                            najduzina_01 = splitVCijevi_02(1)
                                                        End If
                                                        If CDbl(splitVCijevi_02(2)) >= CDbl(splitVCijevi_02(0)) And CDbl(splitVCijevi_02(2)) >= CDbl(splitVCijevi_02(1)) Then
                                                            najduzina_01 = splitVCijevi_02(2)
                                                        End If
                                                        crtaj_luk(CDbl(najduzina_01), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    End If
                                                End If
                                            End If
                                            If InStr(1, duzinska_teksta_vode, ";") <> 0 Then
                                                Dim splitVCijevi_03 As String() = duzinska_teksta_vode.Split(New Char() {";"c})
                                                If UBound(splitVCijevi_03) = 3 Then
                                                    If CDbl(splitVCijevi_03(0)) = CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(0)) = CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(0)) = CDbl(splitVCijevi_03(3)) Then
                                                        crtaj_luk(CDbl(splitVCijevi_03(0)), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    Else
                                                        Dim najduzina_01 As String = splitVCijevi_03(0)
                                                        Dim najduzina_02 As String = splitVCijevi_03(1)
                                                        If CDbl(splitVCijevi_03(0)) >= CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(0)) >= CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(0)) >= CDbl(splitVCijevi_03(3)) Then
                                                            najduzina_01 = splitVCijevi_03(0)
                                                        End If
                                                        If CDbl(splitVCijevi_03(1)) >= CDbl(splitVCijevi_03(0)) And CDbl(splitVCijevi_03(1)) >= CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(1)) >= CDbl(splitVCijevi_03(3)) Then
                                                            najduzina_01 = splitVCijevi_03(1)
                                                        End If
                                                        If CDbl(splitVCijevi_03(2)) >= CDbl(splitVCijevi_03(0)) And CDbl(splitVCijevi_03(2)) >= CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(2)) >= CDbl(splitVCijevi_03(3)) Then
                                                            najduzina_01 = splitVCijevi_03(2)
                                                        End If
                                                        If CDbl(splitVCijevi_03(3)) >= CDbl(splitVCijevi_03(1)) And CDbl(splitVCijevi_03(3)) >= CDbl(splitVCijevi_03(2)) And CDbl(splitVCijevi_03(3)) >= CDbl(splitVCijevi_03(0)) Then
                                                            najduzina_01 = splitVCijevi_03(3)
                                                        End If
                                                        ' This is the last of the end-point sizing blocks.
                                                        ' After the kk loop, the bend pass moves on to the
                                                        ' next rebuilt line in lista_identifikacija.
                                                        crtaj_luk(CDbl(najduzina_01), koord_2, koord_2C, koord_1C_2C, profil_2C, profil_kraj, visina_b, duz_2C, "Y")
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' Commits the erasures, the new solids and all other changes made in this transaction
            ' in one step.
            trans.Commit()
        End Using
    End Sub
End Module
