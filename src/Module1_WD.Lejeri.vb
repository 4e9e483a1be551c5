' Creates a fixed set of eighteen SolvoZa layers in the active drawing, makes them visible and
' unlocked, and fills the palette's ListView with level names and heights read from xdata on
' circles. Ispuni_listview_sub has the signature of a DocumentCollection event handler: it first
' runs KREIRAJ_POTREBNE_LEJERE, which calls kreiraj_lejer once per layer name and then
' ukljuci_lejere, and afterwards rebuilds the ListView. Ispuni_Listview rebuilds the same list but
' falls back to one default row. Each method takes its own document lock and transaction on the
' active document. The methods share mypalleteWD.ListView1 and the module flags INT_GASI_LEJERE
' and TEKST_VEL_TEKSTA.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math

Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Interop


Partial Module Module1_WD


    'globalne varijable...
    ''' <summary>
    ''' dAng is in radians and Z is kept. For example (0,0,5) with angle π/2 and distance 10 gives
    ''' about (0,10,5).
    ''' </summary>
    Public Function PolarPoint(ByVal pPt As Point3d, ByVal dAng As Double, ByVal dDist As Double)
        Return New Point3d(pPt.X + dDist * Cos(dAng), pPt.Y + dDist * Sin(dAng), pPt.Z)
    End Function
    ''' <summary>
    ''' Adds layer ime_l with ACI color BOJA only when no layer of that name exists, so an existing
    ''' layer keeps its current color. Only the creating path commits; otherwise the transaction is
    ''' disposed with nothing changed. Always returns True.
    ''' </summary>
    Public Function kreiraj_lejer(ByVal ime_l As String, ByVal BOJA As Integer)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using lock As DocumentLock = doc.LockDocument
            Using trs As Transaction = db.TransactionManager.StartTransaction
                Dim lt As LayerTable = trs.GetObject(db.LayerTableId, OpenMode.ForRead)
                If Not lt.Has(ime_l) Then
                    lt.UpgradeOpen()
                    Dim ltr As New LayerTableRecord
                    ltr.Name = ime_l
                    ltr.Color = Color.FromColorIndex(ColorMethod.ByAci, BOJA)
                    lt.Add(ltr)
                    ' Registers the new record with the transaction so it is written to the
                    ' database on commit.
                    db.TransactionManager.AddNewlyCreatedDBObject(ltr, True)
                    trs.Commit()
                End If
            End Using
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the palette list from the drawing's level data. If no circle carries SolvoZa_INFO
    ''' xdata, it shows a single default row instead.
    ''' </summary>
    Public Function Ispuni_Listview()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using docLock As DocumentLock = doc.LockDocument
            Using ta As Transaction = db.TransactionManager.StartTransaction()
                Dim myObjIdColl As New ObjectIdCollection
                ' Specifies all Circle objects in the drawing by building an
                ' array of DxfCode and value objects, which is used to build a
                ' SelectionFilter object.
                Dim docSet() As TypedValue = New TypedValue(1) {}
                ' Only circles carrying xdata registered under SolvoZa_INFO are selected.
                docSet.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                docSet.SetValue(New TypedValue(DxfCode.ExtendedDataAppId, "SolvoZa_INFO"), 1)
                Dim docFilter As New SelectionFilter(docSet)

                Dim docRes As PromptSelectionResult = _
                    Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(docFilter)
                If docRes.Status = PromptStatus.OK Then
                    Dim docSelSet As SelectionSet = docRes.Value
                    myObjIdColl = New ObjectIdCollection(docSelSet.GetObjectIds)
                    Dim coll_OB As Object
                    For Each coll_OB In myObjIdColl
                        Dim myObj As Entity = ta.GetObject(coll_OB, OpenMode.ForRead)
                        Dim v1 As Integer = 0
                        ' The returned buffer starts with the application-name entry, so entry 1
                        ' holds the level names and entry 2 holds the heights.
                        Dim rb As ResultBuffer = myObj.GetXDataForApplication("SolvoZa_INFO")
                        ' This leaves without committing and with the list unchanged. The filter
                        ' already demands SolvoZa_INFO xdata, so this runs only if that xdata cannot
                        ' be read.
                        If rb Is Nothing Then
                            ta.Dispose()
                            Return True
                        End If
                        Dim NIVO As String = ""
                        Dim VISINA_NIVOA As String = ""
                        For Each tv As TypedValue In rb
                            If v1 = 1 Then NIVO = tv.Value.ToString
                            If v1 = 2 Then VISINA_NIVOA = tv.Value.ToString
                            v1 = v1 + 1
                        Next

                        ' The second character of 0.6 formatted in the current culture is that
                        ' culture's decimal separator. Stored strings are converted to it; for
                        ' example, "2.70" becomes "2,70" under a comma culture.
                        Dim sngDecimal As Double = CDbl(0.6)
                        If Mid(sngDecimal.ToString, 2, 1) = "." Then
                            NIVO = NIVO.Replace(",", ".")
                            VISINA_NIVOA = VISINA_NIVOA.Replace(",", ".")
                        End If
                        If Mid(sngDecimal.ToString, 2, 1) = "," Then
                            NIVO = NIVO.Replace(".", ",")
                            VISINA_NIVOA = VISINA_NIVOA.Replace(".", ",")
                        End If
                        ' Because the list is cleared for each circle, only the rows of the last
                        ' matching circle remain.
                        mypalleteWD.ListView1.Items.Clear()
                        ' Both strings are semicolon-separated and parallel. "Nivo0;Nivo1" with
                        ' "2,70;3,00" gives rows 0 and 1, and the heights list needs at least as
                        ' many entries as the names list.
                        Dim ARRAY_NIVO() As String = NIVO.Split(";")
                        Dim ARRAY_HD() As String = VISINA_NIVOA.Split(";")
                        For ip = 0 To UBound(ARRAY_NIVO)
                            Dim it As ListViewItem
                            ' The item text is the row index, and the name and height become its
                            ' two subitems.
                            it = mypalleteWD.ListView1.Items.Add(ip)
                            it.SubItems.Add(ARRAY_NIVO(ip))
                            it.SubItems.Add(ARRAY_HD(ip))
                        Next
                    Next
                Else
                    ' Default shown when no match is found or the selection fails: level 0, named
                    ' Nivo0, height 2,70.
                    mypalleteWD.ListView1.Items.Clear()
                    Dim it As ListViewItem
                    it = mypalleteWD.ListView1.Items.Add("0")
                    it.SubItems.Add("Nivo0")
                    it.SubItems.Add("2,70")

                End If
                ta.Commit()
                ta.Dispose()
            End Using
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Runs the same rebuild as Ispuni_Listview, but only after the required layers exist. It adds
    ''' no default row when nothing matches and leaves the list untouched in that case.
    ''' </summary>
    Public Sub Ispuni_listview_sub(ByVal senderObj As Object, ByVal docColDocActEvtArgs As DocumentCollectionEventArgs)
        KREIRAJ_POTREBNE_LEJERE()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using docLock As DocumentLock = doc.LockDocument
            Using ta As Transaction = db.TransactionManager.StartTransaction()
                Dim myObjIdColl As New ObjectIdCollection
                ' Specifies all Circle objects in the drawing by building an
                ' array of DxfCode and value objects, which is used to build a
                ' SelectionFilter object.
                Dim docSet() As TypedValue = New TypedValue(1) {}
                docSet.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                docSet.SetValue(New TypedValue(DxfCode.ExtendedDataAppId, "SolvoZa_INFO"), 1)
                Dim docFilter As New SelectionFilter(docSet)

                Dim docRes As PromptSelectionResult = _
                    Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(docFilter)
                If docRes.Status = PromptStatus.OK Then
                    Dim docSelSet As SelectionSet = docRes.Value
                    myObjIdColl = New ObjectIdCollection(docSelSet.GetObjectIds)
                    Dim coll_OB As Object
                    For Each coll_OB In myObjIdColl
                        Dim myObj As Entity = ta.GetObject(coll_OB, OpenMode.ForRead)
                        Dim v1 As Integer = 0
                        Dim rb As ResultBuffer = myObj.GetXDataForApplication("SolvoZa_INFO")
                        ' Leaves the handler without committing, skipping the layer-hiding step at
                        ' the end.
                        If rb Is Nothing Then
                            ta.Dispose()

                            Exit Sub
                        End If
                        Dim NIVO As String = ""
                        Dim VISINA_NIVOA As String = ""
                        For Each tv As TypedValue In rb
                            If v1 = 1 Then NIVO = tv.Value.ToString
                            If v1 = 2 Then VISINA_NIVOA = tv.Value.ToString
                            v1 = v1 + 1
                        Next

                        Dim sngDecimal As Double = CDbl(0.6)
                        If Mid(sngDecimal.ToString, 2, 1) = "." Then
                            NIVO = NIVO.Replace(",", ".")
                            VISINA_NIVOA = VISINA_NIVOA.Replace(",", ".")
                        End If
                        If Mid(sngDecimal.ToString, 2, 1) = "," Then
                            NIVO = NIVO.Replace(".", ",")
                            VISINA_NIVOA = VISINA_NIVOA.Replace(".", ",")
                        End If
                        mypalleteWD.ListView1.Items.Clear()
                        Dim ARRAY_NIVO() As String = NIVO.Split(";")
                        Dim ARRAY_HD() As String = VISINA_NIVOA.Split(";")
                        For ip = 0 To UBound(ARRAY_NIVO)
                            Dim it As ListViewItem
                            it = mypalleteWD.ListView1.Items.Add(ip)
                            it.SubItems.Add(ARRAY_NIVO(ip))
                            it.SubItems.Add(ARRAY_HD(ip))
                        Next
                    Next
                End If
                ta.Commit()
                ta.Dispose()
            End Using
        End Using
        ' Layers are switched off only after they have been created and turned on by
        ' KREIRAJ_POTREBNE_LEJERE, so this flag decides the final visibility.
        If INT_GASI_LEJERE = 1 Then
            gasi_lejere()
        End If


    End Sub
    ''' <summary>
    ''' Clears the hidden, locked and off flags on each of the eighteen SolvoZa layers. Any other
    ''' layer is left unchanged, although every layer is opened for write.
    ''' </summary>
    Public Function ukljuci_lejere() As String
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using docLock As DocumentLock = doc.LockDocument
            Using ta As Transaction = db.TransactionManager.StartTransaction()
                Dim acLyrTbl As LayerTable
                acLyrTbl = ta.GetObject(db.LayerTableId, OpenMode.ForRead)
                Dim acLyrTblRec As LayerTableRecord

                ' Step through each layer in the Layer table
                For Each acObjId As ObjectId In acLyrTbl

                    ' Open the layer definition
                    acLyrTblRec = _
                       ta.GetObject(acObjId, OpenMode.ForWrite)

                    ' This name list matches exactly the layers created in
                    ' KREIRAJ_POTREBNE_LEJERE, so both must be edited together.
                    If acLyrTblRec.Name = "SolvoZa_INFO" Or acLyrTblRec.Name = "SolvoZa_SAN_HL_VOD" Or acLyrTblRec.Name = "SolvoZa_SAN_TL_VOD" Or acLyrTblRec.Name = "SolvoZa_SAN_CIR_VOD" Or acLyrTblRec.Name = "SolvoZa_TEH_HL_VOD" Or acLyrTblRec.Name = "SolvoZa_TEH_TL_VOD" Or acLyrTblRec.Name = "SolvoZa_TEH_CIR_VOD" Or acLyrTblRec.Name = "SolvoZa_HID_VOD" Or acLyrTblRec.Name = "SolvoZa_SIMBOLI" Or acLyrTblRec.Name = "SolvoZa_OZNAKE" Or acLyrTblRec.Name = "SolvoZa_SANITARIJE" Or acLyrTblRec.Name = "SolvoZa_SAN_HL_VOD_TEKST" Or acLyrTblRec.Name = "SolvoZa_SAN_TL_VOD_TEKST" Or acLyrTblRec.Name = "SolvoZa_SAN_CIR_VOD_TEKST" Or acLyrTblRec.Name = "SolvoZa_TEH_HL_VOD_TEKST" Or acLyrTblRec.Name = "SolvoZa_TEH_TL_VOD_TEKST" Or acLyrTblRec.Name = "SolvoZa_TEH_CIR_VOD_TEKST" Or acLyrTblRec.Name = "SolvoZa_HID_VOD_TEKST" Then

                        acLyrTblRec.IsHidden = False
                        acLyrTblRec.IsLocked = False
                        acLyrTblRec.IsOff = False
                    End If
                Next

                ta.Commit()
                ta.Dispose()
                Return True
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Layer creation must come before ukljuci_lejere, since that method only touches layers that
    ''' already exist. The pairs of data and text layers share an ACI color, for example 4 for both
    ''' SAN_HL layers.
    ''' </summary>
    Public Function KREIRAJ_POTREBNE_LEJERE()
        'info lejer
        kreiraj_lejer("SolvoZa_INFO", 111)
        'sanitarije
        kreiraj_lejer("SolvoZa_SAN_HL_VOD", 4)
        kreiraj_lejer("SolvoZa_SAN_TL_VOD", 1)
        kreiraj_lejer("SolvoZa_SAN_CIR_VOD", 40)
        'tehnicka hladna
        kreiraj_lejer("SolvoZa_TEH_HL_VOD", 5)
        kreiraj_lejer("SolvoZa_TEH_TL_VOD", 11)
        kreiraj_lejer("SolvoZa_TEH_CIR_VOD", 40)
        'hidrantske vodovodne cevi
        kreiraj_lejer("SolvoZa_HID_VOD", 105)
        'simboli i oznake
        kreiraj_lejer("SolvoZa_SIMBOLI", 7)
        kreiraj_lejer("SolvoZa_OZNAKE", 3)
        'SANITARIJE TEKST
        kreiraj_lejer("SolvoZa_SAN_HL_VOD_TEKST", 4)
        kreiraj_lejer("SolvoZa_SAN_TL_VOD_TEKST", 1)
        kreiraj_lejer("SolvoZa_SAN_CIR_VOD_TEKST", 40)
        'tehnicka hladna
        kreiraj_lejer("SolvoZa_TEH_HL_VOD_TEKST", 5)
        kreiraj_lejer("SolvoZa_TEH_TL_VOD_TEKST", 11)
        kreiraj_lejer("SolvoZa_TEH_CIR_VOD_TEKST", 40)
        'hidrantske vodovodne cevi
        kreiraj_lejer("SolvoZa_HID_VOD_TEKST", 105)

        kreiraj_lejer("SolvoZa_SANITARIJE", 7)


        ukljuci_lejere()

        ' OCITAVANJE_POSTAVKA is called only while TEKST_VEL_TEKSTA is still zero, so it runs once
        ' until that value is set.
        If TEKST_VEL_TEKSTA = 0 Then OCITAVANJE_POSTAVKA()

        Return True
    End Function
    ''' <summary>
    ''' Rotates bmp about its own center by angle degrees, which is the unit
    ''' Graphics.RotateTransform uses, and draws it onto a new canvas.
    ''' </summary>
    Public Function RotateImageByAngle(ByVal bmp As Bitmap, ByVal angle As Single) As Bitmap

        ' The result is always 100 by 100 pixels whatever the source size, so any part of the
        ' rotated image outside that square is cut off.
        Dim returnBitmap As New Bitmap(100, 100)

        Dim g As Graphics = Graphics.FromImage(returnBitmap)

        ' Translating to the center, rotating, then translating back makes the rotation pivot on
        ' the source center rather than on the top-left corner. Reversing this order would swing
        ' the image around the origin.
        g.TranslateTransform(CSng(bmp.Width / 2), CSng(bmp.Height / 2))

        g.RotateTransform(angle)

        g.TranslateTransform(CSng(-bmp.Width / 2), CSng(-bmp.Height / 2))

        g.DrawImage(bmp, New Point(0, 0))
        g.Dispose()
        Return returnBitmap


    End Function

End Module
