' Two pointer-monitor handlers for the BricsCAD editor check the entities under the cursor for a
' Line on certain layers. When one is found, they draw a small circle and record the line in the
' shared members pokazatelj, objekt and ES_LIN_PM_ID. Each handler sorts the picked paths by
' subentity index and then opens only the first Line it meets in a read-only transaction.
Imports System
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Class EditorSample

    Public Shared Sub OnPointMonitor(ByVal sender As Object, ByVal eventArgs As PointMonitorEventArgs)
        'Get references
        Dim id_null As ObjectId = ObjectId.Null
        ' The cast sits outside the Try, so a sender that is not an Editor throws here without
        ' reaching the Catch block.
        Dim ed As Editor = DirectCast(sender, Editor)
        Dim doc As Document = ed.Document
        Dim inputContext As InputPointContext = eventArgs.Context

        Try
            Dim msg As String = Nothing
            'Is there a selectable object under cursor?
            Dim subentPaths As FullSubentityPath() = eventArgs.Context.GetPickedEntities()
            Dim tr As Transaction = doc.TransactionManager.StartTransaction()
            Using tr
                ' The flag is reset on each cursor move, so it reads 1 only when this position hit
                ' a matching line.
                pokazatelj = 0
                ' Paths are sorted by ascending subentity index, so picked indices 2 and 0 are
                ' checked in the order 0, 2.
                Array.Sort(subentPaths, AddressOf sortByIds)
                For Each subentPath As FullSubentityPath In subentPaths
                    Dim ids As ObjectId() = subentPath.GetObjectIds()
                    If ids.Length > 0 Then
                        ' Only the path's first object id is opened; a non-Line gives Nothing and
                        ' the loop moves to the next path.
                        Dim ent As Line = TryCast(tr.GetObject(ids(ids.GetLowerBound(0)), OpenMode.ForRead), Line)
                        If ent IsNot Nothing Then
                            If ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD" Or ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD" Or ent.Layer = "SolvoZa_HID_VOD" Then


                                pokazatelj = 1
                                ' The circle has radius 3.0 and is drawn at
                                ' din_pt3_druga_t_crtanje rather than at the cursor.
                                inputContext.DrawContext.Geometry.Circle(din_pt3_druga_t_crtanje, 3.0, Vector3d.ZAxis)
                                objekt = ent
                                ES_LIN_PM_ID = ent.ObjectId
                            End If
                            ' The loop stops at the first Line even if its layer did not match, so
                            ' a later matching line is never examined.
                            Exit For

                        End If
                    End If
                Next
                tr.Commit()
            End Using
            eventArgs.AppendToolTipText(msg)
        Catch ex As Exception
            ' Errors are reported on the command line instead of propagating out of the monitor
            ' event.
            ed.WriteMessage(ControlChars.Lf & "Error: {0}" & ControlChars.Lf & "StackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The comparator for Array.Sort returns a negative, zero or positive value from the two
    ''' subentity indexes.
    ''' </summary>
    Shared Function sortByIds(ByVal a As FullSubentityPath, ByVal b As FullSubentityPath) As Integer
        Return a.SubentId.Index.CompareTo(b.SubentId.Index)
    End Function

End Class

''' <summary>
''' Follows the same flow as EditorSample but accepts a narrower set of layers.
''' </summary>
Class EditorSample_2

    Public Shared Sub OnPointMonitor(ByVal sender As Object, ByVal eventArgs As PointMonitorEventArgs)
        'Get references
        Dim id_null As ObjectId = ObjectId.Null
        Dim ed As Editor = DirectCast(sender, Editor)
        Dim doc As Document = ed.Document
        Dim inputContext As InputPointContext = eventArgs.Context

        Try
            Dim msg As String = Nothing
            'Is there a selectable object under cursor?
            Dim subentPaths As FullSubentityPath() = eventArgs.Context.GetPickedEntities()
            Dim tr As Transaction = doc.TransactionManager.StartTransaction()
            Using tr
                pokazatelj = 0
                Array.Sort(subentPaths, AddressOf sortByIds)
                For Each subentPath As FullSubentityPath In subentPaths
                    Dim ids As ObjectId() = subentPath.GetObjectIds()
                    If ids.Length > 0 Then
                        Dim ent As Line = TryCast(tr.GetObject(ids(ids.GetLowerBound(0)), OpenMode.ForRead), Line)
                        If ent IsNot Nothing Then
                            ' Only two of the seven layers accepted by EditorSample qualify here.
                            If ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_TEH_HL_VOD" Then


                                pokazatelj = 1
                                inputContext.DrawContext.Geometry.Circle(din_pt3_druga_t_crtanje, 3.0, Vector3d.ZAxis)
                                objekt = ent
                                ES_LIN_PM_ID = ent.ObjectId
                            End If
                            Exit For

                        End If
                    End If
                Next
                tr.Commit()
            End Using
            eventArgs.AppendToolTipText(msg)
        Catch ex As Exception
            ed.WriteMessage(ControlChars.Lf & "Error: {0}" & ControlChars.Lf & "StackTrace: {1}", ex.Message, ex.StackTrace)
        End Try
    End Sub

    Shared Function sortByIds(ByVal a As FullSubentityPath, ByVal b As FullSubentityPath) As Integer
        Return a.SubentId.Index.CompareTo(b.SubentId.Index)
    End Function

End Class
