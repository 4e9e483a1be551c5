' Joins two pipe lines the user picks, one after the other, at the point where their infinite
' extensions cross. For each pipe it reads the values stored under the SolvoZa application in
' XData, moves whichever end is nearer to that point onto it, and passes the new ends, the scaled
' length, the pipe's layer and two of its stored values to ispravi_profil_cijevi_tekst_DULJINA.
' The first pipe is opened in an outer transaction and the second in a nested one started while
' the outer is still open. Edits are saved only when the outer transaction commits, and both
' transactions are held under one document lock. Every exit path that does not fail on missing
' XData calls gasi_lejere when INT_GASI_LEJERE is 1.
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Module Module1_WD


    ''' <summary>
    ''' Trims or extends two picked pipe lines to their common point and redraws each pipe's length
    ''' label from the SolvoZa XData stored on it. Cancelling either pick leaves both pipes unchanged.
    ''' </summary>
    Public Sub CAMFER1()

        ' Runs before either prompt, so it is called even when the user cancels the first pick.
        KREIRAJ_POTREBNE_LEJERE()

        ' Each stored field starts as "0" and keeps that value if the XData buffer ends before
        ' reaching that field's slot. The same fifteen variables are later reused for the second
        ' pipe.
        Dim LN_UBACIVANJA As String = "0"
        Dim LN_NAZIV As String = "0"
        Dim LN_DN As String = "0"
        Dim LN_DN_CIJEVI As String = "0"
        Dim LN_ZIDNI_NAZIV As String = "0"
        Dim LN_TIP_STEZNIKA As String = "0"
        Dim LN_VALJKASTI_IZLAZ As String = "0"
        Dim LN_GRANA_SIBER As String = "0"
        Dim LN_NEMA_IZLAZ As String = "0"
        Dim LN_GRANA_PRELAZ As String = "0"
        Dim LN_KOLICINA As String = "0"
        Dim LN_DULJINA As String = "0"
        Dim LN_KOTA As String = "0"
        Dim LN_UPUSTENA_VISINA As String = "0"
        Dim LN_PODIGNUTA_VISINA As String = "0"

        ' Works on the drawing that is active when the command starts. Both the prompts and the
        ' database edits go through this document.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim peo As New PromptEntityOptions(vbLf + "Oznacite prvu cijev:")

        peo.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)

        ' Passing True makes the filter match Line exactly, so subclasses of Line and all other
        ' entity types are refused with the reject message.
        peo.AddAllowedClass(GetType(Line), True)

        ' The result is held as Object, so status and objectid below are resolved by late binding
        ' at run time rather than through the PromptEntityResult type.
        Dim dobioObjekat As Object = acDoc.Editor.GetEntity(peo)

        ' Only OK continues. Cancel, Error and any other status go to their own branch, which
        ' calls gasi_lejere when INT_GASI_LEJERE is 1 and returns without opening a transaction.
        Select Case dobioObjekat.status
            Case PromptStatus.OK
                ' The lock covers both the outer and the nested transaction. It is released by
                ' this Using only after both have finished or been disposed.
                Using acLockDoc As DocumentLock = acDoc.LockDocument()
                    Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                        ' ObjectId.GetObject opens through the top transaction, which is acTrans
                        ' at this point. Writes to ent therefore last only if acTrans commits,
                        ' even when they are made while the nested transaction is active.
                        Dim acEnt As Entity = dobioObjekat.objectid.getobject(OpenMode.ForWrite)
                        ' The prompt filter already admits only Line, so this test mainly guards
                        ' the implicit cast to Line below. If it ever failed, control would fall
                        ' straight to the final layer check.
                        If TypeOf acEnt Is Line Then
                            Dim ent As Line
                            ent = acEnt

                            Dim acRegAppTbl As RegAppTable
                            acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                            Dim acReg As String = "SolvoZa"
                            ' Ensures the SolvoZa application name exists in this drawing. The
                            ' record is created inside acTrans, so it is kept only if acTrans
                            ' commits.
                            If Not acRegAppTbl.Has(acReg) Then
                                ' The table was opened ForRead, and it must be upgraded to write
                                ' before a record can be added to it.
                                acRegAppTbl.UpgradeOpen()

                                Dim acRegAppTblRec As New RegAppTableRecord
                                acRegAppTblRec.Name = acReg
                                acRegAppTbl.Add(acRegAppTblRec)
                                ' Registers the new record with acTrans so that the transaction
                                ' owns it and closes it when it ends.
                                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                            End If
                            Dim brojac As Integer = 0
                            ' This returns Nothing when the line carries no XData under SolvoZa.
                            ' When data is present, the buffer starts with the application-name
                            ' entry.
                            Dim oRb As ResultBuffer = acEnt.GetXDataForApplication("SolvoZa")
                            ' Without SolvoZa XData the command stops before the second pick.
                            ' Disposing the transaction uncommitted also drops an application name
                            ' registered just above. Layers are not switched off on this path.
                            If oRb Is Nothing Then
                                acRegAppTbl.Dispose()
                                acTrans.Dispose()

                                Exit Sub
                            End If

                            Dim rbItem As TypedValue
                            ' Values are mapped by position. Slot 0 is the application-name entry
                            ' and is skipped; slots 1 to 15 fill the LN_ fields in order, and
                            ' anything past slot 15 is ignored. For example, a buffer holding the
                            ' name plus 12 values fills the fields up to LN_DULJINA, while LN_KOTA
                            ' and the two height fields stay "0".
                            For Each rbItem In oRb


                                ' Each value is stored with Value.ToString, so numbers are turned
                                ' into text using the current culture before the separator swap
                                ' below.
                                If brojac = 1 Then
                                    LN_UBACIVANJA = rbItem.Value.ToString
                                End If
                                If brojac = 2 Then
                                    LN_NAZIV = rbItem.Value.ToString
                                End If
                                If brojac = 3 Then
                                    LN_DN = rbItem.Value.ToString
                                End If
                                If brojac = 4 Then
                                    LN_DN_CIJEVI = rbItem.Value.ToString
                                End If
                                If brojac = 5 Then
                                    LN_ZIDNI_NAZIV = rbItem.Value.ToString
                                End If
                                If brojac = 6 Then
                                    LN_TIP_STEZNIKA = rbItem.Value.ToString
                                End If
                                If brojac = 7 Then
                                    LN_VALJKASTI_IZLAZ = rbItem.Value.ToString
                                End If
                                If brojac = 8 Then
                                    LN_GRANA_SIBER = rbItem.Value.ToString
                                End If
                                If brojac = 9 Then
                                    LN_NEMA_IZLAZ = rbItem.Value.ToString
                                End If
                                If brojac = 10 Then
                                    LN_GRANA_PRELAZ = rbItem.Value.ToString
                                End If
                                If brojac = 11 Then
                                    LN_KOLICINA = rbItem.Value.ToString
                                End If
                                If brojac = 12 Then
                                    LN_DULJINA = rbItem.Value.ToString
                                End If
                                If brojac = 13 Then
                                    LN_KOTA = rbItem.Value.ToString
                                End If
                                If brojac = 14 Then
                                    LN_UPUSTENA_VISINA = rbItem.Value.ToString
                                End If
                                If brojac = 15 Then
                                    LN_PODIGNUTA_VISINA = rbItem.Value.ToString
                                End If



                                ' The counter advances for every item, including the skipped slot
                                ' 0, so it always matches the item's position in the buffer.
                                brojac = brojac + 1
                            Next
                            Dim pomocnavarijabla = 0.6
                            ' Double.ToString follows the current culture, so the second character
                            ' of 0.6 is the decimal separator in use ("0.6" or "0,6"). Stored
                            ' values are rewritten to that separator so that later number parsing
                            ' matches this machine. Under any other separator neither block runs.
                            ' The swap hits every field, text fields included, except that the
                            ' pipe code LN_UBACIVANJA, which names its labels, keeps its dots under
                            ' a comma culture.
                            If Mid((pomocnavarijabla.ToString), 2, 1) = "." Then
                                LN_UBACIVANJA = LN_UBACIVANJA.Replace(",", ".")
                                LN_NAZIV = LN_NAZIV.Replace(",", ".")
                                LN_DN = LN_DN.Replace(",", ".")
                                LN_DN_CIJEVI = LN_DN_CIJEVI.Replace(",", ".")
                                LN_ZIDNI_NAZIV = LN_ZIDNI_NAZIV.Replace(",", ".")
                                LN_TIP_STEZNIKA = LN_TIP_STEZNIKA.Replace(",", ".")
                                LN_VALJKASTI_IZLAZ = LN_VALJKASTI_IZLAZ.Replace(",", ".")
                                LN_GRANA_SIBER = LN_GRANA_SIBER.Replace(",", ".")
                                LN_NEMA_IZLAZ = LN_NEMA_IZLAZ.Replace(",", ".")
                                LN_GRANA_PRELAZ = LN_GRANA_PRELAZ.Replace(",", ".")
                                LN_KOLICINA = LN_KOLICINA.Replace(",", ".")
                                LN_DULJINA = LN_DULJINA.Replace(",", ".")
                                LN_KOTA = LN_KOTA.Replace(",", ".")
                                LN_UPUSTENA_VISINA = LN_UPUSTENA_VISINA.Replace(",", ".")
                                LN_PODIGNUTA_VISINA = LN_PODIGNUTA_VISINA.Replace(",", ".")
                            End If
                            If Mid((pomocnavarijabla.ToString), 2, 1) = "," Then
                                LN_NAZIV = LN_NAZIV.Replace(".", ",")
                                LN_DN = LN_DN.Replace(".", ",")
                                LN_DN_CIJEVI = LN_DN_CIJEVI.Replace(".", ",")
                                LN_ZIDNI_NAZIV = LN_ZIDNI_NAZIV.Replace(".", ",")
                                LN_TIP_STEZNIKA = LN_TIP_STEZNIKA.Replace(".", ",")
                                LN_VALJKASTI_IZLAZ = LN_VALJKASTI_IZLAZ.Replace(".", ",")
                                LN_GRANA_SIBER = LN_GRANA_SIBER.Replace(".", ",")
                                LN_NEMA_IZLAZ = LN_NEMA_IZLAZ.Replace(".", ",")
                                LN_GRANA_PRELAZ = LN_GRANA_PRELAZ.Replace(".", ",")
                                LN_KOLICINA = LN_KOLICINA.Replace(".", ",")
                                LN_DULJINA = LN_DULJINA.Replace(".", ",")
                                LN_KOTA = LN_KOTA.Replace(".", ",")
                                LN_UPUSTENA_VISINA = LN_UPUSTENA_VISINA.Replace(".", ",")
                                LN_PODIGNUTA_VISINA = LN_PODIGNUTA_VISINA.Replace(".", ",")
                            End If

                            ' The first pipe's insertion value and diameter are kept here because
                            ' the same LN_ fields are reused and overwritten when the second pipe
                            ' is read.
                            Dim stringpomocni As String
                            stringpomocni = LN_UBACIVANJA
                            Dim dnCijeviPrve As String = LN_DN_CIJEVI
                            ' The second prompt is issued while the first line is still open for
                            ' write and the document is locked. The outer transaction stays open
                            ' until the second pick is handled.
                            Dim peo1 As New PromptEntityOptions(vbLf + "Oznacite drugu cijev:")

                            peo1.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)

                            ' Same exact-Line filter as for the first pick.
                            peo1.AddAllowedClass(GetType(Line), True)

                            Dim dobioObjekat1 As Object = acDoc.Editor.GetEntity(peo1)

                            ' The branches for Cancel, Error and other statuses return from inside
                            ' both outer Using blocks. acTrans is then disposed without a commit,
                            ' so the first pipe is also left unedited.
                            Select Case dobioObjekat1.status
                                Case PromptStatus.OK

                                    ' This transaction is nested inside acTrans. Its commit only
                                    ' merges into the outer transaction, and nothing reaches the
                                    ' database until acTrans commits. No second lock is needed
                                    ' because the outer lock is still held.
                                    Using acTrans1 As Transaction = acCurDb.TransactionManager.StartTransaction()
                                        ' GetObject now opens through acTrans1, which is the top
                                        ' transaction at this point. If the same line is picked
                                        ' twice, this returns the object already open in acTrans.
                                        Dim acEnt1 As Entity = dobioObjekat1.objectid.getobject(OpenMode.ForWrite)
                                        If TypeOf acEnt1 Is Line Then

                                            Dim ent1 As Line
                                            ent1 = acEnt1

                                            Dim acRegAppTbl1 As RegAppTable
                                            acRegAppTbl1 = acTrans1.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                                            ' An application name added by the first block is
                                            ' already visible here through the still-open outer
                                            ' transaction, so in that case this test is false.
                                            If Not acRegAppTbl1.Has(acReg) Then
                                                acRegAppTbl1.UpgradeOpen()

                                                Dim acRegAppTblRec1 As New RegAppTableRecord
                                                acRegAppTblRec1.Name = acReg
                                                acRegAppTbl1.Add(acRegAppTblRec1)
                                                acTrans1.AddNewlyCreatedDBObject(acRegAppTblRec1, True)
                                            End If
                                            ' The counter is reset so that slot numbering starts
                                            ' again for the second buffer. Any slot that is
                                            ' missing on the second pipe leaves that field holding
                                            ' the first pipe's value, not "0".
                                            brojac = 0
                                            Dim oRb1 As ResultBuffer = acEnt1.GetXDataForApplication("SolvoZa")
                                            ' Exiting here disposes acTrans1 and then, through the
                                            ' outer Using, disposes acTrans without a commit.
                                            ' Neither pipe is changed, and gasi_lejere is not
                                            ' called on this path.
                                            If oRb1 Is Nothing Then
                                                acRegAppTbl1.Dispose()
                                                acTrans1.Dispose()

                                                Exit Sub
                                            End If

                                            ' Uses the same positional mapping as the first pipe:
                                            ' slot 0 is skipped and slots 1 to 15 fill the fields.
                                            For Each rbItem1 As TypedValue In oRb1


                                                If brojac = 1 Then
                                                    LN_UBACIVANJA = rbItem1.Value.ToString
                                                End If
                                                If brojac = 2 Then
                                                    LN_NAZIV = rbItem1.Value.ToString
                                                End If
                                                If brojac = 3 Then
                                                    LN_DN = rbItem1.Value.ToString
                                                End If
                                                If brojac = 4 Then
                                                    LN_DN_CIJEVI = rbItem1.Value.ToString
                                                End If
                                                If brojac = 5 Then
                                                    LN_ZIDNI_NAZIV = rbItem1.Value.ToString
                                                End If
                                                If brojac = 6 Then
                                                    LN_TIP_STEZNIKA = rbItem1.Value.ToString
                                                End If
                                                If brojac = 7 Then
                                                    LN_VALJKASTI_IZLAZ = rbItem1.Value.ToString
                                                End If
                                                If brojac = 8 Then
                                                    LN_GRANA_SIBER = rbItem1.Value.ToString
                                                End If
                                                If brojac = 9 Then
                                                    LN_NEMA_IZLAZ = rbItem1.Value.ToString
                                                End If
                                                If brojac = 10 Then
                                                    LN_GRANA_PRELAZ = rbItem1.Value.ToString
                                                End If
                                                If brojac = 11 Then
                                                    LN_KOLICINA = rbItem1.Value.ToString
                                                End If
                                                If brojac = 12 Then
                                                    LN_DULJINA = rbItem1.Value.ToString
                                                End If
                                                If brojac = 13 Then
                                                    LN_KOTA = rbItem1.Value.ToString
                                                End If
                                                If brojac = 14 Then
                                                    LN_UPUSTENA_VISINA = rbItem1.Value.ToString
                                                End If
                                                If brojac = 15 Then
                                                    LN_PODIGNUTA_VISINA = rbItem1.Value.ToString
                                                End If

                                                brojac = brojac + 1
                                            Next
                                            ' Applies the same culture-based separator rewrite to
                                            ' the second pipe's values, with the same exception
                                            ' for LN_UBACIVANJA under a comma culture.
                                            If Mid((pomocnavarijabla.ToString), 2, 1) = "." Then
                                                LN_UBACIVANJA = LN_UBACIVANJA.Replace(",", ".")
                                                LN_NAZIV = LN_NAZIV.Replace(",", ".")
                                                LN_DN = LN_DN.Replace(",", ".")
                                                LN_DN_CIJEVI = LN_DN_CIJEVI.Replace(",", ".")
                                                LN_ZIDNI_NAZIV = LN_ZIDNI_NAZIV.Replace(",", ".")
                                                LN_TIP_STEZNIKA = LN_TIP_STEZNIKA.Replace(",", ".")
                                                LN_VALJKASTI_IZLAZ = LN_VALJKASTI_IZLAZ.Replace(",", ".")
                                                LN_GRANA_SIBER = LN_GRANA_SIBER.Replace(",", ".")
                                                LN_NEMA_IZLAZ = LN_NEMA_IZLAZ.Replace(",", ".")
                                                LN_GRANA_PRELAZ = LN_GRANA_PRELAZ.Replace(",", ".")
                                                LN_KOLICINA = LN_KOLICINA.Replace(",", ".")
                                                LN_DULJINA = LN_DULJINA.Replace(",", ".")
                                                LN_KOTA = LN_KOTA.Replace(",", ".")
                                                LN_UPUSTENA_VISINA = LN_UPUSTENA_VISINA.Replace(",", ".")
                                                LN_PODIGNUTA_VISINA = LN_PODIGNUTA_VISINA.Replace(",", ".")
                                            End If
                                            If Mid((pomocnavarijabla.ToString), 2, 1) = "," Then
                                                LN_NAZIV = LN_NAZIV.Replace(".", ",")
                                                LN_DN = LN_DN.Replace(".", ",")
                                                LN_DN_CIJEVI = LN_DN_CIJEVI.Replace(".", ",")
                                                LN_ZIDNI_NAZIV = LN_ZIDNI_NAZIV.Replace(".", ",")
                                                LN_TIP_STEZNIKA = LN_TIP_STEZNIKA.Replace(".", ",")
                                                LN_VALJKASTI_IZLAZ = LN_VALJKASTI_IZLAZ.Replace(".", ",")
                                                LN_GRANA_SIBER = LN_GRANA_SIBER.Replace(".", ",")
                                                LN_NEMA_IZLAZ = LN_NEMA_IZLAZ.Replace(".", ",")
                                                LN_GRANA_PRELAZ = LN_GRANA_PRELAZ.Replace(".", ",")
                                                LN_KOLICINA = LN_KOLICINA.Replace(".", ",")
                                                LN_DULJINA = LN_DULJINA.Replace(".", ",")
                                                LN_KOTA = LN_KOTA.Replace(".", ",")
                                                LN_UPUSTENA_VISINA = LN_UPUSTENA_VISINA.Replace(".", ",")
                                                LN_PODIGNUTA_VISINA = LN_PODIGNUTA_VISINA.Replace(".", ",")
                                            End If
                                            Dim stringpomocni1 As String
                                            ' Holds the second pipe's insertion value, mirroring
                                            ' stringpomocni for the first pipe. LN_DN_CIJEVI now
                                            ' holds the second pipe's diameter and is passed
                                            ' directly below.
                                            stringpomocni1 = LN_UBACIVANJA

                                            Dim presjecnaTocka As New Point3dCollection()

                                            ' ExtendBoth treats both segments as unbounded lines,
                                            ' so a crossing point is found even if neither segment
                                            ' reaches it. Parallel or non-meeting lines add no
                                            ' point.
                                            ent1.IntersectWith(ent, Autodesk.AutoCAD.DatabaseServices.Intersect.ExtendBoth, presjecnaTocka, IntPtr.Zero, IntPtr.Zero)
                                            ' When no point is found, neither line is moved and no
                                            ' label call is made. Both transactions still commit
                                            ' below, so only a newly registered application name
                                            ' would be saved.
                                            If presjecnaTocka.Count > 0 Then
                                                ' Two straight lines meet at most once, so only the
                                                ' first point is used.
                                                Dim p As Point3d = presjecnaTocka(0)
                                                Dim d As Double
                                                Dim d1 As Double
                                                Dim pomLine As Autodesk.AutoCAD.Geometry.Point3d = ent.StartPoint
                                                ' Distances here are measured in the XY plane only;
                                                ' Z differences are ignored when choosing which end
                                                ' to move.
                                                d = Math.Pow(pomLine.X - p.X, 2)
                                                d1 = Math.Pow(pomLine.Y - p.Y, 2)
                                                Dim duzinaPomProfila As Double = Math.Sqrt(d + d1)
                                                Dim d3 As Double
                                                Dim d2 As Double
                                                Dim pomLine1 As Autodesk.AutoCAD.Geometry.Point3d = ent.EndPoint
                                                d2 = Math.Pow(pomLine1.X - p.X, 2)
                                                d3 = Math.Pow(pomLine1.Y - p.Y, 2)
                                                Dim duzinaPomProfila1 As Double = Math.Sqrt(d2 + d3)
                                                ' The end nearer to p is moved onto it, which trims
                                                ' or extends the pipe. With start (0,0), end (10,0)
                                                ' and p at (12,0), the distances are 12 and 2, so
                                                ' EndPoint becomes (12,0) and the pipe is extended.
                                                ' With p at (4,0), the distances are 4 and 6, so
                                                ' StartPoint moves and the pipe is trimmed to run
                                                ' from 4 to 10. When the distances are equal,
                                                ' EndPoint is moved.
                                                If duzinaPomProfila < duzinaPomProfila1 Then
                                                    ent.StartPoint = p
                                                Else
                                                    ent.EndPoint = p
                                                End If
                                                Dim d4 As Double
                                                Dim d5 As Double
                                                d4 = Math.Pow(ent.StartPoint.X - ent.EndPoint.X, 2)
                                                d5 = Math.Pow(ent.StartPoint.Y - ent.EndPoint.Y, 2)
                                                ' The length is recomputed in XY from the updated
                                                ' ends, so it reflects the trim or extension just
                                                ' applied.
                                                Dim duzinaProfil As Double = Math.Sqrt(d4 + d5)
                                                ' Passes the first pipe's saved diameter and
                                                ' insertion value rather than the LN_ fields, which
                                                ' now hold the second pipe's data. The length is
                                                ' scaled by 0.01, so a pipe 250 units long is passed
                                                ' as 2.5.
                                                ispravi_profil_cijevi_tekst_DULJINA(ent.StartPoint, ent.EndPoint, duzinaProfil * 0.01, dnCijeviPrve, ent.Layer, stringpomocni)
                                                Dim d6 As Double
                                                Dim d7 As Double
                                                Dim pomLine3 As Autodesk.AutoCAD.Geometry.Point3d = ent1.StartPoint
                                                d6 = Math.Pow(pomLine3.X - p.X, 2)
                                                d7 = Math.Pow(pomLine3.Y - p.Y, 2)
                                                Dim duzinaPomProfila2 As Double = Math.Sqrt(d6 + d7)
                                                Dim d8 As Double
                                                Dim d9 As Double
                                                Dim pomLine4 As Autodesk.AutoCAD.Geometry.Point3d = ent1.EndPoint
                                                d8 = Math.Pow(pomLine4.X - p.X, 2)
                                                d9 = Math.Pow(pomLine4.Y - p.Y, 2)
                                                Dim duzinaPomProfila3 As Double = Math.Sqrt(d8 + d9)
                                                ' Uses the same nearest-end rule as for the first
                                                ' pipe, again with EndPoint moved when the distances
                                                ' are equal.
                                                If duzinaPomProfila2 < duzinaPomProfila3 Then
                                                    ent1.StartPoint = p

                                                Else
                                                    ent1.EndPoint = p
                                                End If

                                                Dim d10 As Double
                                                Dim d11 As Double
                                                d10 = Math.Pow(ent1.StartPoint.X - ent1.EndPoint.X, 2)
                                                d11 = Math.Pow(ent1.StartPoint.Y - ent1.EndPoint.Y, 2)
                                                ' The second pipe's XY length after the move. For
                                                ' example, ends at (12,0) and (12,8) give 8, which
                                                ' is passed as 0.08.
                                                Dim duzinaProfil1 As Double = Math.Sqrt(d10 + d11)

                                                ' Passes the second pipe's own diameter and
                                                ' insertion value, both read after the LN_ fields
                                                ' were refilled from its XData.
                                                ispravi_profil_cijevi_tekst_DULJINA(ent1.StartPoint, ent1.EndPoint, duzinaProfil1 * 0.01, LN_DN_CIJEVI, ent1.Layer, stringpomocni1)

                                            End If
                                            ' Merges the nested changes, including the edit to
                                            ' ent1, into acTrans. They still depend on the commit
                                            ' of acTrans further down.
                                            acTrans1.Commit()
                                            acTrans1.Dispose()


                                        End If
                                    End Using
                                ' The second pick was cancelled. Both Using blocks unwind without
                                ' any commit, so neither pipe changes.
                                Case PromptStatus.Cancel
                                    If INT_GASI_LEJERE = 1 Then
                                        gasi_lejere()
                                    End If
                                    Exit Sub

                                Case PromptStatus.Error
                                    If INT_GASI_LEJERE = 1 Then
                                        gasi_lejere()
                                    End If
                                    Exit Sub

                                Case Else
                                    If INT_GASI_LEJERE = 1 Then
                                        gasi_lejere()
                                    End If
                                    Exit Sub

                            End Select
                            ' Only this commit saves the new end points of both lines, the
                            ' application name if it was added, and whatever
                            ' ispravi_profil_cijevi_tekst_DULJINA wrote through these
                            ' transactions.
                            acTrans.Commit()
                            acTrans.Dispose()
                        End If


                    End Using
                End Using


            ' The first pick was cancelled before any transaction was opened, so nothing in the
            ' drawing is touched apart from what KREIRAJ_POTREBNE_LEJERE already did.
            Case PromptStatus.Cancel
                If INT_GASI_LEJERE = 1 Then
                    gasi_lejere()
                End If
                Exit Sub

            Case PromptStatus.Error
                If INT_GASI_LEJERE = 1 Then
                    gasi_lejere()
                End If
                Exit Sub

            Case Else
                If INT_GASI_LEJERE = 1 Then
                    gasi_lejere()
                End If
                Exit Sub


        End Select


        ' Reached after a successful run, or when the type test on the first entity fails. It uses
        ' the same INT_GASI_LEJERE condition as the early exits.
        If INT_GASI_LEJERE = 1 Then
            gasi_lejere()
        End If


    End Sub

End Module
