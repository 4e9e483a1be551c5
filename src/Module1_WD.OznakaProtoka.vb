' Draws a flow label for a pipe calculation as a block: a 240 by 80 frame of four magenta lines
' holding two text lines. One line carries oznaka and the pipe profile, the other J.O. and q in
' l/s. crtaj_oznaku_protoka2 builds or reuses the block definition and inserts a reference at the
' shared point pt_proracun, rotated by crt_ident_rotacija. It then passes the reference to
' XDATA_upisi_u_objekt_PRORACUN, which stores the calculation values as "WDproracun" xdata, and
' finally moves pt_proracun on so that successive labels do not overlap.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Module Module1_WD

    ''' <summary>
    ''' Parameters without a type are Object, so numbers passed in are converted when they reach the
    ''' String parameters of the xdata writer. The return value is always 0.
    ''' </summary>
    Public Function crtaj_oznaku_protoka2(ByVal Protok, ByVal Profil_cijevi, ByVal podatak2_ukupno, ByVal podatak10_ukupno, ByVal JO_ukupno, oznaka, brzina, profil_bez_d)
        ' crt_ident_oznaka acts as a module-wide switch. When it is zero, nothing is drawn and
        ' pt_proracun stays where it is.
        If crt_ident_oznaka = 0 Then Exit Function
        kreiraj_lejer("SolvoZa_PRORACUN", 7)
        Dim RT As String = "lijeva"
        Dim dUgaoAB_VCS As Double = 0.0
        Dim db_proracun As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim doc_proracun As Document = Application.DocumentManager.MdiActiveDocument
        Dim Db_proracun_SP As Database = doc_proracun.Database
        ' The block name joins Timedate() with oznaka. For oznaka "A1" the definition is named
        ' "OZN_PR_" & Timedate() & "A1", so a new definition is made unless an identical name
        ' already exists.
        Dim sOZNAKA As String = Timedate() & oznaka
        Dim tocka As Point3d = New Point3d(0, 0, 0)

        Using docLock As DocumentLock = doc_proracun.LockDocument()
            Using tr_proracun As Transaction = Db_proracun_SP.TransactionManager.StartTransaction()

                Dim bt_proracun As BlockTable
                bt_proracun = tr_proracun.GetObject(Db_proracun_SP.BlockTableId, OpenMode.ForRead)

                ' The definition is built only when its name is missing. Otherwise the Else branch
                ' inserts another reference to the existing one.
                If Not bt_proracun.Has("OZN_PR_" & sOZNAKA) Then


                    ' The block table is opened for read above and upgraded to write only here,
                    ' when a new record must be added.
                    bt_proracun.UpgradeOpen()
                    Dim btr As BlockTableRecord = New BlockTableRecord()

                    btr.Name = "OZN_PR_" & sOZNAKA

                    RT = "lijeva"
                    ' RT picks the side the frame and text extend toward: "lijeva" builds along
                    ' kut0, "desna" mirrors everything along kut180. The choice depends only on
                    ' dUgaoAB_VCS compared against the kut angle bounds.
                    If dUgaoAB_VCS >= kut0 And dUgaoAB_VCS <= kut90 Then
                        RT = "lijeva"
                    End If
                    If dUgaoAB_VCS > kut90 And dUgaoAB_VCS <= kut180 Then
                        RT = "desna"
                        Dim Rotacija_krug = kut180
                    End If
                    If dUgaoAB_VCS > kut180 And dUgaoAB_VCS <= kut270 Then
                        RT = "desna"
                        Dim Rotacija_krug = kut180
                    End If
                    If dUgaoAB_VCS > kut270 And dUgaoAB_VCS < kut270 + kut90 Then
                        RT = "lijeva"
                    End If

                    Dim acDBText As DBText = New DBText()

                    acDBText.SetDatabaseDefaults(db_proracun)

                    ' Left-aligned text grows away from the frame's origin edge on the "lijeva"
                    ' side. Right-aligned text does the same on the mirrored side.
                    If RT = "lijeva" Then
                        acDBText.HorizontalMode = TextHorizontalMode.TextLeft
                        acDBText.VerticalMode = TextVerticalMode.TextBottom
                    Else
                        acDBText.HorizontalMode = TextHorizontalMode.TextRight
                        acDBText.VerticalMode = TextVerticalMode.TextBottom
                    End If

                    ' The first text sits 3 units along kut90 and 10 units in from the origin
                    ' edge. With height 18 and bottom alignment it spans roughly 3 to 21, inside
                    ' the frame's 40-unit half height.
                    Dim tocka_text_proracun As Point3d = PolarPoint(tocka, kut90, 3)
                    tocka_text_proracun = PolarPoint(tocka_text_proracun, kut0, 10)
                    If RT = "desna" Then
                        tocka_text_proracun = PolarPoint(tocka, kut90, 3)
                        tocka_text_proracun = PolarPoint(tocka_text_proracun, kut180, 10)
                    End If

                    acDBText.Position = tocka_text_proracun
                    ' Non-default alignment modes position the text by AlignmentPoint, so it is
                    ' set to the same point as Position.
                    acDBText.AlignmentPoint = tocka_text_proracun
                    acDBText.Rotation = 0
                    acDBText.Height = 18
                    acDBText.WidthFactor = 0.7
                    acDBText.TextString = oznaka & " " & Profil_cijevi
                    acDBText.Layer = "SolvoZa_PRORACUN"
                    btr.AppendEntity(acDBText)

                    Dim acDBText2 As DBText = New DBText()

                    acDBText2.SetDatabaseDefaults(db_proracun)

                    If RT = "lijeva" Then
                        acDBText2.HorizontalMode = TextHorizontalMode.TextLeft
                        acDBText2.VerticalMode = TextVerticalMode.TextTop
                    Else
                        acDBText2.HorizontalMode = TextHorizontalMode.TextRight
                        acDBText2.VerticalMode = TextVerticalMode.TextTop
                    End If


                    ' The second text is top-aligned 8 units along kut270. With height 18 it
                    ' reaches about 26 units below the axis, still inside the frame.
                    Dim tocka_text_proracun2 As Point3d = PolarPoint(tocka, kut270, 8)
                    tocka_text_proracun2 = PolarPoint(tocka_text_proracun2, kut0, 10)
                    If RT = "desna" Then
                        tocka_text_proracun2 = PolarPoint(tocka, kut270, 8)
                        tocka_text_proracun2 = PolarPoint(tocka_text_proracun2, kut180, 10)
                    End If

                    acDBText2.Position = tocka_text_proracun2
                    acDBText2.AlignmentPoint = tocka_text_proracun2
                    acDBText2.Rotation = 0
                    acDBText2.Height = 18
                    acDBText2.WidthFactor = 0.7
                    ' Protok is Object, so ToString gives its default text form. For Protok 1.25
                    ' and JO_ukupno 12 the line reads "J.O.= 12, q=1.25 l/s".
                    acDBText2.TextString = "J.O.= " & JO_ukupno & ", q=" & Protok.ToString & " l/s"
                    acDBText2.Layer = "SolvoZa_PRORACUN"
                    btr.AppendEntity(acDBText2)

                    ' The frame corners: tocka_1 and tocka_2 lie 40 units either side of the
                    ' origin, and tocka_3 and tocka_4 are 240 units further along kut0, or kut180
                    ' for "desna".
                    Dim tocka_1 As Point3d = PolarPoint(tocka, kut90, 40)
                    Dim tocka_2 As Point3d = PolarPoint(tocka, kut270, 40)
                    Dim tocka_3 As Point3d = PolarPoint(tocka_1, kut0, 240)
                    Dim tocka_4 As Point3d = PolarPoint(tocka_2, kut0, 240)
                    If RT = "desna" Then
                        tocka_1 = PolarPoint(tocka, kut90, 40)
                        tocka_2 = PolarPoint(tocka, kut270, 40)
                        tocka_3 = PolarPoint(tocka_1, kut180, 240)
                        tocka_4 = PolarPoint(tocka_2, kut180, 240)
                    End If

                    ' The first line is the 80-unit edge through the block origin. The next two
                    ' are the 240-unit long sides, and the last closes the far edge.
                    Dim acline_oznaka1 As Line = New Line(tocka_1, tocka_2)
                    acline_oznaka1.SetDatabaseDefaults(db_proracun)
                    acline_oznaka1.Visible = True
                    acline_oznaka1.Layer = "SolvoZa_PRORACUN"
                    acline_oznaka1.ColorIndex = 6
                    btr.AppendEntity(acline_oznaka1)

                    Dim acline_oznaka2 As Line = New Line(tocka_1, tocka_3)
                    acline_oznaka2.SetDatabaseDefaults(db_proracun)
                    acline_oznaka2.Visible = True
                    acline_oznaka2.Layer = "SolvoZa_PRORACUN"
                    acline_oznaka2.ColorIndex = 6
                    btr.AppendEntity(acline_oznaka2)

                    Dim acline_oznaka3 As Line = New Line(tocka_2, tocka_4)
                    acline_oznaka3.SetDatabaseDefaults(db_proracun)
                    acline_oznaka3.Visible = True
                    acline_oznaka3.Layer = "SolvoZa_PRORACUN"
                    acline_oznaka3.ColorIndex = 6
                    btr.AppendEntity(acline_oznaka3)

                    Dim acline_oznaka4 As Line = New Line(tocka_4, tocka_3)
                    acline_oznaka4.SetDatabaseDefaults(db_proracun)
                    acline_oznaka4.Visible = True
                    acline_oznaka4.Layer = "SolvoZa_PRORACUN"
                    acline_oznaka4.ColorIndex = 6
                    btr.AppendEntity(acline_oznaka4)

                    ' The definition must be added to the block table and to the transaction
                    ' before its name can be looked up and referenced.
                    btr.Explodable = True
                    bt_proracun.Add(btr)
                    tr_proracun.AddNewlyCreatedDBObject(btr, True)
                    Dim btrId As ObjectId

                    ' The ObjectId is read back by name from the table, which now contains the
                    ' record just added.
                    btrId = bt_proracun(btr.Name)

                    ' The reference is created at tocka, but its Position is overwritten below, so
                    ' it is actually placed at pt_proracun.
                    Dim br As BlockReference = New BlockReference(tocka, btrId)

                    ' crt_ident is reset to zero on both branches whenever a label is inserted.
                    crt_ident = 0

                    br.Rotation = crt_ident_rotacija
                    br.Position = New Point3d(pt_proracun.X, pt_proracun.Y, 0.0)
                    ' SetDatabaseDefaults runs before the Layer assignment, so the reference ends
                    ' up on "SolvoZa_PRORACUN" rather than on the current layer.
                    br.SetDatabaseDefaults(Db_proracun_SP)
                    br.Layer = "SolvoZa_PRORACUN"

                    Dim acBlkTblRec As BlockTableRecord
                    ' Model space is opened for write within the same transaction that created the
                    ' definition, so the new reference is committed together with it.
                    acBlkTblRec = tr_proracun.GetObject(bt_proracun(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBlkTblRec.Origin = tocka
                    acBlkTblRec.AppendEntity(br)
                    tr_proracun.AddNewlyCreatedDBObject(br, True)
                    ' AppendEntity and AddNewlyCreatedDBObject must come first, so that br has an
                    ' ObjectId and is held by the transaction when the xdata writer opens it for
                    ' write. The writer gets sixteen values: the app name, seven calculation
                    ' values, and eight "0" fillers.
                    XDATA_upisi_u_objekt_PRORACUN(br.ObjectId, "WDproracun", Protok, Profil_cijevi, podatak2_ukupno, podatak10_ukupno, JO_ukupno, brzina, profil_bez_d, "0", "0", "0", "0", "0", "0", "0", "0")
                    ' Commit happens only after the xdata writer returns. The reference, its
                    ' definition and the xdata therefore become permanent together.
                    tr_proracun.Commit()
                    tr_proracun.Dispose()
                Else

                    ' This path reuses the stored definition unchanged. Its texts keep the values
                    ' from when it was first built, while the xdata written below carries the
                    ' current arguments.
                    Dim blName As String = "OZN_PR_" & sOZNAKA
                    Dim BlkId As ObjectId = bt_proracun.Item(blName)
                    Dim br As BlockReference = New BlockReference(tocka, BlkId)

                    crt_ident = 0
                    br.Rotation = crt_ident_rotacija
                    br.Position = New Point3d(pt_proracun.X, pt_proracun.Y, 0.0)
                    br.SetDatabaseDefaults(Db_proracun_SP)
                    br.Layer = "SolvoZa_PRORACUN"
                    Dim acBlkTblRec_temp As BlockTableRecord
                    acBlkTblRec_temp = tr_proracun.GetObject(bt_proracun(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    acBlkTblRec_temp.AppendEntity(br)
                    tr_proracun.AddNewlyCreatedDBObject(br, True)
                    ' The same sixteen values are written here as on the creating branch, so both
                    ' paths produce references with identical xdata layout.
                    XDATA_upisi_u_objekt_PRORACUN(br.ObjectId, "WDproracun", Protok, Profil_cijevi, podatak2_ukupno, podatak10_ukupno, JO_ukupno, brzina, profil_bez_d, "0", "0", "0", "0", "0", "0", "0", "0")
                    tr_proracun.Commit()
                    tr_proracun.Dispose()
                End If

            End Using
        End Using

        ' Each label advances the insertion point 250 units along its rotation, 10 more than the
        ' frame's 240-unit length. This leaves a gap before the next label.
        pt_proracun = PolarPoint(pt_proracun, crt_ident_rotacija, 250)
        Return 0


    End Function
    ''' <summary>
    ''' Attaches one xdata record to the given object. podatak0 is the registered application name
    ''' and podatak1 to podatak15 are stored as strings. It runs in its own transaction, nested
    ''' inside the caller's when called from crtaj_oznaku_protoka2. It returns True.
    ''' </summary>
    Public Function XDATA_upisi_u_objekt_PRORACUN(ByVal ID_objekta As ObjectId, ByVal podatak0 As String, ByVal podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String, ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String, ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String, ByVal podatak10 As String, ByVal podatak11 As String, ByVal podatak12 As String, ByVal podatak13 As String, ByVal podatak14 As String, ByVal podatak15 As String) As Object
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using docLock As DocumentLock = doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable
                bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                ' Find the name in the registered applications.
                ' Add it if it can't be found.

                Dim acDbObj As DBObject
                ' The object must already have a valid ObjectId. The caller therefore appends it
                ' to model space before calling this.
                acDbObj = tr.GetObject(ID_objekta, OpenMode.ForWrite)
                Dim regAppTable As RegAppTable
                regAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)


                ' AutoCAD rejects xdata whose application name is not registered. The name is
                ' therefore added to the RegAppTable on first use and reused on later calls.
                If regAppTable.Has(podatak0) = False Then
                    regAppTable.UpgradeOpen()
                    Dim regAppTableRecord As RegAppTableRecord
                    regAppTableRecord = New RegAppTableRecord
                    regAppTableRecord.Name = podatak0
                    regAppTable.Add(regAppTableRecord)
                    tr.AddNewlyCreatedDBObject(regAppTableRecord, True)
                End If

                ' Now add the X-data to the entity
                Dim rb As ResultBuffer
                ' The array holds sixteen elements, indexes 0 to 15: one application-name entry
                ' followed by fifteen string entries.
                Dim aryXData(15) As TypedValue

                ' The 1001 group must come first, since it opens the xdata section for podatak0.
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataRegAppName, Integer), podatak0), 0)
                ' Every remaining value is stored as a 1000 ASCII string, whatever its original
                ' type.
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak1), 1)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak2), 2)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak3), 3)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak4), 4)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak5), 5)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak6), 6)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak7), 7)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak8), 8)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak9), 9)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak10), 10)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak11), 11)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak12), 12)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak13), 13)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak14), 14)
                aryXData.SetValue(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), podatak15), 15)


                rb = New ResultBuffer(aryXData)
                ' Setting XData with this application name replaces any xdata the object already
                ' had under that name. Calling again therefore overwrites rather than appends.
                acDbObj.XData = rb
                tr.Commit()
                regAppTable.Dispose()
                rb.Dispose()
                tr.Dispose()
            End Using
        End Using
        Return True
    End Function


End Module
