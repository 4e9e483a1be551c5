' Lets the user pick a block reference and reads up to fifteen values from its "SolvoZa" extended
' data, then converts their decimal separators to the current culture's. It checks the second
' value against a fixed list of names and, if it matches, copies all values into the module-level
' podatak*_form fields. It then sets up the shared dialog (which radio button is checked and
' enabled, and which spinner gets the quantity) and shows it modally. OBJECT_ID_V_SAN and the
' podatak*_form fields are set before the dialog opens, so they already hold the picked block's
' data while it is shown. Two drawing helpers, each in its own committed transaction, add a
' centered text on layer "SolvoZa_SIMBOLI" and a closed four-vertex polyline to model space.
Imports System.Reflection
Imports System.Reflection.Assembly
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Newtonsoft.Json

Partial Module Module1_WD_INSERT
    ''' <summary>
    ''' One dialog instance is created when the module is first used and reused by every call.
    ''' Checked states and spinner values left from an earlier call stay until a branch below
    ''' overwrites them.
    ''' </summary>
    Public frm_sanitarije As New Form_VRSTA_SAN
    ''' <summary>
    ''' Runs in a fixed order: pick the entity, read and normalise its xdata, validate the name,
    ''' publish the values, configure the dialog, then show it. Each early exit (cancel, no xdata,
    ''' unknown name, bad quantity) ends the command without opening the dialog.
    ''' </summary>
    Sub sanitarije()
        ' Any failing statement is skipped and execution carries on. For example, if kol_san is
        ' not numeric or falls outside the spinner's Minimum/Maximum, CInt or the Value assignment
        ' fails, and the Err check before the dialog ends the command with a message instead.
        On Error Resume Next
        ' Every value starts as "0", so xdata with fewer entries leaves the rest at "0". For
        ' example, a buffer holding only the app name and four values leaves p5 through p15 as
        ' "0".
        Dim vrsta_san As String = "0"
        Dim naziv_san As String = "0"
        Dim kol_san As String = "0"
        Dim prikljucak_san As String = "0"
        Dim p5 As String = "0"
        Dim p6 As String = "0"
        Dim p7 As String = "0"
        Dim p8 As String = "0"
        Dim p9 As String = "0"
        Dim p10 As String = "0"
        Dim p11 As String = "0"
        Dim p12 As String = "0"
        Dim p13 As String = "0"
        Dim p14 As String = "0"
        Dim p15 As String = "0"
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database
        Dim selopts As PromptEntityOptions = New PromptEntityOptions(vbLf & "Oznacite objekat :")
        Dim ed As Editor = acDoc.Editor
        selopts.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        ' The True argument asks for an exact class match, so objects of classes derived from
        ' BlockReference are rejected with the message above.
        selopts.AddAllowedClass(GetType(BlockReference), True)
        ' Held as Object, so status and objectid below are resolved late, at run time.
        Dim ghg As Object = ed.GetEntity(selopts) 'CONVERT TO OBJECT
        Select Case ghg.status
            Case PromptStatus.OK
                Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                    ' ObjectId.GetObject opens through the top transaction, which is acTrans just
                    ' started, so this line must stay inside the Using block.
                    Dim ent As Entity = ghg.objectid.getobject(OpenMode.ForRead)
                    If TypeOf ent Is BlockReference Then
                        ' The picked id is stored before the xdata is checked, so it is updated
                        ' even when the method later exits because the block has no data or an
                        ' unknown name.
                        OBJECT_ID_V_SAN = ent.ObjectId
                        '===============================READ DATA
                        Dim rat As RegAppTable = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                        Dim rb As ResultBuffer
                        Dim CounterREAD As Integer
                        Dim ratr As RegAppTableRecord
                        ' The application name is registered when absent. Only the success path
                        ' commits, so on the early exits below the uncommitted transaction is
                        ' disposed and the new record is discarded.
                        If rat.Has("SolvoZa") = False Then
                            rat.UpgradeOpen()
                            ratr = New RegAppTableRecord()
                            ratr.Name = "SolvoZa"
                            rat.Add(ratr)
                            acTrans.AddNewlyCreatedDBObject(ratr, True)
                        End If
                        ' Returns Nothing when the block carries no xdata under this application
                        ' name, which ends the command with no message.
                        rb = ent.GetXDataForApplication("SolvoZa")
                        If rb Is Nothing Then
                            rat.Dispose()
                            acTrans.Dispose()
                            Exit Sub
                        End If
                        ' CounterREAD starts at zero, so entry 0 (the application name itself) is
                        ' skipped, and entries 1 to 15 fill the fifteen strings in order. Any
                        ' entries after 15 are ignored. For example, [SolvoZa, "A", "WC", "3"]
                        ' gives vrsta_san "A", naziv_san "WC", kol_san "3".
                        For Each TypedV As TypedValue In rb
                            If CounterREAD = 1 Then vrsta_san = TypedV.Value.ToString
                            If CounterREAD = 2 Then naziv_san = TypedV.Value.ToString
                            If CounterREAD = 3 Then kol_san = TypedV.Value.ToString
                            If CounterREAD = 4 Then prikljucak_san = TypedV.Value.ToString
                            If CounterREAD = 5 Then p5 = TypedV.Value.ToString
                            If CounterREAD = 6 Then p6 = TypedV.Value.ToString
                            If CounterREAD = 7 Then p7 = TypedV.Value.ToString
                            If CounterREAD = 8 Then p8 = TypedV.Value.ToString
                            If CounterREAD = 9 Then p9 = TypedV.Value.ToString
                            If CounterREAD = 10 Then p10 = TypedV.Value.ToString
                            If CounterREAD = 11 Then p11 = TypedV.Value.ToString
                            If CounterREAD = 12 Then p12 = TypedV.Value.ToString
                            If CounterREAD = 13 Then p13 = TypedV.Value.ToString
                            If CounterREAD = 14 Then p14 = TypedV.Value.ToString
                            If CounterREAD = 15 Then p15 = TypedV.Value.ToString
                            CounterREAD = CounterREAD + 1
                        Next
                        ' Formatting 0.6 under the current culture gives "0.6" or "0,6", so the
                        ' second character shows the local decimal separator.
                        Dim VALUE As Double = 0.6
                        ' On a culture that uses a dot, every comma becomes a dot, so a stored
                        ' "1,5" becomes "1.5" and CInt below reads it the same way on any machine.
                        ' The accepted names contain no commas or dots, so they are not changed.
                        If Mid(VALUE.ToString, 2, 1) = "." Then vrsta_san = vrsta_san.Replace(",", ".") : naziv_san = naziv_san.Replace(",", ".") : kol_san = kol_san.Replace(",", ".") : prikljucak_san = prikljucak_san.Replace(",", ".") : p5 = p5.Replace(",", ".") : p6 = p6.Replace(",", ".") : p7 = p7.Replace(",", ".") : p8 = p8.Replace(",", ".") : p9 = p9.Replace(",", ".") : p10 = p10.Replace(",", ".") : p11 = p11.Replace(",", ".") : p12 = p12.Replace(",", ".") : p13 = p13.Replace(",", ".") : p14 = p14.Replace(",", ".") : p15 = p15.Replace(",", ".")
                        ' Mirror case for a comma culture: "1.5" becomes "1,5".
                        If Mid(VALUE.ToString, 2, 1) = "," Then vrsta_san = vrsta_san.Replace(".", ",") : naziv_san = naziv_san.Replace(".", ",") : kol_san = kol_san.Replace(".", ",") : prikljucak_san = prikljucak_san.Replace(".", ",") : p5 = p5.Replace(".", ",") : p6 = p6.Replace(".", ",") : p7 = p7.Replace(".", ",") : p8 = p8.Replace(".", ",") : p9 = p9.Replace(".", ",") : p10 = p10.Replace(".", ",") : p11 = p11.Replace(".", ",") : p12 = p12.Replace(".", ",") : p13 = p13.Replace(".", ",") : p14 = p14.Replace(".", ",") : p15 = p15.Replace(".", ",")
                        ' The Then branch is empty on purpose: only these thirteen names continue,
                        ' and any other name ends the command without showing the dialog. Each
                        ' name's position in this list matches the radio button and spinner number
                        ' used for it below.
                        If naziv_san = "WC" Or naziv_san = "PISOAR" Or naziv_san = "BIDE" Or naziv_san = "TUS" Or naziv_san = "KADA" Or naziv_san = "JAKUZZI" Or naziv_san = "UMIVAONIK" Or naziv_san = "VES_MASINA" Or naziv_san = "SUD_MASINA" Or naziv_san = "SUDOPER" Or naziv_san = "TROCADERO" Or naziv_san = "HOLENDER" Or naziv_san = "BOJLER" Then
                        Else
                            ent.Dispose()
                            rat.Dispose() : acTrans.Dispose() : Exit Sub
                        End If

                        ' The fields are written only after the name has passed the check. On
                        ' every earlier exit they keep the values from the last block that passed.
                        podatak1_form = vrsta_san
                        podatak2_form = naziv_san
                        podatak3_form = kol_san
                        podatak4_form = prikljucak_san
                        podatak5_form = p5
                        podatak6_form = p6
                        podatak7_form = p7
                        podatak8_form = p8
                        podatak9_form = p9
                        podatak10_form = p10
                        podatak11_form = p11
                        podatak12_form = p12
                        podatak13_form = p13
                        podatak14_form = p14
                        podatak15_form = p15

                        rat.Dispose()
                        ' Commit makes a newly added "SolvoZa" registration permanent. No entity
                        ' data is changed here.
                        acTrans.Commit()
                        acTrans.Dispose()


                    End If
                End Using
                Err.Clear()
                ' frm_sanitarije is a module-level instance that is reused across calls, so every
                ' button is re-enabled first. Otherwise buttons disabled on an earlier pick would
                ' stay disabled.
                frm_sanitarije.RadioButton1.Enabled = True
                frm_sanitarije.RadioButton2.Enabled = True
                frm_sanitarije.RadioButton3.Enabled = True
                frm_sanitarije.RadioButton4.Enabled = True
                frm_sanitarije.RadioButton5.Enabled = True
                frm_sanitarije.RadioButton6.Enabled = True
                frm_sanitarije.RadioButton7.Enabled = True
                frm_sanitarije.RadioButton8.Enabled = True
                frm_sanitarije.RadioButton9.Enabled = True
                frm_sanitarije.RadioButton10.Enabled = True
                frm_sanitarije.RadioButton11.Enabled = True
                frm_sanitarije.RadioButton12.Enabled = True
                frm_sanitarije.RadioButton13.Enabled = True
                ' Each branch checks the button matching its name, sets which buttons stay
                ' enabled, and sets the spinner with the same number. WC, PISOAR, TUS and BOJLER
                ' leave only their own button enabled. BIDE, KADA, JAKUZZI, UMIVAONIK, SUDOPER and
                ' TROCADERO leave 3, 5, 6, 7, 10 and 11 enabled. VES_MASINA, SUD_MASINA and
                ' HOLENDER leave 8, 9 and 12 enabled.
                If naziv_san = "WC" Then
                    frm_sanitarije.RadioButton1.Checked = True
                    frm_sanitarije.RadioButton1.Enabled = True
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = False
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = False
                    frm_sanitarije.RadioButton6.Enabled = False
                    frm_sanitarije.RadioButton7.Enabled = False
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = False
                    frm_sanitarije.RadioButton11.Enabled = False
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    ' CInt rounds halves to the nearest even integer, so "2.5" gives 2 and "3.5"
                    ' gives 4. Text that is not a number raises an error that is only checked
                    ' after all branches have run.
                    frm_sanitarije.NumericUpDown1.Value = CInt(kol_san)
                End If
                If naziv_san = "PISOAR" Then
                    frm_sanitarije.RadioButton2.Checked = True
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = True
                    frm_sanitarije.RadioButton3.Enabled = False
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = False
                    frm_sanitarije.RadioButton6.Enabled = False
                    frm_sanitarije.RadioButton7.Enabled = False
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = False
                    frm_sanitarije.RadioButton11.Enabled = False
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.NumericUpDown2.Value = CInt(kol_san)
                End If
                ' The Checked assignment comes after the Enabled settings here, but the button it
                ' checks is among those left enabled, so the order does not change the result.
                If naziv_san = "BIDE" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = True
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = True
                    frm_sanitarije.RadioButton6.Enabled = True
                    frm_sanitarije.RadioButton7.Enabled = True
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = True
                    frm_sanitarije.RadioButton11.Enabled = True
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton3.Checked = True
                    frm_sanitarije.NumericUpDown3.Value = CInt(kol_san)
                End If

                If naziv_san = "TUS" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = False
                    frm_sanitarije.RadioButton4.Enabled = True
                    frm_sanitarije.RadioButton5.Enabled = False
                    frm_sanitarije.RadioButton6.Enabled = False
                    frm_sanitarije.RadioButton7.Enabled = False
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = False
                    frm_sanitarije.RadioButton11.Enabled = False
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton4.Checked = True
                    frm_sanitarije.NumericUpDown4.Value = CInt(kol_san)
                End If
                If naziv_san = "KADA" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = True
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = True
                    frm_sanitarije.RadioButton6.Enabled = True
                    frm_sanitarije.RadioButton7.Enabled = True
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = True
                    frm_sanitarije.RadioButton11.Enabled = True
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton5.Checked = True
                    frm_sanitarije.NumericUpDown5.Value = CInt(kol_san)
                End If
                If naziv_san = "JAKUZZI" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = True
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = True
                    frm_sanitarije.RadioButton6.Enabled = True
                    frm_sanitarije.RadioButton7.Enabled = True
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = True
                    frm_sanitarije.RadioButton11.Enabled = True
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton6.Checked = True
                    frm_sanitarije.NumericUpDown6.Value = CInt(kol_san)
                End If
                If naziv_san = "UMIVAONIK" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = True
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = True
                    frm_sanitarije.RadioButton6.Enabled = True
                    frm_sanitarije.RadioButton7.Enabled = True
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = True
                    frm_sanitarije.RadioButton11.Enabled = True
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton7.Checked = True
                    frm_sanitarije.NumericUpDown7.Value = CInt(kol_san)
                End If
                ' Washing-machine style entries share one enabled set (8, 9, 12), and only the
                ' button named here is checked.
                If naziv_san = "VES_MASINA" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = False
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = False
                    frm_sanitarije.RadioButton6.Enabled = False
                    frm_sanitarije.RadioButton7.Enabled = False
                    frm_sanitarije.RadioButton8.Enabled = True
                    frm_sanitarije.RadioButton9.Enabled = True
                    frm_sanitarije.RadioButton10.Enabled = False
                    frm_sanitarije.RadioButton11.Enabled = False
                    frm_sanitarije.RadioButton12.Enabled = True
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton8.Checked = True
                    frm_sanitarije.NumericUpDown8.Value = CInt(kol_san)
                End If
                If naziv_san = "SUD_MASINA" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = False
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = False
                    frm_sanitarije.RadioButton6.Enabled = False
                    frm_sanitarije.RadioButton7.Enabled = False
                    frm_sanitarije.RadioButton8.Enabled = True
                    frm_sanitarije.RadioButton9.Enabled = True
                    frm_sanitarije.RadioButton10.Enabled = False
                    frm_sanitarije.RadioButton11.Enabled = False
                    frm_sanitarije.RadioButton12.Enabled = True
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton9.Checked = True
                    frm_sanitarije.NumericUpDown9.Value = CInt(kol_san)
                End If
                If naziv_san = "SUDOPER" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = True
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = True
                    frm_sanitarije.RadioButton6.Enabled = True
                    frm_sanitarije.RadioButton7.Enabled = True
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = True
                    frm_sanitarije.RadioButton11.Enabled = True
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton10.Checked = True
                    frm_sanitarije.NumericUpDown10.Value = CInt(kol_san)
                End If
                If naziv_san = "TROCADERO" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = True
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = True
                    frm_sanitarije.RadioButton6.Enabled = True
                    frm_sanitarije.RadioButton7.Enabled = True
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = True
                    frm_sanitarije.RadioButton11.Enabled = True
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton11.Checked = True
                    frm_sanitarije.NumericUpDown11.Value = CInt(kol_san)
                End If
                If naziv_san = "HOLENDER" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = False
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = False
                    frm_sanitarije.RadioButton6.Enabled = False
                    frm_sanitarije.RadioButton7.Enabled = False
                    frm_sanitarije.RadioButton8.Enabled = True
                    frm_sanitarije.RadioButton9.Enabled = True
                    frm_sanitarije.RadioButton10.Enabled = False
                    frm_sanitarije.RadioButton11.Enabled = False
                    frm_sanitarije.RadioButton12.Enabled = True
                    frm_sanitarije.RadioButton13.Enabled = False
                    frm_sanitarije.RadioButton12.Checked = True
                    frm_sanitarije.NumericUpDown12.Value = CInt(kol_san)
                End If
                ' BOJLER is the only branch that leaves button 13 enabled; every other named
                ' branch sets it to False.
                If naziv_san = "BOJLER" Then
                    frm_sanitarije.RadioButton1.Enabled = False
                    frm_sanitarije.RadioButton2.Enabled = False
                    frm_sanitarije.RadioButton3.Enabled = False
                    frm_sanitarije.RadioButton4.Enabled = False
                    frm_sanitarije.RadioButton5.Enabled = False
                    frm_sanitarije.RadioButton6.Enabled = False
                    frm_sanitarije.RadioButton7.Enabled = False
                    frm_sanitarije.RadioButton8.Enabled = False
                    frm_sanitarije.RadioButton9.Enabled = False
                    frm_sanitarije.RadioButton10.Enabled = False
                    frm_sanitarije.RadioButton11.Enabled = False
                    frm_sanitarije.RadioButton12.Enabled = False
                    frm_sanitarije.RadioButton13.Enabled = True
                    frm_sanitarije.RadioButton13.Checked = True
                    frm_sanitarije.NumericUpDown13.Value = CInt(kol_san)
                End If

                ' Err was cleared before the dialog setup, so this only reports failures from the
                ' CInt conversions and spinner assignments above. Exiting here keeps the dialog
                ' from opening with a quantity that was not applied.
                If Err.Number <> 0 Then
                    ed.WriteMessage(vbLf & "Kolicina nije ispravna." & vbLf)
                    Exit Sub
                End If
                ' Blocks until the dialog closes. The method then exits without reading anything
                ' back from the form.
                Application.ShowModalDialog(frm_sanitarije)

                Exit Sub
            ' A cancelled pick and a failed pick both end the command silently; any other status
            ' also falls out of the Select with no action.
            Case PromptStatus.Cancel
                Exit Sub
            Case PromptStatus.Error
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Adds one single-line text to model space and commits it. If any step throws, Finally
    ''' disposes the transaction without a commit, so nothing is added and the exception passes on
    ''' to the caller.
    ''' </summary>
    Sub ispis_teksta_VISINE(ByVal POINTpt As Point3d, ByVal TEKST As String, ByVal ROTACIJA As Double)
        Dim target_db As Database
        Dim doc As Document
        doc = Application.DocumentManager.MdiActiveDocument
        target_db = doc.Database
        Dim acTrans As Transaction
        acTrans = target_db.TransactionManager.StartTransaction
        Dim bt As BlockTable

        Try
            bt = acTrans.GetObject(target_db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            btr = acTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acRot As New DBText
            acRot.SetDatabaseDefaults(target_db)
            ' With middle-center justification the text is anchored at AlignmentPoint, so POINTpt
            ' becomes the center of the text rather than its lower-left corner.
            acRot.HorizontalMode = TextHorizontalMode.TextCenter
            acRot.VerticalMode = TextVerticalMode.TextVerticalMid
            acRot.AlignmentPoint = POINTpt
            ' DBText.Rotation is in radians, so callers must pass ROTACIJA in radians; for
            ' example, Math.PI / 2 turns the text vertical.
            acRot.Rotation = ROTACIJA
            ' The base height of 18 is scaled by the module-wide factor; for example,
            ' TEKST_VEL_TEKSTA = 0.5 gives a height of 9 drawing units.
            acRot.Height = 18 * TEKST_VEL_TEKSTA
            acRot.WidthFactor = TEKST_SIRINA_TEKSTA
            acRot.TextString = TEKST
            ' The layer must already exist in the drawing. Assigning a name missing from the layer
            ' table throws, which ends up in the Finally path with nothing committed.
            acRot.Layer = "SolvoZa_SIMBOLI"
            btr.AppendEntity(acRot)
            acTrans.AddNewlyCreatedDBObject(acRot, True)
            acTrans.Commit()
        Finally
            If acTrans IsNot Nothing Then
                acTrans.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs ukljuci_lejere before opening its own transaction, then appends one closed polyline
    ''' with the given color index and layer to model space. It returns True whenever no exception
    ''' escapes; an exception inside the Using propagates after the transaction is disposed
    ''' uncommitted.
    ''' </summary>
    Public Function NAPRAVI_poliliniju(ByVal POINT3D_1 As Point3d, ByVal POINT3D_2 As Point3d, ByVal POINT3D_3 As Point3d, ByVal POINT3D_4 As Point3d, ByVal BOJA As Integer, ByVal INTdraworder As Integer, ByVal lajer As String)
        ukljuci_lejere()
        ' Lightweight polylines store 2D vertices in their own plane, so each Z is dropped. For
        ' example, (10, 5, 3) becomes vertex (10, 5) in the plane set by Normal and the default
        ' elevation.
        Dim POINT_1 As New Point2d(POINT3D_1.X, POINT3D_1.Y)
        Dim POINT_2 As New Point2d(POINT3D_2.X, POINT3D_2.Y)
        Dim POINT_3 As New Point2d(POINT3D_3.X, POINT3D_3.Y)
        Dim POINT_4 As New Point2d(POINT3D_4.X, POINT3D_4.Y)
        Dim acCurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDwg.TransactionManager.StartTransaction()
            ' Open the Block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDwg.BlockTableId, OpenMode.ForRead)
            ' Open the Block table record Model space for write
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Create a closed Polyline with vertex at selected points
            Dim acPoly As Polyline = New Polyline(4)
            acPoly.SetDatabaseDefaults(acCurDwg)
            ' Setting the normal to the world Z axis puts the 2D vertices in the world XY plane.
            acPoly.Normal = Vector3d.ZAxis
            ' A bulge of 0 makes every segment straight, so the four points give a quadrilateral.
            acPoly.AddVertexAt(0, POINT_1, 0, -1, -1)
            acPoly.AddVertexAt(1, POINT_2, 0, -1, -1)
            acPoly.AddVertexAt(2, POINT_3, 0, -1, -1)
            acPoly.AddVertexAt(3, POINT_4, 0, -1, -1)
            ' Closing adds the segment from the fourth vertex back to the first without repeating
            ' a vertex.
            acPoly.Closed = True
            ' As with the text helper, the layer name must already exist, otherwise this
            ' assignment throws before anything is appended.
            acPoly.Layer = lajer
            acPoly.ColorIndex = BOJA
            Dim objId As ObjectId = acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)
            Dim acDrOrdTbl As ObjectIdCollection = New ObjectIdCollection()
            acDrOrdTbl.Add(objId)
            ' Save the changes and dispose of the transaction
            acTrans.Commit()
            acTrans.Dispose()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Fifteen strings filled by sanitarije from xdata entries 1 to 15, after the decimal
    ''' separators are adjusted. podatak2_form holds the validated name and podatak3_form the
    ''' quantity text. They are never cleared, so they keep the last accepted block's values between
    ''' calls.
    ''' </summary>
    Public podatak1_form As String
    Public podatak2_form As String
    Public podatak3_form As String
    Public podatak4_form As String
    Public podatak5_form As String
    Public podatak6_form As String
    Public podatak7_form As String
    Public podatak8_form As String
    Public podatak9_form As String
    Public podatak10_form As String
    Public podatak11_form As String
    Public podatak12_form As String
    Public podatak13_form As String
    Public podatak14_form As String
    Public podatak15_form As String
End Module
