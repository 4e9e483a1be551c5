' Responds to cursor movement in the drawing editor. On each point-monitor event it sorts the
' entities under the cursor by subentity index and checks only the first one that opens as a Line.
' If that line is on one of seven listed layers, it draws a radius-3 circle at
' din_pt3_druga_t_crtanje and sets pokazatelj to 1. It also stores the line in objekt and its id
' in ES_LIN_PM_ID.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.GraphicsInterface


Class EditorSample

    Public Shared Sub OnPointMonitor(sender As Object, eventArgs As PointMonitorEventArgs)
        Dim id As ObjectId = ObjectId.Null
        Dim ed As Editor = CType(sender, Editor)
        Dim doc As Document = ed.Document
        Dim context As InputPointContext = eventArgs.Context

        Try
            Dim additionalToolTipText As String = Nothing
            Dim fullSubentPaths() As FullSubentityPath = eventArgs.Context.GetPickedEntities()

            Using tr As Transaction = doc.TransactionManager.StartTransaction()

                ' Reset on every event, so pokazatelj stays 0 whenever no qualifying line is under
                ' the cursor.
                pokazatelj = 0
                ' Sorts by ascending subentity index, so a path with index 0 is tested before one
                ' with index 2.
                Array.Sort(fullSubentPaths, AddressOf sortByIds)

                For Each fullSubentPath As FullSubentityPath In fullSubentPaths
                    Dim objIds() As ObjectId = fullSubentPath.GetObjectIds()

                    If objIds.Length > 0 Then
                        ' Anything that isn't a Line becomes Nothing, and its path is skipped.
                        Dim pline As Line = TryCast(tr.GetObject(objIds(objIds.GetLowerBound(0)), OpenMode.ForRead), Line)
                        If Not pline Is Nothing Then
                            If pline.Layer = "SolvoZa_SAN_HL_VOD" Or pline.Layer = "SolvoZa_SAN_TL_VOD" Or pline.Layer = "SolvoZa_SAN_CIR_VOD" Or pline.Layer = "SolvoZa_TEH_HL_VOD" Or pline.Layer = "SolvoZa_TEH_TL_VOD" Or pline.Layer = "SolvoZa_TEH_CIR_VOD" Or pline.Layer = "SolvoZa_HID_VOD" Then
                                pokazatelj = 1

                                context.DrawContext.Geometry.Circle(din_pt3_druga_t_crtanje, 3, Vector3d.ZAxis)
                                objekt = pline
                                ES_LIN_PM_ID = pline.ObjectId

                                Exit For
                            End If
                            ' Stops after the first Line even if its layer doesn't match, so later
                            ' picked lines are never examined.
                            Exit For
                        End If
                    End If
                Next

                tr.Commit()
            End Using
            eventArgs.AppendToolTipText(additionalToolTipText)
        Catch ex As System.Exception
            ' There are exceptions that occur at InputPoint:
            ed.WriteMessage(vbLf & "Error: {0}" & vbLf & "StackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Comparer for Array.Sort that orders paths by ascending SubentId.Index.
    ''' </summary>
    Public Shared Function sortByIds(a As FullSubentityPath, b As FullSubentityPath) As Integer
        Return a.SubentId.Index.CompareTo(b.SubentId.Index)
    End Function
End Class
