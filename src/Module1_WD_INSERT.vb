' Labels a picked sanitary fixture block with its height and diameter. The user picks a block
' reference, and its SolvoZa xdata is read by position into an identifier, an object type and
' thirteen dimension strings, whose decimal separator is then matched to the current culture. For
' the thirteen recognised types, a label such as HV%%C50+110 is built and shown in a temporary
' one-text block that the user drags with an Insert_Block2 jig. The label is then written through
' ispis_teksta_VISINE at the module-level tocka_ubacaja. The rotation is the palette angle folded
' into a quarter turn, plus FLIP_JIG_IB_ROTACIJA multiples of kut90, and only the outer
' transaction is ever committed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module Module1_WD_INSERT
    ''' <summary>
    ''' Insertion point handed to ispis_teksta_VISINE for the final label. This module reads it but
    ''' never assigns it, so it keeps whatever value it held before the command ran.
    ''' </summary>
    Public tocka_ubacaja As Autodesk.AutoCAD.Geometry.Point3d
    ''' <summary>
    ''' Whole-number count of kut90 steps added to the label rotation, both for the drag preview and
    ''' for the final text.
    ''' </summary>
    Public FLIP_JIG_IB_ROTACIJA As Integer
    ''' <summary>
    ''' Flag shared at module level and read right after the drag. The preview reference is appended
    ''' to model space only when it reads 1, and this method itself only ever assigns it 0.
    ''' </summary>
    Public crt_ident As Integer
    ''' <summary>
    ''' ObjectId of the most recently picked block reference, which stays in this field after the
    ''' method returns.
    ''' </summary>
    Public OBJECT_ID_V_SAN As ObjectId
#Region "oznaka_VISINE"
    ''' <summary>
    ''' The user picks a fixture block, and its SolvoZa xdata gives the object type and dimensions. A
    ''' height and diameter label is built, dragged into place as a one-text block, and the same
    ''' text is then written at tocka_ubacaja.
    ''' </summary>
    Public Sub oznaka_VISINE()
        ' Position of the current TypedValue in the xdata buffer. It starts at the Integer default
        ' of 0, so item 0, the application name that GetXDataForApplication puts first, matches no
        ' branch and is skipped.
        Dim pr6 As Integer
        Dim sgv_formula_V As Double
        ' Every xdata field defaults to "0", so an item missing from a short buffer is read as
        ' zero rather than Nothing.
        Dim sgv_ident_V As String = "0"
        Dim sgh12_tip_objekta_V As String = "0"
        Dim sbx_A1_V As String = "0"
        Dim sbx_A2_V As String = "0"
        Dim sbx_A3_V As String = "0"
        Dim sbx_A4_V As String = "0"
        Dim sbx_A5_V As String = "0"
        Dim sbx_A6_V As String = "0"
        Dim sbx_A7_V As String = "0"
        Dim sbx_A8_V As String = "0"
        Dim sbx_A9_V As String = "0"
        Dim sbx_A10_V As String = "0"
        Dim sbx_A11_V As String = "0"
        Dim sbx_A12_V As String = "0"
        Dim sbx_A13_V As String = "0"
        ' Final rotation in radians: the folded palette angle plus the flip steps.
        Dim temp_kut_ekstra As Double

        ' Palette angle in degrees, folded into the range 0 to below 90 before it is used.
        Dim KUT As Double

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database
        acCurDb = acDoc.Database
        ' The leading line feed starts the prompt on a fresh command-line row.
        Dim PromptEntityOptions1 As Autodesk.AutoCAD.EditorInput.PromptEntityOptions = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("" & vbLf & "Oznacite objekat :")
        Dim acEd As Editor = acDoc.Editor
        PromptEntityOptions1.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)

        ' Passing True allows only exact BlockReference objects, so classes derived from it are
        ' rejected at the prompt.
        PromptEntityOptions1.AddAllowedClass(GetType(BlockReference), True)
        ' Declared As Object, so status, objectid and getobject below are resolved late, at run
        ' time.
        Dim PromptEntityResult1 As Object = acEd.GetEntity(PromptEntityOptions1)

        Select Case PromptEntityResult1.status
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.OK
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                    ' ObjectId.GetObject opens the entity in the top transaction, which is acTrans
                    ' here. It is opened for write even though the method only reads it.
                    Dim ent4 As Autodesk.AutoCAD.DatabaseServices.Entity = PromptEntityResult1.objectid.getobject(OpenMode.ForWrite)
                    If TypeOf (ent4) Is BlockReference Then
                        OBJECT_ID_V_SAN = ent4.ObjectId
                        Dim acRegAppTbl As RegAppTable
                        acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                        ' The SolvoZa application is registered if it is missing, because xdata
                        ' tagged "SolvoZa" can only exist once the name is in the RegApp table.
                        If acRegAppTbl.Has("SolvoZa") = False Then
                            ' The table was opened for read, so it must be upgraded before a
                            ' record can be added.
                            acRegAppTbl.UpgradeOpen()
                            Dim acRegAppTblRec As New RegAppTableRecord
                            acRegAppTblRec.Name = "SolvoZa"
                            acRegAppTbl.Add(acRegAppTblRec)
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                        End If
                        ' A block without SolvoZa xdata is not a SolvoZa fixture. The command ends
                        ' here without committing, so nothing in the drawing changes.
                        Dim rb As ResultBuffer = ent4.GetXDataForApplication("SolvoZa")
                        If rb Is Nothing = True Then
                            acRegAppTbl.Dispose()
                            acTrans.Dispose()
                            Return
                        End If
                        ' The mapping is positional: item 1 is the identifier, item 2 the object
                        ' type, and items 3 to 15 fill A1 to A13. Items past 15 are counted but
                        ' ignored, and every value is turned into text whatever its DXF code.
                        Dim rbiter As ResultBufferEnumerator = rb.GetEnumerator()
                        While rbiter.MoveNext
                            Dim tval As TypedValue = rbiter.Current
                            If pr6 = 1 Then
                                sgv_ident_V = tval.Value.ToString
                            End If
                            If pr6 = 2 Then
                                sgh12_tip_objekta_V = tval.Value.ToString
                            End If
                            If pr6 = 3 Then
                                sbx_A1_V = tval.Value.ToString
                            End If
                            If pr6 = 4 Then
                                sbx_A2_V = tval.Value.ToString
                            End If
                            If pr6 = 5 Then
                                sbx_A3_V = tval.Value.ToString
                            End If
                            If pr6 = 6 Then
                                sbx_A4_V = tval.Value.ToString
                            End If
                            If pr6 = 7 Then
                                sbx_A5_V = tval.Value.ToString
                            End If
                            If pr6 = 8 Then
                                sbx_A6_V = tval.Value.ToString
                            End If
                            If pr6 = 9 Then
                                sbx_A7_V = tval.Value.ToString
                            End If
                            If pr6 = 10 Then
                                sbx_A8_V = tval.Value.ToString
                            End If
                            If pr6 = 11 Then
                                sbx_A9_V = tval.Value.ToString
                            End If
                            If pr6 = 12 Then
                                sbx_A10_V = tval.Value.ToString
                            End If
                            If pr6 = 13 Then
                                sbx_A11_V = tval.Value.ToString
                            End If
                            If pr6 = 14 Then
                                sbx_A12_V = tval.Value.ToString
                            End If
                            If pr6 = 15 Then
                                sbx_A13_V = tval.Value.ToString
                            End If
                            pr6 = pr6 + 1
                        End While
                        ' The fixed value 0.6 serves as a probe: its culture-dependent ToString
                        ' gives "0.6" or "0,6", and the second character shows the current decimal
                        ' separator. For example, under a dot culture a stored "1,5" becomes
                        ' "1.5".
                        sgv_formula_V = 0.6
                        If Mid(sgv_formula_V.ToString, 2, 1) = "." Then
                            sgv_ident_V = sgv_ident_V.Replace(",", ".")
                            sgh12_tip_objekta_V = sgh12_tip_objekta_V.Replace(",", ".")
                            sbx_A1_V = sbx_A1_V.Replace(",", ".")
                            sbx_A2_V = sbx_A2_V.Replace(",", ".")
                            sbx_A3_V = sbx_A3_V.Replace(",", ".")
                            sbx_A4_V = sbx_A4_V.Replace(",", ".")
                            sbx_A5_V = sbx_A5_V.Replace(",", ".")
                            sbx_A6_V = sbx_A6_V.Replace(",", ".")
                            sbx_A7_V = sbx_A7_V.Replace(",", ".")
                            sbx_A8_V = sbx_A8_V.Replace(",", ".")
                            sbx_A9_V = sbx_A9_V.Replace(",", ".")
                            sbx_A10_V = sbx_A10_V.Replace(",", ".")
                            sbx_A11_V = sbx_A11_V.Replace(",", ".")
                            sbx_A12_V = sbx_A12_V.Replace(",", ".")
                            sbx_A13_V = sbx_A13_V.Replace(",", ".")
                        End If

                        ' Under a comma-decimal culture the opposite swap runs, so "1.5" becomes
                        ' "1,5". Since only one separator is possible for the probe, at most one
                        ' of these two blocks runs.
                        If Mid(sgv_formula_V.ToString, 2, 1) = "," Then
                            sgv_ident_V = sgv_ident_V.Replace(".", ",")
                            sgh12_tip_objekta_V = sgh12_tip_objekta_V.Replace(".", ",")
                            sbx_A1_V = sbx_A1_V.Replace(".", ",")
                            sbx_A2_V = sbx_A2_V.Replace(".", ",")
                            sbx_A3_V = sbx_A3_V.Replace(".", ",")
                            sbx_A4_V = sbx_A4_V.Replace(".", ",")
                            sbx_A5_V = sbx_A5_V.Replace(".", ",")
                            sbx_A6_V = sbx_A6_V.Replace(".", ",")
                            sbx_A7_V = sbx_A7_V.Replace(".", ",")
                            sbx_A8_V = sbx_A8_V.Replace(".", ",")
                            sbx_A9_V = sbx_A9_V.Replace(".", ",")
                            sbx_A10_V = sbx_A10_V.Replace(".", ",")
                            sbx_A11_V = sbx_A11_V.Replace(".", ",")
                            sbx_A12_V = sbx_A12_V.Replace(".", ",")
                            sbx_A13_V = sbx_A13_V.Replace(".", ",")
                        End If
                        ' Only these thirteen type names get a label. Any other type, including
                        ' the default "0" left when the buffer is too short, falls to the Else
                        ' branch, which returns without committing.
                        If sgh12_tip_objekta_V = "WC" Or sgh12_tip_objekta_V = "PISOAR" Or sgh12_tip_objekta_V = "BIDE" _
                        Or sgh12_tip_objekta_V = "TUS" Or sgh12_tip_objekta_V = "KADA" Or sgh12_tip_objekta_V = "JAKUZZI" _
                        Or sgh12_tip_objekta_V = "UMIVAONIK" Or sgh12_tip_objekta_V = "VES_MASINA" Or sgh12_tip_objekta_V = "SUD_MASINA" _
                        Or sgh12_tip_objekta_V = "SUDOPER" Or sgh12_tip_objekta_V = "TROCADERO" Or sgh12_tip_objekta_V = "HOLENDER" _
                        Or sgh12_tip_objekta_V = "BOJLER" _
                         Then
                            ' The Timedate text becomes the suffix of the WDVIS block name. If a
                            ' block with that name is already in the table, its definition is
                            ' reused further down.
                            Dim sss As String = Module1_WD.Timedate()

                            ' Label origin for both the text inside the block and the reference
                            ' that is dragged.
                            Dim temp_point1 As New Point3d(0, 0, 0)
                            ' These defaults are replaced in every branch below, because each of
                            ' the thirteen accepted types sets the prefix and both dimensions.
                            Dim tekst_sgv As String = "THV"
                            ' %%C is the AutoCAD text control code that displays as the diameter
                            ' symbol.
                            Dim znak_promjer As String = "%%C"
                            Dim dim_1 As String = "15"
                            Dim dim_2 As String = "56"
                            ' In every branch dim_1 comes from A2 and dim_2 from A1. For example,
                            ' a WC with A1 = "110" and A2 = "50" gives HV%%C50+110, displayed as
                            ' HVØ50+110.
                            If sgh12_tip_objekta_V = "WC" Then
                                tekst_sgv = "HV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "PISOAR" Then
                                tekst_sgv = "HV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "BIDE" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            ' TUS is the only type whose second dimension gets a suffix, so A1 =
                            ' "60" and A2 = "20" give THV%%C20+60/220.
                            If sgh12_tip_objekta_V = "TUS" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V & "/220"
                            End If
                            If sgh12_tip_objekta_V = "KADA" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "JAKUZZI" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "UMIVAONIK" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "VES_MASINA" Then
                                tekst_sgv = "HV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "SUD_MASINA" Then
                                tekst_sgv = "HV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "SUDOPER" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "TROCADERO" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "HOLENDER" Then
                                tekst_sgv = "HV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If
                            If sgh12_tip_objekta_V = "BOJLER" Then
                                tekst_sgv = "THV"
                                znak_promjer = "%%C"
                                dim_1 = sbx_A2_V
                                dim_2 = sbx_A1_V
                            End If

                            ' This string is assigned only when a new definition is built. It is
                            ' assigned again after the Using block so the final text never depends
                            ' on which branch ran.
                            Dim string1 As String
                            ' This flag is module-level, so it is reset before each drag. The
                            ' reference is only added to model space when crt_ident reads 1 after
                            ' Drag returns. acTrans2 is never committed: the block is only the drag
                            ' preview, and the label is the text ispis_teksta_VISINE writes below.
                            crt_ident = 0

                            Using acTrans2 As Transaction = acCurDb.TransactionManager.StartTransaction
                                Dim myBlckTbl As BlockTable
                                ' The table is opened for read and upgraded only when a new
                                ' definition has to be added.
                                myBlckTbl = acTrans2.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                                ' Add block definition
                                If Not myBlckTbl.Has("WDVIS" & sss) Then
                                    ' This whole definition is created inside acTrans2 and is
                                    ' discarded with it, together with the preview reference.
                                    myBlckTbl.UpgradeOpen()
                                    ' Step 3: Create a BlockTableRecord to represent a block definition 
                                    Dim myBlck As New BlockTableRecord With {
                                        .Name = "WDVIS" & sss
                                    }

                                    ' Step 4: Create a simple DBText object and set its properties 
                                    Dim myText As New DBText
                                    ' SetDatabaseDefaults comes first so that the explicit Layer
                                    ' set on the text afterwards is not overwritten.
                                    myText.SetDatabaseDefaults(acCurDb)
                                    myText.HorizontalMode = TextHorizontalMode.TextCenter
                                    myText.VerticalMode = TextVerticalMode.TextVerticalMid
                                    ' With center and middle justification, AlignmentPoint places
                                    ' the text, so the label is centred on the block origin and
                                    ' therefore under the drag cursor.
                                    myText.AlignmentPoint = temp_point1
                                    myText.Rotation = 0
                                    ' The text height scales with the palette text-size factor;
                                    ' for example, a factor of 2 gives a height of 36.
                                    myText.Height = 18 * Module1_WD.TEKST_VEL_TEKSTA
                                    myText.WidthFactor = Module1_WD.TEKST_SIRINA_TEKSTA
                                    string1 = tekst_sgv & znak_promjer & dim_1 & "+" & dim_2
                                    myText.TextString = string1
                                    myText.Layer = "SolvoZa_SIMBOLI"
                                    ' Step 5: Add the DBText to the BlockTableRecord
                                    myBlck.AppendEntity(myText)
                                    myBlck.Explodable = True
                                    myBlckTbl.Add(myBlck)
                                    acTrans2.AddNewlyCreatedDBObject(myBlck, True)

                                    ' The definition is read back by name to get the ObjectId that
                                    ' the new reference needs.
                                    Dim blockId3 As ObjectId = myBlckTbl(myBlck.Name)
                                    Dim blkRef11 As New BlockReference(temp_point1, blockId3)
                                    crt_ident = 0

                                    ' Folding worked through: 135 becomes 45, 200 becomes 20, 300
                                    ' becomes 30, and 90, 180 and 270 become 0, while values below
                                    ' 90 are unchanged. A value of 360 or more, or a negative one,
                                    ' matches no branch and is kept as it is.
                                    KUT = System.Convert.ToDouble(Module1_WD.mypalleteWD.NumericUpDown1.Value)
                                    If KUT < 90 Then
                                        KUT = KUT
                                    End If
                                    If KUT = 90 Then
                                        KUT = 0
                                    End If
                                    If KUT > 90 And KUT < 180 Then
                                        KUT = KUT - 90
                                    End If
                                    If KUT = 180 Then
                                        KUT = 0
                                    End If
                                    If KUT > 180 And KUT < 270 Then
                                        KUT = KUT - 180
                                    End If
                                    If KUT = 270 Then
                                        KUT = 0
                                    End If
                                    If KUT > 270 And KUT < 360 Then
                                        KUT = KUT - 270
                                    End If

                                    ' Degrees are converted to radians. For example, 135 folds to
                                    ' 45, which gives π/4 plus FLIP_JIG_IB_ROTACIJA times kut90.
                                    temp_kut_ekstra = KUT * System.Math.PI / 180 + FLIP_JIG_IB_ROTACIJA * kut90
                                    blkRef11.Rotation = temp_kut_ekstra
                                    ' Step 4: Instantiate the Insert_Block2 Class
                                    ' Note: A new instance of Insert_Block2 is created for every invocation of this method
                                    Dim blk As New Insert_Block2(blkRef11)

                                    ' Step 5: Initialize the Jigging Process (Dragging) for the Block
                                    acDoc.Editor.Drag(blk)
                                    ' The check reads the shared module flag right after Drag
                                    ' returns. Anything other than 1 leaves the reference out of
                                    ' the database.
                                    If crt_ident = 1 Then
                                        ' When CheckBox7 is checked, the reference is flattened to
                                        ' Z = 0. Otherwise it keeps the dragged elevation
                                        ' unchanged.
                                        If mypalleteWD.CheckBox7.Checked = True Then
                                            blkRef11.Position = New Point3d(blkRef11.Position.X, blkRef11.Position.Y, 0)
                                        Else
                                            blkRef11.Position = New Point3d(blkRef11.Position.X, blkRef11.Position.Y, blkRef11.Position.Z)
                                        End If
                                        ' SetDatabaseDefaults resets the layer to the current one,
                                        ' so Layer must be set after it. Setting a layer name that
                                        ' is not in the layer table fails, so SolvoZa_SIMBOLI has to
                                        ' exist already.
                                        blkRef11.SetDatabaseDefaults(acCurDb)
                                        blkRef11.Layer = "SolvoZa_SIMBOLI"
                                        Dim acBlkTblRec5 As BlockTableRecord
                                        acBlkTblRec5 = acTrans2.GetObject(myBlckTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                        ' This sets the model-space record origin to 0,0,0 inside
                                        ' acTrans2, so the change is rolled back along with the
                                        ' rest.
                                        acBlkTblRec5.Origin = temp_point1
                                        acBlkTblRec5.AppendEntity(blkRef11)
                                        acTrans2.AddNewlyCreatedDBObject(blkRef11, True)

                                        ' Disposing without Commit aborts this nested transaction.
                                        ' The appended reference and the new definition are
                                        ' undone, while acTrans stays open.
                                        acTrans2.Dispose()
                                    Else
                                        ' The reference was never added to the database, so
                                        ' disposing it here is what releases it.
                                        blkRef11.Dispose()
                                    End If
                                Else

                                    '##################ako blok već postoji########################
                                    Dim block_name As String = "WDVIS" & sss

                                    ' This path reuses the stored definition as it is, so the
                                    ' preview shows the text saved in it when it was created. That
                                    ' text is not necessarily the label computed now.
                                    Dim blockId3 As ObjectId = myBlckTbl(block_name)
                                    Dim blkRef11 As New BlockReference(temp_point1, blockId3)
                                    crt_ident = 0

                                    ' The angle folding here is identical to the new-definition
                                    ' path, so the preview rotation matches in both cases.
                                    KUT = System.Convert.ToDouble(Module1_WD.mypalleteWD.NumericUpDown1.Value)
                                    If KUT < 90 Then
                                        KUT = KUT
                                    End If
                                    If KUT = 90 Then
                                        KUT = 0
                                    End If
                                    If KUT > 90 And KUT < 180 Then
                                        KUT = KUT - 90
                                    End If
                                    If KUT = 180 Then
                                        KUT = 0
                                    End If
                                    If KUT > 180 And KUT < 270 Then
                                        KUT = KUT - 180
                                    End If
                                    If KUT = 270 Then
                                        KUT = 0
                                    End If
                                    If KUT > 270 And KUT < 360 Then
                                        KUT = KUT - 270
                                    End If

                                    temp_kut_ekstra = KUT * System.Math.PI / 180 + FLIP_JIG_IB_ROTACIJA * kut90
                                    blkRef11.Rotation = temp_kut_ekstra
                                    ' Step 4: Instantiate the Insert_Block2 Class
                                    ' Note: A new instance of Insert_Block2 is created for every invocation of this method
                                    Dim blk As New Insert_Block2(blkRef11)

                                    ' Step 5: Initialize the Jigging Process (Dragging) for the Block
                                    acDoc.Editor.Drag(blk)
                                    If crt_ident = 1 Then

                                        ' The elevation rule is the same as on the new-definition
                                        ' path.
                                        If mypalleteWD.CheckBox7.Checked = True Then
                                            blkRef11.Position = New Point3d(blkRef11.Position.X, blkRef11.Position.Y, 0)
                                        Else
                                            blkRef11.Position = New Point3d(blkRef11.Position.X, blkRef11.Position.Y, blkRef11.Position.Z)
                                        End If
                                        ' SetDatabaseDefaults resets the layer to the current one,
                                        ' so Layer must be set after it. Setting a layer name that
                                        ' is not in the layer table fails, so SolvoZa_SIMBOLI has to
                                        ' exist already.
                                        blkRef11.SetDatabaseDefaults(acCurDb)
                                        blkRef11.Layer = "SolvoZa_SIMBOLI"

                                        Dim recSpace7 As BlockTableRecord = acTrans2.GetObject(myBlckTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                        recSpace7.AppendEntity(blkRef11)
                                        acTrans2.AddNewlyCreatedDBObject(blkRef11, True)
                                        ' As on the other path, disposing aborts acTrans2, so
                                        ' nothing from the drag stays in the drawing.
                                        acTrans2.Dispose()
                                    Else
                                        ' A cancelled drag leaves the reference outside the
                                        ' database, so it is released here.
                                        blkRef11.Dispose()
                                    End If
                                End If
                            End Using
                            ' The label is rebuilt from the same parts so that it is always
                            ' assigned, including on the reuse path where string1 was never set.
                            string1 = tekst_sgv & znak_promjer & dim_1 & "+" & dim_2
                            ' The palette is read a third time, so a value changed during the drag
                            ' is folded again into the angle used for the final text.
                            KUT = System.Convert.ToDouble(mypalleteWD.NumericUpDown1.Value)
                            If KUT < 90 Then
                                KUT = KUT
                            End If
                            If KUT = 90 Then
                                KUT = 0
                            End If
                            If KUT > 90 And KUT < 180 Then
                                KUT = KUT - 90
                            End If
                            If KUT = 180 Then
                                KUT = 0
                            End If
                            If KUT > 180 And KUT < 270 Then
                                KUT = KUT - 180
                            End If
                            If KUT = 270 Then
                                KUT = 0
                            End If
                            If KUT > 270 And KUT < 360 Then
                                KUT = KUT - 270
                            End If
                            temp_kut_ekstra = KUT * System.Math.PI / 180 + FLIP_JIG_IB_ROTACIJA * kut90
                            ' The final text gets the same string and radian angle as the preview.
                            ' Its position is tocka_ubacaja, not the point where the preview was
                            ' dragged.
                            ispis_teksta_VISINE(tocka_ubacaja, string1, temp_kut_ekstra)
                            acRegAppTbl.Dispose()
                            ' This is the only Commit of the outer transaction. Every early return
                            ' disposes it uncommitted, which also discards a SolvoZa RegApp record
                            ' added above.
                            acTrans.Commit()
                            acTrans.Dispose()
                        Else
                            ' An unrecognised type ends the command after releasing the objects,
                            ' and acTrans is disposed without commit.
                            ent4.Dispose()
                            acRegAppTbl.Dispose()
                            acTrans.Dispose()
                            Return
                        End If
                    End If
                End Using
            ' A cancelled or failed pick ends the method without opening any transaction.
            Case PromptStatus.Cancel
            Case PromptStatus.Error
        End Select
    End Sub
#End Region
End Module
