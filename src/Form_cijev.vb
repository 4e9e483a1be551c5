Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class Form_cijev

    ' Potvrdi: the diameter chosen in each group is written to the lines that specijevi handed
    ' over (LINIJA_ID_f_cijev_1..LINIJA_BR_f_cijev) as item 4 of their "SolvoZa" xdata, where the
    ' drawing tools keep the diameter. The group of a line follows its layer, as in specijevi:
    ' HL and HID layers GroupBox1, CIR layers GroupBox2, TL layers GroupBox3. A group with no
    ' checked button leaves its line as it was.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim gumbi() As RadioButton = {RadioButton1, RadioButton2, RadioButton3, RadioButton4, RadioButton5, RadioButton6, RadioButton7, RadioButton8,
                                      RadioButton9, RadioButton10, RadioButton11, RadioButton12, RadioButton13, RadioButton14, RadioButton15, RadioButton16,
                                      RadioButton17, RadioButton18, RadioButton19, RadioButton20, RadioButton21, RadioButton22, RadioButton23, RadioButton24}
        Dim slobodni() As NumericUpDown = {NumericUpDown2, NumericUpDown3, NumericUpDown4}
        Dim promjeri() As String = {"15", "20", "25", "32", "40", "50", "63"}
        Dim linije() As ObjectId = {LINIJA_ID_f_cijev_1, LINIJA_ID_f_cijev_2, LINIJA_ID_f_cijev_3}

        ' specijevi's transaction is still open: this one is nested in it, and its Commit hands the
        ' change to specijevi's transaction, which commits after the dialog closes.
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For i As Integer = 0 To LINIJA_BR_f_cijev - 1
                    If linije(i) <> ObjectId.Null Then
                        Dim ent As Entity = tr.GetObject(linije(i), OpenMode.ForWrite)
                        Dim grupa As Integer = 0
                        If ent.Layer.EndsWith("_CIR_VOD") Then grupa = 1
                        If ent.Layer.EndsWith("_TL_VOD") Then grupa = 2

                        Dim promjer As String = ""
                        For k As Integer = 0 To 6
                            If gumbi(grupa * 8 + k).Checked Then promjer = promjeri(k)
                        Next
                        If gumbi(grupa * 8 + 7).Checked Then promjer = slobodni(grupa).Value.ToString

                        Dim rb As ResultBuffer = ent.GetXDataForApplication("SolvoZa")
                        If promjer <> "" And rb IsNot Nothing Then
                            Dim podaci As New List(Of TypedValue)
                            For Each tv As TypedValue In rb
                                If podaci.Count = 4 Then
                                    podaci.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, promjer))
                                Else
                                    podaci.Add(tv)
                                End If
                            Next
                            ent.XData = New ResultBuffer(podaci.ToArray())
                        End If
                    End If
                Next
                tr.Commit()
            End Using
        End Using

        Me.Close()
    End Sub

    ' Odustani: nothing is written.
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
