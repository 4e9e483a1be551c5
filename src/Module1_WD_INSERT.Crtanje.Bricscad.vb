' Draws three kinds of object into the model space of the active BricsCAD drawing: a centred text
' label, a closed four-sided polyline, and a solid hatch filling such a quadrilateral. Each
' routine opens its own transaction and appends to model space opened for write, so nothing drawn
' is kept until Commit runs. The two shape routines call ukljuci_lejere first, then flatten the
' given 3D corners to 2D before building geometry.
Imports System.Math
Imports System.Array
Imports System.Data.OleDb

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors


Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Partial Module Module1_WD_INSERT

    ''' <summary>
    ''' Places a centred text label on the SolvoZa_SIMBOLI layer. ROTACIJA is in radians.
    ''' </summary>
    Public Sub ispis_teksta_VISINE(ByVal POINTpt As Point3d, ByVal TEKST As String, ByVal ROTACIJA As Double)
        ' The text height and width factor come from module-level values, so every label drawn
        ' here shares them.
        Dim objDocument As Document = Application.DocumentManager.MdiActiveDocument
        Dim objDatabase As Database = objDocument.Database
        Using objTransaction As Transaction = objDatabase.TransactionManager.StartTransaction
            Dim OBJblocktable As BlockTable = objTransaction.GetObject(objDatabase.BlockTableId, OpenMode.ForRead)
            Dim BLOCK_BTR As BlockTableRecord
            Dim porubacrt As DBText
            BLOCK_BTR = objTransaction.GetObject(OBJblocktable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            porubacrt = New DBText
            porubacrt.SetDatabaseDefaults(objDatabase)
            ' With centre and middle alignment, the text is placed by AlignmentPoint, not
            ' Position, and is centred both horizontally and vertically on POINTpt.
            porubacrt.HorizontalMode = TextHorizontalMode.TextCenter
            porubacrt.VerticalMode = TextVerticalMode.TextVerticalMid
            porubacrt.AlignmentPoint = POINTpt
            porubacrt.Rotation = ROTACIJA
            ' Height scales a base of 18 drawing units; for example, a TEKST_VEL_TEKSTA of 0.5
            ' gives a height of 9.
            porubacrt.Height = 18 * TEKST_VEL_TEKSTA
            porubacrt.WidthFactor = TEKST_SIRINA_TEKSTA
            porubacrt.TextString = TEKST
            porubacrt.Layer = "SolvoZa_SIMBOLI"
            Dim blol As ObjectId = BLOCK_BTR.AppendEntity(porubacrt)
            objTransaction.AddNewlyCreatedDBObject(porubacrt, True)
            objTransaction.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Builds a closed quadrilateral outline on layer lajer with colour index BOJA.
    ''' </summary>
    Public Function NAPRAVI_poliliniju(ByVal POINT3D_1 As Point3d, ByVal POINT3D_2 As Point3d, ByVal POINT3D_3 As Point3d, ByVal POINT3D_4 As Point3d, ByVal BOJA As Integer, ByVal INTdraworder As Integer, ByVal lajer As String)
        ukljuci_lejere()

        ' A lightweight polyline stores only X and Y, so each corner's Z is dropped; a corner at
        ' (10, 20, 5) becomes (10, 20).
        Dim POINT2D_1 As New Point2d(POINT3D_1.X, POINT3D_1.Y)
        Dim POINT2D_2 As New Point2d(POINT3D_2.X, POINT3D_2.Y)
        Dim POINT2D_3 As New Point2d(POINT3D_3.X, POINT3D_3.Y)
        Dim POINT2D_4 As New Point2d(POINT3D_4.X, POINT3D_4.Y)


        Dim objDocument As Document = Application.DocumentManager.MdiActiveDocument
        Dim objDatabase As Database = objDocument.Database

        Using objTransaction As Transaction = objDatabase.TransactionManager.StartTransaction

            Dim OBJblocktable As BlockTable = objTransaction.GetObject(objDatabase.BlockTableId, OpenMode.ForRead)
            Dim BLOCK_BTR As BlockTableRecord
            BLOCK_BTR = objTransaction.GetObject(OBJblocktable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim poly_polyline As New Polyline(4)


            poly_polyline.SetDatabaseDefaults(objDatabase)

            poly_polyline.Normal = Vector3d.ZAxis
            ' A bulge of 0 gives straight edges, and the vertices join in argument order, so the
            ' corners must be passed in order around the shape; passing them crosswise gives a
            ' self-crossing bow-tie.
            poly_polyline.AddVertexAt(0, POINT2D_1, 0, -1, -1)
            poly_polyline.AddVertexAt(1, POINT2D_2, 0, -1, -1)
            poly_polyline.AddVertexAt(2, POINT2D_3, 0, -1, -1)
            poly_polyline.AddVertexAt(3, POINT2D_4, 0, -1, -1)
            ' Closing adds the edge from the fourth corner back to the first, so four points
            ' describe the whole outline.
            poly_polyline.Closed = True

            poly_polyline.Layer = lajer
            poly_polyline.ColorIndex = BOJA
            Dim pla As ObjectId = BLOCK_BTR.AppendEntity(poly_polyline)
            objTransaction.AddNewlyCreatedDBObject(poly_polyline, True)

            Dim varObjId As New ObjectIdCollection
            varObjId.Add(pla)

            objTransaction.Commit()
            objTransaction.Dispose()
        End Using
        ' Returns True whenever the transaction completes; a failure raises an exception instead
        ' of returning a value.
        Return True
    End Function


    ''' <summary>
    ''' Builds the same boundary outline as NAPRAVI_poliliniju, fills it with a solid hatch on the
    ''' same layer and colour, then sets the hatch's draw order.
    ''' </summary>
    Public Function NAPRAVI_HATCH(ByVal POINT3D_1 As Point3d, ByVal POINT3D_2 As Point3d, ByVal POINT3D_3 As Point3d, ByVal POINT3D_4 As Point3d, ByVal BOJA As Integer, ByVal INTdraworder As Integer, ByVal lajer As String)
        ukljuci_lejere()
        Dim POINT2D_1 As New Point2d(POINT3D_1.X, POINT3D_1.Y)
        Dim POINT2D_2 As New Point2d(POINT3D_2.X, POINT3D_2.Y)
        Dim POINT2D_3 As New Point2d(POINT3D_3.X, POINT3D_3.Y)
        Dim POINT2D_4 As New Point2d(POINT3D_4.X, POINT3D_4.Y)

        Dim objDocument As Document = Application.DocumentManager.MdiActiveDocument
        Dim objDatabase As Database = objDocument.Database

        Dim objTransaction As Transaction = objDatabase.TransactionManager.StartTransaction
        Try
            Dim OBJblocktable As BlockTable = objTransaction.GetObject(objDatabase.BlockTableId, OpenMode.ForRead)
            Dim BLOCK_BTR As BlockTableRecord
            BLOCK_BTR = objTransaction.GetObject(OBJblocktable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim poly_polyline As New Polyline(4)
            poly_polyline.SetDatabaseDefaults(objDatabase)
            poly_polyline.Normal = Vector3d.ZAxis
            poly_polyline.AddVertexAt(0, POINT2D_1, 0, -1, -1)
            poly_polyline.AddVertexAt(1, POINT2D_2, 0, -1, -1)
            poly_polyline.AddVertexAt(2, POINT2D_3, 0, -1, -1)
            poly_polyline.AddVertexAt(3, POINT2D_4, 0, -1, -1)
            poly_polyline.Closed = True
            poly_polyline.Layer = lajer
            poly_polyline.ColorIndex = BOJA
            ' The boundary must be in the database and have an ObjectId before AppendLoop, because
            ' the hatch loop is given by object id.
            Dim pla As ObjectId = BLOCK_BTR.AppendEntity(poly_polyline)
            objTransaction.AddNewlyCreatedDBObject(poly_polyline, True)

            Dim varObjIdFORerase As New ObjectIdCollection
            varObjIdFORerase.Add(pla)


            Dim HatchID As New Hatch
            HatchID.SetDatabaseDefaults(objDatabase)

            Dim objHatchNormal As New Vector3d(0.0, 0.0, 1.0)
            HatchID.Normal = objHatchNormal '3d objekat
            HatchID.Elevation = 0.0
            HatchID.PatternScale = 2
            HatchID.SetHatchPattern(HatchPatternType.PreDefined, "Solid") ' vrsta hatha

            HatchID.Layer = lajer
            HatchID.ColorIndex = BOJA

            ' The hatch is added to the database before it is made associative and given its loop,
            ' since an associative link needs a hatch that already lives in the drawing.
            BLOCK_BTR.AppendEntity(HatchID)
            objTransaction.AddNewlyCreatedDBObject(HatchID, True)

            HatchID.Associative = True

            HatchID.AppendLoop(HatchLoopTypes.[Default], varObjIdFORerase)

            ' EvaluateHatch computes the fill from the loop; only after this call does the hatch
            ' have fill geometry to display.
            HatchID.EvaluateHatch(True)



            Dim draworderTABLE As DrawOrderTable
            Dim draworderID_COLLECTION_bottom As New ObjectIdCollection

            draworderTABLE = objTransaction.GetObject(BLOCK_BTR.DrawOrderTableId, OpenMode.ForWrite)
            draworderID_COLLECTION_bottom.Add(HatchID.ObjectId)
            ' A value of 1 puts the hatch above everything else in model space; any other value,
            ' including 0, sends it below, under its own boundary and other entities.
            If INTdraworder = 1 Then
                draworderTABLE.MoveToTop(draworderID_COLLECTION_bottom)
            Else
                draworderTABLE.MoveToBottom(draworderID_COLLECTION_bottom)
            End If

            objTransaction.Commit()
            objTransaction.Dispose()
        Finally
            ' The Finally block disposes the transaction even when an exception is thrown; a
            ' transaction disposed without Commit is aborted, so a failure leaves neither the
            ' boundary nor the hatch in the drawing.
            If Not (objTransaction Is Nothing) Then
                Dim d As System.IDisposable = objTransaction
                d.Dispose()
            End If
        End Try

        Return True


    End Function



End Module
