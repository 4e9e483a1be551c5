Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class Form_kopiraj_na_sloj

    ' kopirajnaslojeve fills the grid (column 1 the floor names) and LIST_Naziv_1..LIST_pt_y_8 with
    ' the same index per floor; the source floor is chosen among the same names.
    Private Sub Form_kopiraj_na_sloj_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ComboBox1.Items.Clear()
        For Each red As DataGridViewRow In DataGridView1.Rows
            ComboBox1.Items.Add(red.Cells(1).Value)
        Next
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
    End Sub

    ' Kopiraj: the plug-in's objects inside the source floor's boundary are copied to every ticked
    ' floor, moved by the difference of the two floors' fixed points, with their layer and xdata.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DataGridView1.EndEdit()
        Dim izvor As Integer = ComboBox1.SelectedIndex
        Dim x1 As Double = CDbl(LIST_pt1_x_3(izvor))
        Dim y1 As Double = CDbl(LIST_pt1_y_4(izvor))
        Dim x2 As Double = CDbl(LIST_pt2_x_5(izvor))
        Dim y2 As Double = CDbl(LIST_pt2_y_6(izvor))

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' kopirajnaslojeve has released its lock before it shows the dialog.
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' The floor markers (SolvoZa_INFO) are never copied.
                Dim objekti As New List(Of Entity)
                For Each id As ObjectId In btr
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                    If ent.Layer <> "SolvoZa_INFO" AndAlso ima_xdata_programa(ent) AndAlso unutar_granice(ent, Math.Min(x1, x2), Math.Min(y1, y2), Math.Max(x1, x2), Math.Max(y1, y2)) Then
                        objekti.Add(ent)
                    End If
                Next

                For j As Integer = 0 To DataGridView1.Rows.Count - 1
                    If j <> izvor And DataGridView1.Rows(j).Cells(0).Value = True Then
                        Dim pomak As New Vector3d(CDbl(LIST_pt_x_7(j)) - CDbl(LIST_pt_x_7(izvor)), CDbl(LIST_pt_y_8(j)) - CDbl(LIST_pt_y_8(izvor)), 0)
                        For Each ent As Entity In objekti
                            Dim kopija As Entity = ent.Clone()
                            kopija.TransformBy(Matrix3d.Displacement(pomak))
                            btr.AppendEntity(kopija)
                            tr.AddNewlyCreatedDBObject(kopija, True)
                        Next
                    End If
                Next
                tr.Commit()
            End Using
        End Using

        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ' True when the entity carries xdata of one of the plug-in's applications (SolvoZa..., WD...).
    Private Function ima_xdata_programa(ent As Entity) As Boolean
        Dim rb As ResultBuffer = ent.XData
        If rb Is Nothing Then Return False
        For Each tv As TypedValue In rb
            If tv.TypeCode = DxfCode.ExtendedDataRegAppName AndAlso (tv.Value.ToString.StartsWith("SolvoZa") Or tv.Value.ToString.StartsWith("WD")) Then Return True
        Next
        Return False
    End Function

    ' A line belongs to the floor when both its ends lie inside the boundary in plan, a circle by
    ' its centre, a text by its insertion point and a block by its position.
    Private Function unutar_granice(ent As Entity, xMin As Double, yMin As Double, xMax As Double, yMax As Double) As Boolean
        Dim tocke As New List(Of Point3d)
        If TypeOf ent Is Line Then
            tocke.Add(CType(ent, Line).StartPoint)
            tocke.Add(CType(ent, Line).EndPoint)
        ElseIf TypeOf ent Is Circle Then
            tocke.Add(CType(ent, Circle).Center)
        ElseIf TypeOf ent Is DBText Then
            Dim tekst As DBText = CType(ent, DBText)
            If tekst.HorizontalMode = TextHorizontalMode.TextLeft And tekst.VerticalMode = TextVerticalMode.TextBase Then
                tocke.Add(tekst.Position)
            Else
                tocke.Add(tekst.AlignmentPoint)
            End If
        ElseIf TypeOf ent Is BlockReference Then
            tocke.Add(CType(ent, BlockReference).Position)
        Else
            Return False
        End If
        For Each t As Point3d In tocke
            If t.X < xMin Or t.X > xMax Or t.Y < yMin Or t.Y > yMax Then Return False
        Next
        Return True
    End Function

End Class
