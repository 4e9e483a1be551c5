Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports System.Math
Imports Newtonsoft.Json

Imports System
Imports Autodesk.AutoCAD.Colors

Partial Module Module1_WD_INSERT
    ''' <summary>
    ''' The four points must be given in order around the shape, or the outline crosses itself.
    ''' Their Z values are dropped, so the fill lies flat in the XY plane.
    ''' </summary>
    Public Function NAPRAVI_HATCH(ByVal POINT3D_1 As Point3d, ByVal POINT3D_2 As Point3d, ByVal POINT3D_3 As Point3d, ByVal POINT3D_4 As Point3d, ByVal BOJA As Integer, ByVal INTdraworder As Integer, ByVal lajer As String)
        ukljuci_lejere()

        Dim point2d_prvi As New Point2d(POINT3D_1.X, POINT3D_1.Y)
        Dim point2d_drugi As New Point2d(POINT3D_2.X, POINT3D_2.Y)
        Dim point2d_treci As New Point2d(POINT3D_3.X, POINT3D_3.Y)
        Dim point2d_cetvrti As New Point2d(POINT3D_4.X, POINT3D_4.Y)

        ''''''''''''''''''''

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' If anything throws before Commit, disposing the transaction discards both objects.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord
            acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' Open the Block table record Model space for write
            acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                        OpenMode.ForWrite)


            '''''''''''''''''''''''''''''''''''''''''''''''''
            ' boundary
            '''''''''''''''''''''''''''''''''''''''''''''''''
            Dim pcirc_bndry As Polyline
            'create the polyline
            pcirc_bndry = New Polyline(4)

            ' Defaults are applied before the layer and colour are set, so they do not overwrite
            ' them.
            pcirc_bndry.SetDatabaseDefaults(db)

            pcirc_bndry.Normal = Vector3d.ZAxis
            pcirc_bndry.AddVertexAt(0, point2d_prvi, 0, -1, -1)
            pcirc_bndry.AddVertexAt(1, point2d_drugi, 0, -1, -1)
            pcirc_bndry.AddVertexAt(2, point2d_treci, 0, -1, -1)
            pcirc_bndry.AddVertexAt(3, point2d_cetvrti, 0, -1, -1)
            pcirc_bndry.Closed = True


            pcirc_bndry.Layer = lajer
            pcirc_bndry.ColorIndex = BOJA
            ' Add the new object to the block table record and the transaction
            Dim boundaryID As ObjectId = acBlkTblRec.AppendEntity(pcirc_bndry)
            ' The outline must be in the database first, since its ObjectId is what the hatch loop
            ' refers to.
            tr.AddNewlyCreatedDBObject(pcirc_bndry, True)


            Dim AObjectIdCollection As ObjectIdCollection
            AObjectIdCollection = New ObjectIdCollection()

            AObjectIdCollection.Add(boundaryID)
            '''''''''''''''''''''''''''''''''''''''''''''''''

            ' Now we create the hatch object. Appropriate properties are assigned and the
            ' pattern is set to Solid.
            Dim hat As New Hatch() 'object
            hat.SetDatabaseDefaults(db) 'method
            Dim p3d As New Vector3d(0, 0, 1)
            hat.Normal = p3d
            hat.Elevation = 0
            hat.PatternScale = 2
            hat.SetHatchPattern(HatchPatternType.PreDefined, "Solid")

            hat.Layer = lajer
            hat.ColorIndex = BOJA

            ' The hatch must be added to the database before Associative and AppendLoop are set,
            ' because associativity links it to the outline by object id.
            acBlkTblRec.AppendEntity(hat)
            tr.AddNewlyCreatedDBObject(hat, True)

            ' Turn on Associativity
            ' Since the boundary was created with absolute Ids and Pointers
            ' we do not need to reset them since the boundary is already resolved.
            hat.Associative = True
            ' Add the loop
            hat.AppendLoop(HatchLoopTypes.Default, AObjectIdCollection)

            ' we are now all set up. Lets regen the hatch and get it to display.
            hat.EvaluateHatch(True)

            Dim dot As DrawOrderTable
            dot = tr.GetObject(acBlkTblRec.DrawOrderTableId, OpenMode.ForWrite)
            Dim ids As New ObjectIdCollection ' to hold ids to re-order  

            ids.Add(hat.ObjectId)
            ' 1 puts the fill in front of other objects; any other value puts it behind them.
            If (INTdraworder = 1) Then
                dot.MoveToTop(ids) 'Send to top  
            Else
                dot.MoveToBottom(ids) 'Send to bottom  
            End If

            ' Commit the changes and dispose of the transaction
            tr.Commit()
        End Using
        ' Always True; a failure throws instead.
        Return True
    End Function
End Module
