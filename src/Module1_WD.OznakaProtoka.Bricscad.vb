' Draws a flow label for a pipe section as a block and tags the inserted reference with extended
' data. crtaj_oznaku_protoka2 builds a block definition holding two text lines and a 240 by 80
' frame, inserts a reference at the shared point pt_proracun, and then advances that point so the
' next label lands beside it. It passes the new reference's ObjectId to
' XDATA_upisi_u_objekt_PRORACUN while its own transaction is still open, so the xdata writer's
' transaction runs nested inside it. Both methods lock the active document and work on its
' database.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports Bricscad.ApplicationServices

Partial Friend Module Module1_WD


#Region "XDATA TEXTBOX"

    ''' <summary>
    ''' Parameters are untyped, so values arrive as Object and become strings only by implicit
    ''' conversion when the text is built and when they are passed to the xdata writer. Returns 0
    ''' after drawing, or Nothing when labelling is switched off.
    ''' </summary>
    Public Function crtaj_oznaku_protoka2(ByVal Protok, ByVal Profil_cijevi, ByVal podatak2_ukupno, ByVal podatak10_ukupno, ByVal JO_ukupno, ByVal oznaka, ByVal brzina, ByVal profil_bez_d)
        If crt_ident_oznaka = 0 Then Exit Function 'izlazi ako je vrijednost false-> crtanje oznaka za izvučene cijevi od korisnika je deaktivirano
        ' The texts, the frame lines and the reference all name this layer, so it is requested
        ' before any entity is created.
        kreiraj_lejer("SolvoZa_PRORACUN", 7)
        ' strana picks the reading side. 'lijeva' draws toward kut0 with left alignment, while
        ' 'desna' mirrors everything toward kut180 with right alignment. kut starts from the
        ' shared rotation crt_ident_rotacija.
        Dim strana = "lijeva"
        Dim kut_rotacije As Double = 0
        Dim strana_protoka As Integer = 0
        Dim kut As Double = crt_ident_rotacija

        ' acCurDb and acCurDb1 both come from the active document, so they are the same database.
        ' The first gives defaults to the texts and the frame, and the second to the reference.
        Dim acCurDb As Teigha.DatabaseServices.Database
        Dim acDoc As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        acCurDb = acDoc.Database

        Dim acCurDb1 As Teigha.DatabaseServices.Database
        Dim acDoc1 As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        acCurDb1 = acDoc1.Database


        Dim oznaka_lok As String
        ' The block name is 'OZN_PR_' plus this value, so a definition is built only the first
        ' time a given Timedate() result and oznaka pair appears; otherwise the existing
        ' definition is reused.
        oznaka_lok = Timedate() & oznaka


        Dim pt0_dok As Teigha.Geometry.Point3d
        pt0_dok = New Teigha.Geometry.Point3d(0, 0, 0)


        ' Writing to the database from here needs the document lock; the lock and the transaction
        ' both close at End Using.
        Using acDocLock As DocumentLock = acDoc1.LockDocument()
            Using acTrans As Teigha.DatabaseServices.Transaction = acCurDb1.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb1.BlockTableId, OpenMode.ForRead)

                If acBlkTbl.Has("OZN_PR_" & oznaka_lok) = False Then

                    ' The block table was opened for read, so it has to be upgraded before a
                    ' record can be added.
                    acBlkTbl.UpgradeOpen()

                    Dim acBlkTblRec As New BlockTableRecord

                    acBlkTblRec.Name = "OZN_PR_" & oznaka_lok


                    acBlkTblRec.Explodable = True
                    acBlkTbl.Add(acBlkTblRec)
                    ' The new record must join the transaction so it is committed with it; the
                    ' entities appended below become its contents.
                    acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                    strana = "lijeva"

                    kut_rotacije = kut

                    ' Angles up to kut90 and above kut270 keep 'lijeva' and use kut unchanged.
                    ' From just above kut90 through kut270 the label becomes 'desna' and turns a
                    ' further kut180, so the text is not shown upside down; for example, a kut
                    ' just above kut90 gives rotation kut + kut180. A kut outside these ranges
                    ' matches no test and keeps the values set just above.
                    If kut >= kut0 And kut <= kut90 Then
                        strana = "lijeva"
                        kut_rotacije = kut
                    End If

                    If kut > kut90 And kut <= kut180 Then
                        strana = "desna"
                        kut_rotacije = kut + kut180
                    End If

                    If kut > kut180 And kut <= kut270 Then
                        strana = "desna"
                        kut_rotacije = kut + kut180
                    End If

                    If kut > kut270 And kut < kut270 + kut90 Then
                        strana = "lijeva"
                        kut_rotacije = kut
                    End If

                    Dim objDBText1 As New Teigha.DatabaseServices.DBText
                    objDBText1.SetDatabaseDefaults(acCurDb)



                    ' Bottom alignment makes the upper line rise from its anchor, and the left or
                    ' right mode starts the text at the frame's inner edge on whichever side the
                    ' frame lies.
                    If strana = "lijeva" Then
                        objDBText1.HorizontalMode = Teigha.DatabaseServices.TextHorizontalMode.TextLeft
                        objDBText1.VerticalMode = Teigha.DatabaseServices.TextVerticalMode.TextBottom

                    Else
                        objDBText1.HorizontalMode = Teigha.DatabaseServices.TextHorizontalMode.TextRight
                        objDBText1.VerticalMode = Teigha.DatabaseServices.TextVerticalMode.TextBottom

                    End If


                    Dim pt_ist_vis_lijevo1, pt_ist_vis_desno1, sjeci_vis1, ucrtaj_tocke, ucrtaj_tocke1, ucrtaj_tocke2, ucrtaj_tocke3, ucrtaj_tocke4, ucrtaj_tocke5 As Teigha.Geometry.Point3d

                    ' The anchor sits 3 units toward kut90 and 10 toward kut0 from the block
                    ' origin; for 'desna' the 10 goes toward kut180, which mirrors it.
                    pt_ist_vis_lijevo1 = PolarPoint(pt0_dok, kut90, 3)
                    pt_ist_vis_lijevo1 = PolarPoint(pt_ist_vis_lijevo1, kut0, 10)

                    If strana = "desna" Then

                        pt_ist_vis_lijevo1 = PolarPoint(pt0_dok, kut90, 3)
                        pt_ist_vis_lijevo1 = PolarPoint(pt_ist_vis_lijevo1, kut180, 10)

                    End If

                    ' With a non-default alignment the text is placed by AlignmentPoint, so both
                    ' points get the same anchor.
                    objDBText1.Position = pt_ist_vis_lijevo1
                    objDBText1.AlignmentPoint = pt_ist_vis_lijevo1
                    ' Rotation stays 0 inside the block; the reference's rotation turns the whole
                    ' label.
                    objDBText1.Rotation = 0
                    objDBText1.Height = 18

                    objDBText1.WidthFactor = 0.7
                    objDBText1.TextString = oznaka & " " & Profil_cijevi
                    objDBText1.Layer = "SolvoZa_PRORACUN"

                    acBlkTblRec.AppendEntity(objDBText1)


                    ''donji tekst

                    Dim objDBText2 As New Teigha.DatabaseServices.DBText
                    objDBText2.SetDatabaseDefaults(acCurDb)

                    If strana = "lijeva" Then
                        objDBText2.HorizontalMode = Teigha.DatabaseServices.TextHorizontalMode.TextLeft
                        objDBText2.VerticalMode = Teigha.DatabaseServices.TextVerticalMode.TextTop

                    Else
                        objDBText2.HorizontalMode = Teigha.DatabaseServices.TextHorizontalMode.TextRight
                        objDBText2.VerticalMode = Teigha.DatabaseServices.TextVerticalMode.TextTop
                    End If

                    ' The lower line hangs from a point 8 units toward kut270 with top alignment,
                    ' which leaves 11 units between the two anchors across the origin line.
                    pt_ist_vis_desno1 = PolarPoint(pt0_dok, kut270, 8)
                    pt_ist_vis_desno1 = PolarPoint(pt_ist_vis_desno1, kut0, 10)

                    If strana = "desna" Then

                        pt_ist_vis_desno1 = PolarPoint(pt0_dok, kut270, 8)
                        pt_ist_vis_desno1 = PolarPoint(pt_ist_vis_desno1, kut180, 10)

                    End If


                    objDBText2.Position = pt_ist_vis_desno1
                    objDBText2.AlignmentPoint = pt_ist_vis_desno1
                    objDBText2.Rotation = 0
                    objDBText2.Height = 18

                    objDBText2.WidthFactor = 0.7
                    ' Protok.ToString() is called late-bound, so a Nothing flow value throws here.
                    objDBText2.TextString = "J.O.= " & JO_ukupno & ", q=" & Protok.ToString() & " l/s"

                    objDBText2.Layer = "SolvoZa_PRORACUN"

                    acBlkTblRec.AppendEntity(objDBText2)

                    ' LINIJA
                    ucrtaj_tocke = PolarPoint(pt0_dok, kut90, 40)
                    ' Frame corners lie 40 units each way along the kut90 axis through the origin,
                    ' then 240 units out toward kut0 (kut180 for 'desna'). This gives an 80 by 240
                    ' box whose short side crosses the insertion point.
                    ucrtaj_tocke1 = PolarPoint(pt0_dok, kut270, 40)
                    ucrtaj_tocke2 = PolarPoint(ucrtaj_tocke, kut0, 240)
                    ucrtaj_tocke3 = PolarPoint(ucrtaj_tocke1, kut0, 240)
                    If strana = "desna" Then
                        ucrtaj_tocke = PolarPoint(pt0_dok, kut90, 40)
                        ucrtaj_tocke1 = PolarPoint(pt0_dok, kut270, 40)
                        ucrtaj_tocke2 = PolarPoint(ucrtaj_tocke, kut180, 240)
                        ucrtaj_tocke3 = PolarPoint(ucrtaj_tocke1, kut180, 240)
                    End If


                    Dim acLine As Teigha.DatabaseServices.Line
                    ' The four lines form the near side, the two long sides and the far side of
                    ' the box, all in colour 6.
                    acLine = New Teigha.DatabaseServices.Line(ucrtaj_tocke, ucrtaj_tocke1)
                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.Visible = True
                    acLine.Layer = "SolvoZa_PRORACUN"
                    acLine.ColorIndex = 6

                    acBlkTblRec.AppendEntity(acLine)

                    Dim acLine1 As Teigha.DatabaseServices.Line
                    acLine1 = New Teigha.DatabaseServices.Line(ucrtaj_tocke, ucrtaj_tocke2)
                    acLine1.SetDatabaseDefaults(acCurDb)
                    acLine1.Visible = True
                    acLine1.Layer = "SolvoZa_PRORACUN"
                    acLine1.ColorIndex = 6
                    acBlkTblRec.AppendEntity(acLine1)

                    Dim acLine2 As Teigha.DatabaseServices.Line
                    acLine2 = New Teigha.DatabaseServices.Line(ucrtaj_tocke1, ucrtaj_tocke3)
                    acLine2.SetDatabaseDefaults(acCurDb)
                    acLine2.Visible = True
                    acLine2.Layer = "SolvoZa_PRORACUN"
                    acLine2.ColorIndex = 6
                    acBlkTblRec.AppendEntity(acLine2)

                    Dim acLine3 As Teigha.DatabaseServices.Line
                    acLine3 = New Teigha.DatabaseServices.Line(ucrtaj_tocke3, ucrtaj_tocke2)
                    acLine3.SetDatabaseDefaults(acCurDb)
                    acLine3.Visible = True
                    acLine3.Layer = "SolvoZa_PRORACUN"
                    acLine3.ColorIndex = 6
                    acBlkTblRec.AppendEntity(acLine3)


                    Dim acBlkRefId As ObjectId
                    ' The definition can be looked up by name now because its record was added to
                    ' the table above.
                    acBlkRefId = acBlkTbl(acBlkTblRec.Name)

                    Dim acBlkRef As BlockReference
                    ' The reference is created at the origin and then moved to pt_proracun, so the
                    ' shared point alone decides where the label lands, with Z forced to 0.
                    ' Module1_WD_INSERT.crt_ident is cleared on both paths.
                    acBlkRef = New BlockReference(pt0_dok, acBlkRefId)
                    Module1_WD_INSERT.crt_ident = 0
                    acBlkRef.Rotation = kut_rotacije
                    acBlkRef.Position = New Point3d(pt_proracun.X, pt_proracun.Y, 0)

                    acBlkRef.SetDatabaseDefaults(acCurDb1)
                    acBlkRef.Layer = "SolvoZa_PRORACUN"

                    Dim acBlk As BlockTableRecord
                    ' Model space is opened for write so the reference can be appended.
                    acBlk = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBlk.Origin = pt0_dok
                    acBlk.AppendEntity(acBlkRef)

                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    ' AppendEntity has already given the reference an ObjectId, and the
                    ' transaction now holds it, so the xdata writer can open it for write. The
                    ' eight trailing "0" values keep the record at 16 fields.
                    XDATA_upisi_u_objekt_PRORACUN(acBlkRef.ObjectId, "WDproracun", Protok, Profil_cijevi, podatak2_ukupno, podatak10_ukupno, JO_ukupno, brzina, profil_bez_d, "0", "0", "0", "0", "0", "0", "0", "0")

                    ' Only this outer commit makes the block, the reference and the nested xdata
                    ' write persist; the Dispose after it is repeated by End Using.
                    acTrans.Commit()
                    acTrans.Dispose()

                Else

                    ' On this path no new geometry is drawn, only another reference to the
                    ' existing definition, whose frame side was fixed when that definition was
                    ' built.
                    Dim acBlkRefId As ObjectId
                    Dim oznaka_block As String
                    oznaka_block = "OZN_PR_" & oznaka_lok

                    acBlkRefId = acBlkTbl(oznaka_block)

                    Dim acBlkRef As BlockReference
                    acBlkRef = New BlockReference(pt0_dok, acBlkRefId)
                    Module1_WD_INSERT.crt_ident = 0
                    ' Rotation here is crt_ident_rotacija itself, without the kut180 that the
                    ' other path adds for 'desna'.
                    acBlkRef.Rotation = crt_ident_rotacija
                    acBlkRef.Position = New Point3d(pt_proracun.X, pt_proracun.Y, 0)

                    acBlkRef.SetDatabaseDefaults(acCurDb1)
                    acBlkRef.Layer = "SolvoZa_PRORACUN"

                    Dim acBlk As BlockTableRecord
                    acBlk = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBlk.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    XDATA_upisi_u_objekt_PRORACUN(acBlkRef.ObjectId, "WDproracun", Protok, Profil_cijevi, podatak2_ukupno, podatak10_ukupno, JO_ukupno, brzina, profil_bez_d, "0", "0", "0", "0", "0", "0", "0", "0")

                    acTrans.Commit()
                    acTrans.Dispose()

                End If
            End Using
        End Using

        ' Stepping 250 units along the rotation leaves a 10 unit gap after the 240 unit frame. The
        ' 'desna' frame is drawn toward kut180 and its rotation also gains kut180, so it points
        ' the same way along crt_ident_rotacija and the step suits both sides. The step runs on
        ' both paths.
        pt_proracun = PolarPoint(pt_proracun, crt_ident_rotacija, 250)

        Return 0

    End Function

    ''' <summary>
    ''' Writes one xdata record of 16 fields onto a database object: podatak0 is the application
    ''' name and the other fifteen are stored as strings. It opens its own document lock and
    ''' transaction, which nest inside a caller's when one is open. It returns True once committed;
    ''' a failing GetObject or commit throws instead.
    ''' </summary>
    Public Function XDATA_upisi_u_objekt_PRORACUN(ByVal ID_objekta As Teigha.DatabaseServices.ObjectId, ByVal podatak0 As String, ByVal podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String, ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String, ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String, ByVal podatak10 As String, ByVal podatak11 As String, ByVal podatak12 As String, ByVal podatak13 As String, ByVal podatak14 As String, ByVal podatak15 As String) As Object

        Dim acCurDb As Teigha.DatabaseServices.Database
        Dim acDoc As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        acCurDb = acDoc.Database

        Using acDocLock As DocumentLock = acDoc.LockDocument()
            Using acTrans As Teigha.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acEntInDb As Teigha.DatabaseServices.DBObject

                ' The object must be open for write before its XData can be set.
                acEntInDb = acTrans.GetObject(ID_objekta, OpenMode.ForWrite)

                Dim acRegAppTbl As Teigha.DatabaseServices.RegAppTable
                acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, _
                                                OpenMode.ForRead)

                ' Xdata may only name an application registered in the RegApp table, so the name
                ' is added on first use.
                If Not acRegAppTbl.Has(podatak0) Then
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppTblRec As New Teigha.DatabaseServices.RegAppTableRecord
                    acRegAppTblRec.Name = podatak0
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If


                ' Slot 0 must carry code 1001 with the application name. Code 1000 marks plain
                ' strings, so every value is stored as text whatever it represents.
                Dim acDataTV(15) As Teigha.DatabaseServices.TypedValue

                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1001, podatak0), 0)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak1), 1) 'protok
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak2), 2) 'profil
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak3), 3)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak4), 4)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak5), 5)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak6), 6)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak7), 7)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak8), 8)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak9), 9)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak10), 10)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak11), 11)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak12), 12)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak13), 13)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak14), 14)
                acDataTV.SetValue(New Teigha.DatabaseServices.TypedValue(1000, podatak15), 15)


                Dim acResBuf As New Teigha.DatabaseServices.ResultBuffer(acDataTV)

                ' Assigning XData replaces the values the object held under this application name
                ' with these 16 fields.
                acEntInDb.XData = acResBuf
                acTrans.Commit()

                ' These are disposed only after the commit, so the written data is already in the
                ' transaction when they go.
                acRegAppTbl.Dispose()
                acResBuf.Dispose()
                acTrans.Dispose()

            End Using

        End Using

        Return True

    End Function


#End Region


End Module
