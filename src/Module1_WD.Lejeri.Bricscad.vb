' Keeps the active BricsCAD drawing ready for the SolvoZa tools and fills a palette list from data
' stored in the drawing. The handler Ispuni_listview_sub first runs KREIRAJ_POTREBNE_LEJERE, which
' creates each missing SolvoZa layer through kreiraj_lejer and then makes all of them visible,
' unlocked and on via ukljuci_lejere. Both list-filling routines then select every circle carrying
' SolvoZa_INFO XData, split its semicolon-separated heights and texts, and write one row per
' height into mypalleteWD.ListView1. Every database step takes its own document lock and
' transaction, so it can run outside a command, such as from the document event handler.
' PolarPoint and RotateImageByAngle are standalone geometry and icon helpers.
Imports Bricscad.ApplicationServices
Imports Bricscad.Runtime
Imports Bricscad.EditorInput
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports System
Imports System.Windows.Forms
Imports Bricscad.Windows
Imports Teigha.Geometry
Imports System.Drawing
Imports Teigha.Colors
Imports System.Reflection
Imports System.Resources
Imports System.Security.Permissions
Imports System.Management




Partial Module Module1_WD

   
  ''' <summary>
  ''' Offsets the point by dDist along direction dAng, measured in radians from the X axis because
  ''' Math.Cos and Math.Sin take radians, and copies Z unchanged. For (1,2,3), angle 0 and distance
  ''' 5 the result is (6,2,3); with angle Math.PI/2 it is about (1,7,3).
  ''' </summary>
  Public Function PolarPoint(ByVal pPt As Point3d, ByVal dAng As Double, ByVal dDist As Double)
    Return New Point3d(pPt.X + dDist * Math.Cos(dAng), pPt.Y _
            + dDist * Math.Sin(dAng), pPt.Z)
  End Function


    ''' <summary>
    ''' Adds one layer with the given name and color index unless a layer of that name already
    ''' exists, in which case nothing is written. BOJA passes through CShort, so values outside the
    ''' Short range throw OverflowException. The result is always True.
    ''' </summary>
    Public Function kreiraj_lejer(ByVal ime_l As String, ByVal BOJA As Integer)

     
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' The lock is needed to write the layer table when no command holds the document, as in
        ' the event handler that reaches this through KREIRAJ_POTREBNE_LEJERE.
        Using doclock As DocumentLock = doc.LockDocument()
            Using myT As Transaction = db.TransactionManager.StartTransaction()
                Dim lyrTable As LayerTable = _
                    CType(myT.GetObject(db.LayerTableId, _
                                             OpenMode.ForRead), LayerTable)
                ' The table is opened for read first and upgraded only when a layer must be added,
                ' so repeated calls for existing layers never open it for write.
                If Not lyrTable.Has(ime_l) Then

                    lyrTable.UpgradeOpen()

                    Dim layerRec As New LayerTableRecord()


                    layerRec.Name = ime_l

                    ' ByAci makes BOJA an index into the color index table rather than an RGB
                    ' value.
                    layerRec.Color = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(BOJA))

                    lyrTable.Add(layerRec)
                    ' Registers the new record with the transaction so that it is written on
                    ' Commit together with the table change.
                    db.TransactionManager.AddNewlyCreatedDBObject( _
                        layerRec, True)
                    ' Commit sits inside the If, so only a call that adds a layer commits;
                    ' otherwise the unchanged transaction is just disposed.
                    myT.Commit()
                End If
            End Using
        End Using


        Return True

    End Function

    ''' <summary>
    ''' Fills the palette list with level heights read from circles that carry XData registered to
    ''' SolvoZa_INFO. If no such circle exists, one default row is shown.
    ''' </summary>
    Function Ispuni_Listview()

        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doclock As DocumentLock = doc.LockDocument()
            Using myT As Transaction = db.TransactionManager.StartTransaction()


                Dim aname As ObjectIdCollection
                aname = New ObjectIdCollection
                Dim values(1) As TypedValue
                ' The filter combines entity type circle with XData registered to SolvoZa_INFO;
                ' SelectAll applies it across the whole drawing without prompting the user.
                values.SetValue(New TypedValue(CInt(DxfCode.Start), "Circle,"), 0)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_INFO"), 1)

                Dim sfilter As New Bricscad.EditorInput.SelectionFilter(values)
                Dim ed As Editor = _
                Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                Dim acPSR As PromptSelectionResult = ed.SelectAll(sfilter)

                If acPSR.Status = PromptStatus.OK Then

                    Dim MySet As SelectionSet = acPSR.Value
                    aname = New ObjectIdCollection(MySet.GetObjectIds)

                    ' Each matching circle is read in turn, and because the list is cleared inside
                    ' this loop, only the last circle's values stay displayed.
                    For Each tmpobject In aname

                        Dim ename As Entity = myT.GetObject(tmpobject, OpenMode.ForRead)

                        Dim x As Int32 = 0


                        ' A Nothing buffer ends the whole function at once, skipping the remaining
                        ' circles and the commit.
                        Dim elBufInfo As ResultBuffer = ename.GetXDataForApplication("SolvoZa_INFO")

                        If elBufInfo Is Nothing Then
                            myT.Dispose()
                            Return True
                        End If


                        Dim VISINA As String = ""
                        Dim VISINA_TEKST As String = ""

                        Dim SPRATNOST As String = ""
                        Dim SPRATISTE As String = ""
                        Dim KVADRATURA As String = ""
                        Dim NIVOI As String = ""
                        Dim MATER As String = ""
                        Dim INTERIJER As String = ""

                        Dim enumBufInfo_temp As ResultBuffer.Enumerator

                        enumBufInfo_temp = elBufInfo.GetEnumerator



                        ' XData begins with the registered application name at position 0, so
                        ' position 1 holds the heights and position 2 their texts, both separated
                        ' by ';'; later entries are read but ignored.
                        Do While enumBufInfo_temp.MoveNext()

                            Dim typValBufInfo As TypedValue = enumBufInfo_temp.Current

                            If x = 1 Then VISINA = typValBufInfo.Value.ToString
                            If x = 2 Then VISINA_TEKST = typValBufInfo.Value.ToString

                            x = x + 1
                        Loop

                        ' Formatting 0.6 with the current culture exposes its decimal separator as
                        ' the second character: "0.6" means point culture, so "2,70;3,00" becomes
                        ' "2.70;3.00"; "0,6" means comma culture and points turn into commas.
                        Dim tmp_char_decimalni = 0.6

                        'pravi tacku na zarez
                        If Mid(tmp_char_decimalni.ToString, 2, 1) = "." Then
                            VISINA = VISINA.Replace(",", ".")
                            VISINA_TEKST = VISINA_TEKST.Replace(",", ".")

                     
                        End If

                        If Mid(tmp_char_decimalni.ToString, 2, 1) = "," Then
                            VISINA = VISINA.Replace(".", ",")
                            VISINA_TEKST = VISINA_TEKST.Replace(".", ",")

                        End If


                        mypalleteWD.ListView1.Items.Clear()
                        ' Split on ';' always yields at least one element, so an empty height
                        ' string still produces one row with empty cells.
                        Dim words As String() = VISINA.Split(New Char() {";"c})

                        Dim words_tekst As String() = VISINA_TEKST.Split(New Char() {";"c})

                        Dim i As Integer
                        ' The text array is indexed by the height count, so it needs at least as
                        ' many ';' parts as the heights, otherwise words_tekst(i) throws
                        ' IndexOutOfRangeException.
                        For i = 0 To UBound(words, 1)

                            ' i becomes the item text, so the first column shows the zero-based
                            ' row number 0, 1, 2 and so on.
                            Dim item As ListViewItem = mypalleteWD.ListView1.Items.Add(i)

                            item.SubItems.Add(words(i))
                            item.SubItems.Add(words_tekst(i))

                        Next

                    Next

                Else
                    'NAPRAVI RECORD SolvoZa

                    mypalleteWD.ListView1.Items.Clear()

                    ' The default height "2,70" is written with a comma as is, without the
                    ' separator adjustment applied to values read from circles.
                    Dim item As ListViewItem = mypalleteWD.ListView1.Items.Add("0")

                    item.SubItems.Add("Nivo0")
                    item.SubItems.Add("2,70")
                End If


                ' Reached only when no circle lacked the buffer; nothing is changed by this commit
                ' because every object was opened for read.
                myT.Commit()
                myT.Dispose()

            End Using 'For current database

        End Using

        Return True

    End Function

    ''' <summary>
    ''' Its parameters match a DocumentCollection event handler. It first ensures the SolvoZa layers
    ''' exist and are on, then fills the list like Ispuni_Listview, but when no circle matches it
    ''' leaves the list as it was instead of writing a default row.
    ''' </summary>
    Sub Ispuni_listview_sub(ByVal senderObj As Object, ByVal docColDocActEvtArgs As DocumentCollectionEventArgs)

        KREIRAJ_POTREBNE_LEJERE()


        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doclock As DocumentLock = doc.LockDocument()
            Using myT As Transaction = db.TransactionManager.StartTransaction()


                Dim aname As ObjectIdCollection
                aname = New ObjectIdCollection
                Dim values(1) As TypedValue
                values.SetValue(New TypedValue(CInt(DxfCode.Start), "Circle,"), 0)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "SolvoZa_INFO"), 1)

                Dim sfilter As New Bricscad.EditorInput.SelectionFilter(values)
                Dim ed As Editor = _
                Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                Dim acPSR As PromptSelectionResult = ed.SelectAll(sfilter)

                If acPSR.Status = PromptStatus.OK Then

                    Dim MySet As SelectionSet = acPSR.Value
                    aname = New ObjectIdCollection(MySet.GetObjectIds)

                    For Each tmpobject In aname

                        Dim ename As Entity = myT.GetObject(tmpobject, OpenMode.ForRead)

                        Dim x As Int32 = 0


                        Dim elBufInfo As ResultBuffer = ename.GetXDataForApplication("SolvoZa_INFO")

                        If elBufInfo Is Nothing Then
                            myT.Dispose()
                            ' Leaving here also skips the INT_GASI_LEJERE check at the end of the
                            ' handler.
                            Exit Sub
                        End If


                        Dim VISINA As String = ""
                        Dim VISINA_TEKST As String = ""

                        Dim SPRATNOST As String = ""
                        Dim SPRATISTE As String = ""
                        Dim KVADRATURA As String = ""
                        Dim NIVOI As String = ""
                        Dim MATER As String = ""
                        Dim INTERIJER As String = ""
                        Dim enumBufInfo_temp As ResultBuffer.Enumerator

                        enumBufInfo_temp = elBufInfo.GetEnumerator



                        Do While enumBufInfo_temp.MoveNext()

                            Dim typValBufInfo As TypedValue = enumBufInfo_temp.Current

                            If x = 1 Then VISINA = typValBufInfo.Value.ToString
                            If x = 2 Then VISINA_TEKST = typValBufInfo.Value.ToString

                            x = x + 1
                        Loop


                        ' Same culture-based separator check as in Ispuni_Listview, so stored
                        ' heights display with the local decimal sign.
                        Dim tmp_char_decimalni = 0.6

                        'pravi tacku na zarez
                        If Mid(tmp_char_decimalni.ToString, 2, 1) = "." Then
                            VISINA = VISINA.Replace(",", ".")
                            VISINA_TEKST = VISINA_TEKST.Replace(",", ".")
                        End If

                        If Mid(tmp_char_decimalni.ToString, 2, 1) = "," Then
                            VISINA = VISINA.Replace(".", ",")
                            VISINA_TEKST = VISINA_TEKST.Replace(".", ",")
                        End If


                        mypalleteWD.ListView1.Items.Clear()
                        Dim words As String() = VISINA.Split(New Char() {";"c})

                        Dim words_tekst As String() = VISINA_TEKST.Split(New Char() {";"c})

                        Dim i As Integer
                        For i = 0 To UBound(words, 1)

                            Dim item As ListViewItem = mypalleteWD.ListView1.Items.Add(i)

                            item.SubItems.Add(words(i))
                            item.SubItems.Add(words_tekst(i))

                        Next

                    Next

                End If


                myT.Commit()
                myT.Dispose()

            End Using 'For current database

        End Using

        ' Runs after both Using blocks have closed, so the lock and transaction are released
        ' before gasi_lejere is called, and only when INT_GASI_LEJERE is 1.
        If INT_GASI_LEJERE = 1 Then

            gasi_lejere()

        End If
    End Sub


    ''' <summary>
    ''' Opens every layer record for write but changes only the 18 SolvoZa layers that
    ''' KREIRAJ_POTREBNE_LEJERE creates, making each shown in the layer list, unlocked and on.
    ''' Returns True, which the As String return type turns into "True".
    ''' </summary>
    Function ukljuci_lejere() As String


        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doclock As DocumentLock = doc.LockDocument()
            Using myT As Transaction = db.TransactionManager.StartTransaction()
                Dim lyrTable As LayerTable = _
                    CType(myT.GetObject(db.LayerTableId, _
                                             OpenMode.ForRead), LayerTable)

                For Each objID As ObjectId In lyrTable
                    Dim layerRec As LayerTableRecord = _
                        CType(myT.GetObject(objID, OpenMode.ForWrite), LayerTableRecord)

                    ' Or evaluates every comparison; this name list must stay in step with the
                    ' names passed to kreiraj_lejer, or a newly added layer would not be switched
                    ' on here.
                    If layerRec.Name = "SolvoZa_INFO" Or layerRec.Name = "SolvoZa_SAN_HL_VOD" Or layerRec.Name = "SolvoZa_SAN_TL_VOD" Or layerRec.Name = "SolvoZa_SAN_CIR_VOD" Or layerRec.Name = "SolvoZa_TEH_HL_VOD" Or layerRec.Name = "SolvoZa_TEH_TL_VOD" Or layerRec.Name = "SolvoZa_TEH_CIR_VOD" Or layerRec.Name = "SolvoZa_HID_VOD" Or layerRec.Name = "SolvoZa_SIMBOLI" Or layerRec.Name = "SolvoZa_OZNAKE" Or layerRec.Name = "SolvoZa_SANITARIJE" Or layerRec.Name = "SolvoZa_SAN_HL_VOD_TEKST" Or layerRec.Name = "SolvoZa_SAN_TL_VOD_TEKST" Or layerRec.Name = "SolvoZa_SAN_CIR_VOD_TEKST" Or layerRec.Name = "SolvoZa_TEH_HL_VOD_TEKST" Or layerRec.Name = "SolvoZa_TEH_TL_VOD_TEKST" Or layerRec.Name = "SolvoZa_TEH_CIR_VOD_TEKST" Or layerRec.Name = "SolvoZa_HID_VOD_TEKST" Then
                        layerRec.IsHidden = False

                        layerRec.IsLocked = False

                        layerRec.IsOff = False


                    End If

                Next
                ' The commit makes the flag changes persist; it runs even when no SolvoZa layer
                ' was found.
                myT.Commit()
                myT.Dispose()

                Return True

            End Using
        End Using

    End Function

    Function gasi_lejere() As Boolean

    End Function

    ''' <summary>
    ''' Creates whichever of the 18 SolvoZa layers are missing, each line layer and its _TEKST layer
    ''' sharing one color index, then switches all of them on, since kreiraj_lejer leaves existing
    ''' layers untouched. Each kreiraj_lejer call locks the document and commits on its own.
    ''' </summary>
    Function KREIRAJ_POTREBNE_LEJERE()

        Call kreiraj_lejer("SolvoZa_INFO", 111)

        Call kreiraj_lejer("SolvoZa_SAN_HL_VOD", 4)
        Call kreiraj_lejer("SolvoZa_SAN_TL_VOD", 1)
        Call kreiraj_lejer("SolvoZa_SAN_CIR_VOD", 40)
        Call kreiraj_lejer("SolvoZa_TEH_HL_VOD", 5)
        Call kreiraj_lejer("SolvoZa_TEH_TL_VOD", 11)
        Call kreiraj_lejer("SolvoZa_TEH_CIR_VOD", 40)


        Call kreiraj_lejer("SolvoZa_HID_VOD", 105)

        Call kreiraj_lejer("SolvoZa_SIMBOLI", 7)
        Call kreiraj_lejer("SolvoZa_OZNAKE", 3)


        Call kreiraj_lejer("SolvoZa_SAN_HL_VOD_TEKST", 4)
        Call kreiraj_lejer("SolvoZa_SAN_TL_VOD_TEKST", 1)
        Call kreiraj_lejer("SolvoZa_SAN_CIR_VOD_TEKST", 40)
        Call kreiraj_lejer("SolvoZa_TEH_HL_VOD_TEKST", 5)
        Call kreiraj_lejer("SolvoZa_TEH_TL_VOD_TEKST", 11)
        Call kreiraj_lejer("SolvoZa_TEH_CIR_VOD_TEKST", 40)
        Call kreiraj_lejer("SolvoZa_HID_VOD_TEKST", 105)


        Call kreiraj_lejer("SolvoZa_SANITARIJE", 7)


        ukljuci_lejere()


        ' OCITAVANJE_POSTAVKA runs only while TEKST_VEL_TEKSTA is still 0, so once that value is
        ' set, later calls skip it.
        If TEKST_VEL_TEKSTA = 0 Then OCITAVANJE_POSTAVKA()
        Return True

    End Function



    'funkcija za rotaciju bitmape ikonice

    Public Function RotateImageByAngle(ByVal bmp As Bitmap, ByVal angle As Single) As Bitmap

        'create a new empty bitmap to hold rotated image
        Dim returnBitmap As Bitmap = New Bitmap(100, 100)

        'make a graphics object from the empty bitmap
        Dim g As Graphics = Graphics.FromImage(returnBitmap)

        'move rotation point to center of image
        g.TranslateTransform(CSng(bmp.Width) / 2, CSng(bmp.Height) / 2)

        'rotate
        g.RotateTransform(angle)

        'move image back
        g.TranslateTransform(-CSng(bmp.Width) / 2, -CSng(bmp.Height) / 2)

        'draw passed in image onto graphics object
        g.DrawImage(bmp, New Point(0, 0))
        ' Only the Graphics object is released here; bmp is left as it is, and the returned bitmap
        ' belongs to the caller.
        g.Dispose()

        ' The canvas is always 100x100 whatever the source size, and RotateTransform takes degrees
        ' around the source center: a 32x32 icon turned by 90 stays in the top-left 32x32 area,
        ' while parts of larger images beyond 100 pixels are cut off.
        Return returnBitmap

    End Function

End Module
