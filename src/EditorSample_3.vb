Option Explicit On
Option Strict On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Cursor-hover handler. It marks the first hovered line on one of two pipeline layers so the main
''' routine can act on it.
''' </summary>
Class EditorSample_3
    ' This sample demonstrates the PointMonitor event with AppendToolTipText feature.

    Public Shared Sub OnPointMonitor(ByVal sender As Object, ByVal eventArgs As PointMonitorEventArgs)
        Dim puid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null


        Dim ed As Editor = CType(sender, Editor)
        Dim doc As Document = ed.Document

        ' If we are currently getting a point, we can annotate
        ' the tooltip currently being displayed
        Dim ctx As InputPointContext = eventArgs.Context


        Try
            Dim tooltipText As String = Nothing


            '''''''''''''''''''''''''''''''''''''' KLJUCNI DDIO CODE

            Dim pickSet As Autodesk.AutoCAD.DatabaseServices.FullSubentityPath() = eventArgs.Context.GetPickedEntities()
            ' This runs on every cursor move, so the work is kept to reads and transient drawing.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = doc.TransactionManager.StartTransaction()
                ' Reset on every event, so the main routine sees 1 only while the cursor is over a
                ' matching line.
                pokazatelj = 0 ' dovedi brojac na pocetnu poziciju
                ' posto degenerirani objekti ne daju redom identifikatore prvog i drugog subentita sortiramo
                Array.Sort(pickSet, AddressOf sortByIds)

                For Each fsp As Autodesk.AutoCAD.DatabaseServices.FullSubentityPath In pickSet
                    ' Plinske, vodovodne i rasvjetne linije imaju uvijek prvi entitet (za razliku od kanala), pa ih trazimo
                    ' Recnicki ih dohvatamo kao object pa provjeravamo da li su odgovarajuceg tipa, zatim gledamo unutar ako jesu
                    ' koji su im slojevi iz ragloga sto mogu sluziti kao kucice u kojima spremamo neka (x,y) tablicna svojstva
                    Dim ids As Autodesk.AutoCAD.DatabaseServices.ObjectId() = fsp.GetObjectIds()

                    ' Prvo provjerejmo da li objekt ima ikudi id, spirala na primejr koja nema GetObjectIds()
                    ' negdje baci Null Reference Exception jer vraca NULL (sranje)

                    ' Sto se rijesilo ovom uprabo provjerom da linije uopce zadovoljavaju ovaj uvjet.
                    ' I plin i vodovodu i struja imaju vodovodu i struja imaju nekoliko slojeva, ali imaju odredjeno jedan entitet koji vecinom
                    ' predstavlja mozak tih mreza, oko kojeg se zasnivaju atributi i koji omogucava da svim ostalim entitetima koji se cre
                    ' crtaju dodijele atributi koji te razlikuju. Million dolara pitanje je koji. Ja sam se odlucio da to bude nulti

                    If ids.Length > 0 Then

                        ' TryCast gives Nothing for anything that is not a Line, so other entity
                        ' types are skipped.
                        Dim linija_plinovod_PM_obj As Autodesk.AutoCAD.DatabaseServices.Line = TryCast(tr.GetObject(ids(ids.GetLowerBound(0)), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Line)

                        ' Provjeravamo da li se objekt na koji je pokazivac ustvari jedna od plinskih, vodovodnih ili rasvjetnih linija
                        If linija_plinovod_PM_obj IsNot Nothing = True Then
                            ' Layer names are compared exactly and case-sensitively, with the
                            ' default binary string compare.
                            Dim da_li_nasa_linija_pm As Boolean = (linija_plinovod_PM_obj.Layer = "SolvoZa_SAN_HL_VOD") Or (linija_plinovod_PM_obj.Layer = "SolvoZa_TEH_HL_VOD")
                            If da_li_nasa_linija_pm = True = True Then

                                pokazatelj = 1 ' ovdje govorimo funkcijama na glavnoj petlji da treba prikazati krug
                                ' Transient marker of radius 3, drawn only for this monitor pass.
                                ' Nothing is added to the database.
                                ctx.DrawContext.Geometry.Circle(din_pt3_druga_t_crtanje, 3, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis)
                                ' Kept for the main routine, together with the indicator set
                                ' above.
                                objekt = linija_plinovod_PM_obj
                                ES_LIN_PM_ID = linija_plinovod_PM_obj.ObjectId
                            End If
                            ' The loop stops at the first Line in sorted order even when its layer
                            ' does not match. Lines further down the pick set are never examined.
                            Exit For
                        End If

                    End If
                Next

                ' Only reads were done, so committing ends the transaction without changing the
                ' drawing.
                tr.Commit()
            End Using

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            eventArgs.AppendToolTipText(tooltipText)

        Catch ex As Exception
            ' Errors are reported on the command line and not rethrown, so later cursor moves are
            ' still handled.
            ed.WriteMessage(vbLf & "Error: {0}" & vbLf & "StackTrace: {1}", ex.Message, ex.StackTrace)
        End Try

    End Sub

    ' potrebni algoritam za ispravljanje problem sa degeneriranim elementima
    Public Shared Function sortByIds(a As Autodesk.AutoCAD.DatabaseServices.FullSubentityPath, _
                b As Autodesk.AutoCAD.DatabaseServices.FullSubentityPath) As Integer
        ' Orders pick paths by ascending subentity index. Array.Sort is not stable, so paths with
        ' equal indexes keep no fixed order.
        Dim ua As Autodesk.AutoCAD.DatabaseServices.SubentityId = a.SubentId
        Dim ub As Autodesk.AutoCAD.DatabaseServices.SubentityId = b.SubentId
        Return ua.Index.CompareTo(ub.Index)
    End Function


End Class
