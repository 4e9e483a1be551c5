Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Rewrites the "SolvoZa" XData of one drawing entity with the kind and count chosen on this form.
''' Button1_Click picks the two values from the radio buttons and counters. It then opens the entity
''' named by OBJECT_ID_V_SAN for write under a document lock and a transaction, replaces the whole
''' buffer, commits and closes the form. The fields it does not change come from the podatak*_form
''' values, so these must hold the entity's current data at the moment of the click.
''' </summary>
Public Class Form_VRSTA_SAN

    ' Potvrdi: the checked kind (RadioButton1-13) and its count (NumericUpDown1-13) replace items 2
    ' and 3 of the picked block's "SolvoZa" xdata (OBJECT_ID_V_SAN). The other items are written
    ' back from the values sanitarije copied (podatak1_form..podatak15_form).
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim vrste() As String = {"WC", "PISOAR", "BIDE", "TUS", "KADA", "JAKUZZI", "UMIVAONIK", "VES_MASINA", "SUD_MASINA", "SUDOPER", "TROCADERO", "HOLENDER", "BOJLER"}
        Dim gumbi() As RadioButton = {RadioButton1, RadioButton2, RadioButton3, RadioButton4, RadioButton5, RadioButton6, RadioButton7, RadioButton8, RadioButton9, RadioButton10, RadioButton11, RadioButton12, RadioButton13}
        Dim kolicine() As NumericUpDown = {NumericUpDown1, NumericUpDown2, NumericUpDown3, NumericUpDown4, NumericUpDown5, NumericUpDown6, NumericUpDown7, NumericUpDown8, NumericUpDown9, NumericUpDown10, NumericUpDown11, NumericUpDown12, NumericUpDown13}
        ' The stored kind and count are the defaults. With no radio button checked, the buffer is
        ' written back with both unchanged.
        Dim vrsta As String = podatak2_form
        Dim kolicina As String = podatak3_form
        ' Index i ties together entry i of vrste, gumbi and kolicine. Reordering one array without
        ' the others pairs a kind with the wrong button or counter.
        For i As Integer = 0 To 12
            If gumbi(i).Checked Then
                vrsta = vrste(i)
                ' CInt rounds the Decimal counter value half to even, so 2.5 is stored as "2" and
                ' 3.5 as "4".
                kolicina = CInt(kolicine(i).Value).ToString
            End If
        Next

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The lock is taken before the transaction and released after it, because the Using blocks
        ' nest in that order.
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ent As Entity = tr.GetObject(OBJECT_ID_V_SAN, OpenMode.ForWrite)
                ent.XData = New ResultBuffer(New TypedValue() {
                    New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak1_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, vrsta),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, kolicina),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak4_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak5_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak6_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak7_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak8_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak9_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak10_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak11_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak12_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak13_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak14_form),
                    New TypedValue(DxfCode.ExtendedDataAsciiString, podatak15_form)})
                ' Without Commit, the new buffer would be dropped when the transaction is
                ' disposed.
                tr.Commit()
            End Using
        End Using

        ' Closing a modal dialog only hides it, so sanitarije shows the same frm_sanitarije again.
        Me.Close()
    End Sub

End Class
