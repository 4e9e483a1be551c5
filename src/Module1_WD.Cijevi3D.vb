' Converts selected pipe lines in model space into 3D solids. konvertwd3d asks for entities that
' carry xdata under SolvoZa_CIJEV or WDObjekt3D and erases the selected solids. For each selected
' line it reads fifteen values from the line's SolvoZa xdata, sweeps a circle along a copy of the
' line inside a nested transaction, and passes the values and the line's layer to
' XDATA_upisi_u_objekt and izmjena_lejer_solida for the new solid. The temporary circle and path
' are erased afterwards, and nothing is kept until the outer transaction commits at the end.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Internal
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Newtonsoft.Json
Partial Module Module1_WD



    ''' <summary>
    ''' The whole run shares one outer transaction. An error thrown outside the inner Try, for
    ''' example while converting Zakret, leaves that transaction uncommitted, so none of the run's
    ''' erasures or new solids are kept.
    ''' </summary>
    Public Sub konvertwd3d()
        ' The values stay strings so they can be passed on in the text form they were read. Only
        ' Zakret is converted to a number, for the radius.
        Dim Visina, Sirina, Duljina, Zakret, Nag1, Nag2, Tuljak, SirinaR, VisinaR As String
        Dim Kut, Dist, material, proizvodjac, serija, boja As String
        Visina = "0" : Sirina = "0" : Duljina = "0" : Zakret = "0" : Nag1 = "0" : Nag2 = "0" : Tuljak = "0" : SirinaR = "0" : VisinaR = "0"
        Kut = "0" : Dist = "0" : material = "0" : proizvodjac = "0" : serija = "0" : boja = "0"
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        Dim acBlkTbl As BlockTable

        ' The four entries form one OR group, so an entity passes if it carries xdata under either
        ' application name. Lines are read below under a third name, SolvoZa, so a selected line
        ' without that xdata yields no solid.
        Dim FilterList(3) As TypedValue
        FilterList.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 0)
        FilterList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV"), 1)
        FilterList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "WDObjekt3D"), 2)
        FilterList.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 3)
        Dim SelectionFilter As Autodesk.AutoCAD.EditorInput.SelectionFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(FilterList)

        Dim selRez As PromptSelectionResult
        selRez = acDoc.Editor.GetSelection(SelectionFilter)
        If selRez.Status <> PromptStatus.OK Then Exit Sub  ' selection cancelled or failed

        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        acTrans = acCurDb.TransactionManager.StartTransaction()
        Dim acBlkTblRec As BlockTableRecord

        Using acTrans
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            ' Model space is opened for write because a temporary circle and path line are
            ' appended to it for every converted line.
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Dim selset As SelectionSet

            selset = selRez.Value
            Dim objectIdCollection As New ObjectIdCollection()
            objectIdCollection = New ObjectIdCollection(selset.GetObjectIds())
            For Each objId As ObjectId In objectIdCollection
                ' Every selected entity is opened for write so that solids can be erased in place.
                ' An erased solid then fails the Line test below, so each entity goes through at
                ' most one of the two branches.
                Dim acEnt As Entity = acTrans.GetObject(objId, OpenMode.ForWrite)

                If TypeOf acEnt Is Solid3d Then
                    acEnt.Erase()
                End If


                If TypeOf acEnt Is Line Then
                    Dim ln As Line = acEnt
                    Visina = "0" : Sirina = "0" : Duljina = "0" : Zakret = "0" : Nag1 = "0" : Nag2 = "0" : Tuljak = "0" : SirinaR = "0" : VisinaR = "0"
                    Kut = "0" : Dist = "0" : material = "0" : proizvodjac = "0" : serija = "0" : boja = "0"

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    ' The SolvoZa record is added at most once per drawing, and later lines find it
                    ' and skip this step.
                    If Not acRegAppTbl.Has("SolvoZa") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "SolvoZa"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim rb As ResultBuffer
                    rb = ln.GetXDataForApplication("SolvoZa")
                    ' GetXDataForApplication returns Nothing when the line has no SolvoZa entries,
                    ' and such a line is skipped with no output.
                    If rb Is Nothing Then Continue For
                    Dim ix As Integer = 0
                    ' The values are declared outside the entity loop and reset for each line, so
                    ' a line with fewer entries gets "0" for the missing indices.
                    For Each TypVal As TypedValue In rb
                        ' Index 0 is the application-name entry that heads the returned buffer, so
                        ' the data starts at index 1. Entries past index 15 are ignored.
                        If ix = 1 Then Visina = TypVal.Value.ToString()
                        If ix = 2 Then Sirina = TypVal.Value.ToString()
                        If ix = 3 Then Duljina = TypVal.Value.ToString()
                        If ix = 4 Then Zakret = TypVal.Value.ToString()
                        If ix = 5 Then Nag1 = TypVal.Value.ToString()
                        If ix = 6 Then Nag2 = TypVal.Value.ToString()
                        If ix = 7 Then Tuljak = TypVal.Value.ToString()
                        If ix = 8 Then SirinaR = TypVal.Value.ToString()
                        If ix = 9 Then VisinaR = TypVal.Value.ToString()
                        If ix = 10 Then Kut = TypVal.Value.ToString()
                        If ix = 11 Then Dist = TypVal.Value.ToString()
                        If ix = 12 Then material = TypVal.Value.ToString()
                        If ix = 13 Then proizvodjac = TypVal.Value.ToString()
                        If ix = 14 Then serija = TypVal.Value.ToString()
                        If ix = 15 Then boja = TypVal.Value.ToString()


                        ix = ix + 1

                    Next
                    ' The four text fields are saved before the separator rewrite so they can be
                    ' put back unchanged after it.
                    Dim tekst() As String = {material, proizvodjac, serija, boja}
                    Dim d As Double = 0.6
                    ' The second character of 0.6 formatted in the current culture is the decimal
                    ' separator. Every value is rewritten to use that separator so the implicit
                    ' String-to-Double conversion below parses it, for example "12.5" becomes
                    ' "12,5" under a comma culture. The text fields material, proizvodjac, serija
                    ' and boja are rewritten too, then restored below and passed on as read.
                    If Mid(d.ToString, 2, 1) = "." Then
                        Visina = Visina.Replace(",", ".")
                        Sirina = Sirina.Replace(",", ".")
                        Duljina = Duljina.Replace(",", ".")
                        Zakret = Zakret.Replace(",", ".")
                        Nag1 = Nag1.Replace(",", ".")
                        Nag2 = Nag2.Replace(",", ".")
                        Tuljak = Tuljak.Replace(",", ".")
                        SirinaR = SirinaR.Replace(",", ".")
                        VisinaR = VisinaR.Replace(",", ".")
                        Kut = Kut.Replace(",", ".")
                        Dist = Dist.Replace(",", ".")
                        material = material.Replace(",", ".")
                        proizvodjac = proizvodjac.Replace(",", ".")
                        serija = serija.Replace(",", ".")
                        boja = boja.Replace(",", ".")
                    End If
                    If Mid(d.ToString, 2, 1) = "," Then
                        Visina = Visina.Replace(".", ",")
                        Sirina = Sirina.Replace(".", ",")
                        Duljina = Duljina.Replace(".", ",")
                        Zakret = Zakret.Replace(".", ",")
                        Nag1 = Nag1.Replace(".", ",")
                        Nag2 = Nag2.Replace(".", ",")
                        Tuljak = Tuljak.Replace(".", ",")
                        SirinaR = SirinaR.Replace(".", ",")
                        VisinaR = VisinaR.Replace(".", ",")
                        Kut = Kut.Replace(".", ",")
                        Dist = Dist.Replace(".", ",")
                        material = material.Replace(".", ",")
                        proizvodjac = proizvodjac.Replace(".", ",")
                        serija = serija.Replace(".", ",")
                        boja = boja.Replace(".", ",")

                    End If
                    material = tekst(0) : proizvodjac = tekst(1) : serija = tekst(2) : boja = tekst(3)

                    Dim dRadius As Double = 20.0

                    ' The string is converted by Visual Basic's culture-aware implicit conversion,
                    ' which is why the separator was normalized first. A non-numeric value throws
                    ' here, outside the Try below. The radius is a tenth of Zakret, halved: Zakret
                    ' "200" gives 200 × 0.1 / 2 = 10.
                    dRadius = Zakret
                    dRadius = dRadius * 0.1 / 2

                    Dim ptStart As Point3d = ln.StartPoint
                    Dim ptEnd As Point3d = ln.EndPoint


                    ' Each end coordinate that equals the start is moved down by 0.001, so no
                    ' component of the path direction is zero. For example, start (0,0,0) and end
                    ' (100,0,0) give end (100,-0.001,-0.001). Only line2 uses the moved end; the
                    ' source line is unchanged.
                    If ptEnd.X = ptStart.X Then
                        ptEnd = New Point3d(ptEnd.X - 0.001, ptEnd.Y, ptEnd.Z)
                    End If

                    If ptEnd.Y = ptStart.Y Then
                        ptEnd = New Point3d(ptEnd.X, ptEnd.Y - 0.001, ptEnd.Z)
                    End If

                    If ptEnd.Z = ptStart.Z Then
                        ptEnd = New Point3d(ptEnd.X, ptEnd.Y, ptEnd.Z - 0.001)
                    End If

                    ' The circle is the sweep profile. With database defaults it lies in the world
                    ' XY plane, centred on the path start.
                    Dim circle As New Circle()
                    circle.SetDatabaseDefaults(acCurDb)
                    circle.Center = ptStart
                    circle.Radius = dRadius
                    circle.Visible = True

                    acBlkTblRec.AppendEntity(circle)
                    acTrans.AddNewlyCreatedDBObject(circle, True)


                    ' line2 is a temporary path, and the source line stays in the drawing.
                    Dim line2 As New Line(ptStart, ptEnd)
                    line2.SetDatabaseDefaults(acCurDb)

                    acBlkTblRec.AppendEntity(line2)
                    acTrans.AddNewlyCreatedDBObject(line2, True)

                    'okretanje
                    If ln.StartPoint.Z <> ln.EndPoint.Z Then

                        Dim pStartPoint2D As Point2d = New Point2d(ptStart.X, ptStart.Y)
                        Dim pEndPoint2D As Point2d = New Point2d(ptEnd.X, ptEnd.Y)

                        ' angUCS is the plan direction of the path, measured from the X axis in
                        ' radians between 0 and 2π.
                        Dim angUCS As Double = pStartPoint2D.GetVectorTo(pEndPoint2D).Angle


                        Dim acUcs As Matrix3d = acDoc.Editor.CurrentUserCoordinateSystem
                        Dim ucsX As Vector3d = acUcs.CoordinateSystem3d.Xaxis

                        Dim axis1 As Vector3d = New Vector3d(1.0F, 0.0F, 0.0F)

                        ' The profile is turned by kut90 about the X axis through its centre, then
                        ' about the Z axis through its centre by angUCS minus kut90. The second
                        ' turn therefore depends on the path's plan direction.
                        circle.TransformBy(Matrix3d.Rotation(kut90, axis1, circle.Center))

                        Dim axis2 As Vector3d = New Vector3d(0.0F, 0.0F, 1.0F)

                        circle.TransformBy(Matrix3d.Rotation(angUCS - kut90, axis2, circle.Center))
                    End If

                    ' Get the current document and database
                    Dim acDoc2 As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                    Dim acCurDb2 As Database = acDoc2.Database
                    Dim ed As Editor = acDoc2.Editor

                    ' Define the ObjectIds for the circle and line
                    Dim circleId As ObjectId = circle.ObjectId
                    Dim lineId As ObjectId = line2.ObjectId

                    ' Start a transaction
                    Using acTrans2 As Transaction = acCurDb2.TransactionManager.StartTransaction()
                        Try
                            ' Get the circle and line entities
                            Dim circleEntity As Entity = TryCast(acTrans2.GetObject(circleId, OpenMode.ForRead), Entity)
                            Dim lineEntity As Curve = TryCast(acTrans2.GetObject(lineId, OpenMode.ForRead), Curve)

                            If circleEntity Is Nothing OrElse lineEntity Is Nothing Then
                                ed.WriteMessage(vbLf & "Problem opening the selected entities.")
                                ' Return leaves konvertwd3d entirely, so the outer transaction is
                                ' disposed without Commit and no change from this run is kept.
                                Return
                            End If

                            ' Create a SweepOptionsBuilder
                            Dim sweepOptionsBuilder As New SweepOptionsBuilder()

                            ' Set the sweep options
                            sweepOptionsBuilder.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                            ' The base point is the path start, which is also the circle centre,
                            ' so the profile is swept from where it lies. AlignSweepEntityToPath
                            ' aligns the profile to the path before sweeping.
                            sweepOptionsBuilder.BasePoint = lineEntity.StartPoint
                            sweepOptionsBuilder.Bank = True

                            ' Create a new solid
                            Dim newSolid As New Solid3d()
                            newSolid.CreateSweptSolid(circleEntity, lineEntity, sweepOptionsBuilder.ToSweepOptions())

                            ' Add the solid to the block table record
                            Dim acBlkTbl3 As BlockTable = acTrans2.GetObject(acCurDb2.BlockTableId, OpenMode.ForRead)
                            ' Model space is opened again through the nested transaction so the
                            ' solid can be appended there.
                            Dim acBlkTblRec3 As BlockTableRecord = acTrans2.GetObject(acBlkTbl3(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec3.AppendEntity(newSolid)
                            acTrans2.AddNewlyCreatedDBObject(newSolid, True)

                            ' The solid's id is passed with the name WDObjekt3D and the fifteen
                            ' values in read order. The four text fields go as read, and the
                            ' numeric fields use the current culture's separator.
                            XDATA_upisi_u_objekt(newSolid.ObjectId, "WDObjekt3D", Visina, Sirina, Duljina, Zakret, Nag1, Nag2, Tuljak,
                                           SirinaR, VisinaR, Kut, Dist, material, proizvodjac, serija, boja)
                            ' The solid takes the source line's layer. izmjena_lejer_solida starts
                            ' its own transaction, nested inside this one.
                            izmjena_lejer_solida(newSolid.ObjectId, ln.Layer)
                            ' Commit the transaction
                            acTrans2.Commit()

                        Catch ex As System.Exception
                            ed.WriteMessage(vbLf & "Problem creating the pipe solid: " & ex.Message)
                        End Try
                    End Using

                    ' The temporary profile and path are erased whether or not a solid was made.
                    ' If the sweep threw, the message above reports it and the loop continues
                    ' with no solid for this line.
                    circle.Erase()
                    line2.Erase()

                End If
            Next
            ' This single commit keeps the erased solids, the new solids and the erased
            ' temporaries together. Until here none of them is persistent.
            acTrans.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Sets an entity's layer to strLejer in a transaction of its own on the active document, and
    ''' returns at once for a null id. The layer name must already exist in the drawing; konvertwd3d
    ''' passes the source line's own layer, which does.
    ''' </summary>
    Public Sub izmjena_lejer_solida(ByVal object_id As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal strLejer As String)
        Dim acDb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction

        If object_id = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then
            Exit Sub
        End If
        acTrans = acDb.TransactionManager.StartTransaction

        Using acTrans

            Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity

            ' Write access is needed to change Layer. When this runs inside another transaction it
            ' is nested, and its commit takes effect only with the outer one.
            acEnt = acTrans.GetObject(object_id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            acEnt.Layer = strLejer

            acTrans.Commit()
        End Using

    End Sub



End Module
