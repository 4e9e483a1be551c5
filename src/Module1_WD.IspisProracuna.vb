' Draws a fixture-load summary table into model space from values stored as WDproracun XData on a
' block reference the user picks. The single routine reads positional XData values into strings
' and converts their decimal separator to the current culture's. It then asks for an insertion
' point and groups the semicolon-separated fixture names and unit values into rows with counts and
' sums. Lines and DBText are appended for a header, one row per group and four summary rows:
' total, pipe velocity, flow and chosen profile. Everything is created in one transaction that is
' committed only at the end, so leaving early on missing XData or a cancelled point discards all
' of it, including a newly registered application name.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Newtonsoft.Json

Imports ac = Autodesk.AutoCAD.ApplicationServices.Application

Partial Module Module1_WD
   ''' <summary>
   ''' Needs an active document. It returns without drawing anything if the entity pick is not OK,
   ''' if the block has no WDproracun XData, or if the point prompt is cancelled.
   ''' </summary>
   Public Sub ispisproracuna()
      ' Left at its default of 0, so the first XData entry (position 0, which
      ' GetXDataForApplication returns as the application name) matches none of the assignments
      ' below. Positions above 15 are read but ignored.
      Dim brojac As Integer

      ' Every value defaults to "0", so XData with too few entries leaves the rest at "0". With D
      ' and Nj both at "0", the table gets a single row named "0" with count 1 and sum 0.
      Dim Qc As String = "0" 'Qc..Q vodove
      Dim Qs As String = "0"
      Dim D As String = "0"
      Dim Nj As String = "0"
      Dim U As String = "0"
      Dim V As String = "0"
      Dim Dn As String = "0"
      Dim D_q As String = "0" 'D_q..D odsisni vodovi
      Dim Dn_q As String = "0"
      Dim V_odsisni As String = "0"
      Dim F_potrebno As String = "0"
      Dim F_stvarno As String = "0"
      Dim V_min As String = "0"
      Dim R_max As String = "0"
      Dim Ostalo As String = "0"

      ' Parallel lists: index k means the same table row in all four. nazivi holds the name, J_Q
      ' the unit value as text, komada the count and J_U the running sum of unit values.
      Dim nazivi As New List(Of String)
      Dim J_Q As New List(Of String)
      Dim komada As New List(Of Double)
      Dim J_U As New List(Of Double)

      Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
      Dim db As Database = doc.Database

      'biranje oznake protoka
      Dim entOpt As New PromptEntityOptions(vbLf & "Oznacite oznaku protoka:")
      Dim ed As Editor = doc.Editor
      entOpt.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
      ' The True argument requests an exact class match, so only BlockReference itself can be
      ' picked.
      entOpt.AddAllowedClass(GetType(BlockReference), True)
      Dim entRes As Object = ed.GetEntity(entOpt)
      Dim s As Object = entRes.status

      ' Only an OK pick leads to drawing; the Cancel and Error branches at the end are empty.
      If s = PromptStatus.OK Then


         Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Model space is opened for write because every line and text below is appended to it.
            Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pl As Entity = entRes.objectid.getobject(OpenMode.ForWrite)

            If TypeOf pl Is BlockReference Then
               Dim rat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)

               ' The application name is registered inside the transaction, so it is kept only if
               ' the Commit at the end is reached.
               If rat.Has("WDproracun") = False Then
                  rat.UpgradeOpen()
                  Dim rar As New RegAppTableRecord With {
                        .Name = "WDproracun"
                    }
                  rat.Add(rar)
                  trans.AddNewlyCreatedDBObject(rar, True)
               End If


               Dim xd As ResultBuffer = pl.GetXDataForApplication("WDproracun")
               Dim rb As ResultBuffer
               Dim tv As TypedValue

               ' Disposing the transaction without committing aborts it, which also discards any
               ' application name registered just above.
               If xd Is Nothing Then
                  rat.Dispose()
                  trans.Dispose()
                  Exit Sub
               End If

               rb = xd
               ' Each value's meaning depends only on its position in the XData, so the order in
               ' which the values were written must match the brojac numbers below.
               Dim en As ResultBufferEnumerator = rb.GetEnumerator()
               Do While (en.MoveNext())
                  tv = en.Current
                  If brojac = 1 Then Qc = tv.Value.ToString
                  If brojac = 2 Then Qs = tv.Value.ToString
                  If brojac = 3 Then D = tv.Value.ToString
                  If brojac = 4 Then Nj = tv.Value.ToString
                  If brojac = 5 Then U = tv.Value.ToString
                  If brojac = 6 Then V = tv.Value.ToString
                  If brojac = 7 Then Dn = tv.Value.ToString
                  If brojac = 8 Then D_q = tv.Value.ToString
                  If brojac = 9 Then Dn_q = tv.Value.ToString
                  If brojac = 10 Then V_odsisni = tv.Value.ToString
                  If brojac = 11 Then F_potrebno = tv.Value.ToString
                  If brojac = 12 Then F_stvarno = tv.Value.ToString
                  If brojac = 13 Then V_min = tv.Value.ToString
                  If brojac = 14 Then R_max = tv.Value.ToString
                  If brojac = 15 Then Ostalo = tv.Value.ToString


                  brojac += 1
               Loop

               ' DecimalSeparator.ToString formats with the current culture, so its second
               ' character is that culture's decimal separator: "0.6" gives "." and "0,6" gives
               ' ",".
               Dim DecimalSeparator = 0.6

               ' Rewrites commas as dots when the culture uses a dot, so that the CType to Double
               ' conversions below parse correctly. For example, "0,45" becomes "0.45".
               If Mid(DecimalSeparator.ToString, 2, 1) = "." Then
                  Qc = Qc.Replace(",", ".")
                  Qs = Qs.Replace(",", ".")
                  D = D.Replace(",", ".")
                  Nj = Nj.Replace(",", ".")
                  U = U.Replace(",", ".")
                  V = V.Replace(",", ".")
                  Dn = Dn.Replace(",", ".")
                  D_q = D_q.Replace(",", ".")
                  Dn_q = Dn_q.Replace(",", ".")
                  V_odsisni = V_odsisni.Replace(",", ".")
                  F_potrebno = F_potrebno.Replace(",", ".")
                  F_stvarno = F_stvarno.Replace(",", ".")
                  V_min = V_min.Replace(",", ".")
                  R_max = R_max.Replace(",", ".")
                  Ostalo = Ostalo.Replace(",", ".")

               End If

               ' The reverse case: with a comma culture, "0.45" becomes "0,45" before CType parses
               ' it.
               If Mid(DecimalSeparator.ToString, 2, 1) = "," Then
                  Qc = Qc.Replace(".", ",")
                  Qs = Qs.Replace(".", ",")
                  D = D.Replace(".", ",")
                  Nj = Nj.Replace(".", ",")
                  U = U.Replace(".", ",")
                  V = V.Replace(".", ",")
                  Dn = Dn.Replace(".", ",")
                  D_q = D_q.Replace(".", ",")
                  Dn_q = Dn_q.Replace(".", ",")
                  V_odsisni = V_odsisni.Replace(".", ",")
                  F_potrebno = F_potrebno.Replace(".", ",")
                  F_stvarno = F_stvarno.Replace(".", ",")
                  V_min = V_min.Replace(".", ",")
                  R_max = R_max.Replace(".", ",")
                  Ostalo = Ostalo.Replace(".", ",")

               End If

               'Reference point
               Dim ppko As New PromptPointOptions("")
               ppko.Message = vbLf & "Oznacite gornju lijevu tocku ubacaja proracuna: "
               ppko.UseBasePoint = False
               Dim ppres As PromptPointResult
               ppres = doc.Editor.GetPoint(ppko)
               Dim pr As Point3d = ppres.Value
               ' Z is forced to 0 so that the table is drawn in the XY plane whatever elevation
               ' was picked.
               Dim p As Point3d = New Point3d(pr.X, pr.Y, 0)
               ' Exit Sub leaves the Using block, and the uncommitted transaction is then aborted
               ' on dispose.
               If ppres.Status = PromptStatus.Cancel Then Exit Sub

               ' p, p2, p3 and p1 are the corners of a header band 1370 wide and 50 high. The row
               ' texts below use p.Y minus multiples of 100, which pairs with the 100-unit line
               ' offsets along kut270.
               Dim p1 As Point3d = PolarPoint(p, kut270, 50)
               Dim p2 As Point3d = PolarPoint(p, kut0, 1370)
               Dim p3 As Point3d = PolarPoint(p2, kut270, 50)
               '1.
               Dim l1 As Line = New Line(p, p2)
               l1.SetDatabaseDefaults(db)
               l1.Visible = True
               l1.ColorIndex = 7
               btr.AppendEntity(l1)
               trans.AddNewlyCreatedDBObject(l1, True)

               Dim l2 As Line = New Line(p, p1)
               l2.SetDatabaseDefaults(db)
               l2.Visible = True
               l2.ColorIndex = 7
               btr.AppendEntity(l2)
               trans.AddNewlyCreatedDBObject(l2, True)

               Dim l3 As Line = New Line(p3, p2)
               l3.SetDatabaseDefaults(db)
               l3.Visible = True
               l3.ColorIndex = 7
               btr.AppendEntity(l3)
               trans.AddNewlyCreatedDBObject(l3, True)

               Dim l4 As Line = New Line(p1, p3)
               l4.SetDatabaseDefaults(db)
               l4.Visible = True
               l4.ColorIndex = 7
               btr.AppendEntity(l4)
               trans.AddNewlyCreatedDBObject(l4, True)
               '2.
               '"DIMENZIONIRANJE" TEXT
               Dim sText As String = "DIMENZIONIRANJE PREMA BRIKS-u"
               ' The title is left-aligned 10 units right of and 25 units below the pick point,
               ' which puts it mid-height in the 50-high band. ACI colour 3 is green.
               Dim tpoint As Point3d = New Point3d(p.X + 10, p.Y - 25, 0)
               Dim text2 As New DBText
               text2.SetDatabaseDefaults(db)
               With text2
                  .HorizontalMode = TextHorizontalMode.TextLeft
                  .VerticalMode = TextVerticalMode.TextVerticalMid
                  .AlignmentPoint = tpoint
                  .Rotation = 0
                  .Height = 18
                  .WidthFactor = 0.8
                  .TextString = sText
               End With
               text2.ColorIndex = 3
               btr.AppendEntity(text2)
               trans.AddNewlyCreatedDBObject(text2, True)

               'tekst nazivi                                            
               Dim tpoint1 As Point3d = New Point3d(p.X + 250, p.Y - 100, 0)
               Dim text3 As New DBText
               text3.SetDatabaseDefaults(db)
               With text3
                  .HorizontalMode = TextHorizontalMode.TextCenter
                  .VerticalMode = TextVerticalMode.TextVerticalMid
                  .AlignmentPoint = tpoint1
                  .Rotation = 0
                  .Height = 25
                  .WidthFactor = 0.8
                  .TextString = "NAZIV SANITARIJE/UREDAJA"
               End With
               text3.ColorIndex = 7
               btr.AppendEntity(text3)
               trans.AddNewlyCreatedDBObject(text3, True)


               Dim p1top As Point3d = PolarPoint(tpoint1, kut0, 400)
               'tekst komada
               Dim text4top As New DBText
               text4top.SetDatabaseDefaults(db)
               With text4top
                  .HorizontalMode = TextHorizontalMode.TextCenter
                  .VerticalMode = TextVerticalMode.TextVerticalMid
                  .AlignmentPoint = p1top
                  .Rotation = 0
                  .Height = 25
                  .WidthFactor = 0.8
                  .TextString = "KOMADA"
               End With
               text4top.ColorIndex = 7
               btr.AppendEntity(text4top)
               trans.AddNewlyCreatedDBObject(text4top, True)

               'tekst J.O.
               Dim p2top As Point3d = PolarPoint(p1top, kut0, 300)
               Dim Text5top As New DBText
               Text5top.SetDatabaseDefaults(db)
               With Text5top
                  .HorizontalMode = TextHorizontalMode.TextCenter
                  .VerticalMode = TextVerticalMode.TextVerticalMid
                  .AlignmentPoint = p2top
                  .Rotation = 0
                  .Height = 25
                  .WidthFactor = 0.8
                  .TextString = "J.O."
               End With
               Text5top.ColorIndex = 7
               btr.AppendEntity(Text5top)
               trans.AddNewlyCreatedDBObject(Text5top, True)


               'tekst SUMA J.O.
               Dim p3top As Point3d = PolarPoint(p2top, kut0, 300)
               Dim Text6top As New DBText
               Text6top.SetDatabaseDefaults(db)
               With Text6top
                  .HorizontalMode = TextHorizontalMode.TextCenter
                  .VerticalMode = TextVerticalMode.TextVerticalMid
                  .AlignmentPoint = p3top
                  .Rotation = 0
                  .Height = 25
                  .WidthFactor = 0.8
                  .TextString = "SUMA J.O."
               End With
               Text6top.ColorIndex = 7
               btr.AppendEntity(Text6top)
               trans.AddNewlyCreatedDBObject(Text6top, True)
               '3.
               'linije ispod naslova
               Dim p1down As Point3d = PolarPoint(p1, kut270, 100)
               Dim p2down As Point3d = PolarPoint(p3, kut270, 100)

               Dim l7 As Line = New Line(p1, p1down)
               l7.SetDatabaseDefaults(db)
               l7.Visible = True
               l7.ColorIndex = 7
               btr.AppendEntity(l7)
               trans.AddNewlyCreatedDBObject(l7, True)

               Dim l8 As Line = New Line(p3, p2down)
               l8.SetDatabaseDefaults(db)
               l8.Visible = True
               l8.ColorIndex = 7
               btr.AppendEntity(l8)
               trans.AddNewlyCreatedDBObject(l8, True)

               ' Closes the column-header row; the header texts sit at p.Y - 100, inside this row.
               Dim l9 As Line = New Line(p1down, p2down)
               l9.SetDatabaseDefaults(db)
               l9.Visible = True
               l9.ColorIndex = 7
               btr.AppendEntity(l9)
               trans.AddNewlyCreatedDBObject(l9, True)

               'popunjavanje podataka
               Dim N() As String
               Dim J() As String
               ' Without ";" there is a single fixture: one row with count 1 whose sum equals its
               ' unit value. Nj must then parse as a number.
               If InStr(1, D, ";") = 0 Then
                  nazivi.Add(D)
                  komada.Add(1)
                  J_Q.Add(Nj)
                  J_U.Add(CType(Nj, Double))
               Else
                  ' Nj must have at least as many ";" entries as D, and each entry must parse as a
                  ' number.
                  N = D.Split(";")
                  J = Nj.Split(";")
                  For i = 0 To UBound(N)
                     For k = 0 To nazivi.Count - 1
                        ' Rows are keyed by name and unit-value text together. For example, D =
                        ' "WC;UMIVAONIK;WC" with Nj = "2.5;1;2.5" gives WC with count 2 and sum 5,
                        ' and UMIVAONIK with count 1 and sum 1. The same name with a different
                        ' unit value gets its own row.
                        If N(i) = nazivi(k) And J(i) = J_Q(k) Then
                           komada(k) = komada(k) + 1
                           J_U(k) = J_U(k) + CType(J_Q(k), Double)
                           ' Jumps past the four lines that would add a new row, because the pair
                           ' was already merged into row k.
                           GoTo B
                        End If
                     Next
                     nazivi.Add(N(i))
                     komada.Add(1)
                     J_Q.Add(J(i))
                     J_U.Add(CType(J(i), Double))
B:
                  Next
               End If


               ' Draws one table row per grouped pair, in the order the pairs first appeared in D.
               For i = 0 To komada.Count - 1
                  Dim pr1 As Point3d = PolarPoint(p1down, kut270, 100 * (i + 1))
                  Dim pr2 As Point3d = PolarPoint(p2down, kut270, 100 * (i + 1))

                  ' Each iteration redraws both outer verticals from p1down and p2down, one row
                  ' longer than before. The earlier ones overlap the final pair, which reaches the
                  ' bottom of the last grouped row.
                  Dim l40 As Line = New Line(p1down, pr1)
                  l40.SetDatabaseDefaults(db)
                  l40.Visible = True
                  l40.ColorIndex = 7
                  btr.AppendEntity(l40)
                  trans.AddNewlyCreatedDBObject(l40, True)

                  Dim l41 As Line = New Line(p2down, pr2)
                  l41.SetDatabaseDefaults(db)
                  l41.Visible = True
                  l41.ColorIndex = 7
                  btr.AppendEntity(l41)
                  trans.AddNewlyCreatedDBObject(l41, True)

                  Dim l42 As Line = New Line(pr1, pr2)
                  l42.SetDatabaseDefaults(db)
                  l42.Visible = True
                  l42.ColorIndex = 7
                  btr.AppendEntity(l42)
                  trans.AddNewlyCreatedDBObject(l42, True)

                  'u tekstovi 
                  Dim tpointi As Point3d = New Point3d(p.X + 250, p.Y - 100 * (i + 2), 0)
                  ' Internal codes are replaced by readable labels in the list itself, and only
                  ' for drawing. Names not matched are drawn unchanged.
                  If nazivi(i) = "WC" Then nazivi(i) = "WC SKOLJKA"
                  If nazivi(i) = "VES_MASINA" Then nazivi(i) = "PERILICA RUBLJA"
                  If nazivi(i) = "SUD_MASINA" Then nazivi(i) = "PERILICA SUDA"
                  If nazivi(i) = "HOLENDER" Then nazivi(i) = "HOLENDER SLAVINA"

                  Dim text3u As New DBText
                  text3u.SetDatabaseDefaults(db)
                  With text3u
                     .HorizontalMode = TextHorizontalMode.TextCenter
                     .VerticalMode = TextVerticalMode.TextVerticalMid
                     .AlignmentPoint = tpointi
                     .Rotation = 0
                     .Height = 25
                     .WidthFactor = 0.8
                     .TextString = nazivi(i)
                  End With
                  text3u.ColorIndex = 7
                  btr.AppendEntity(text3u)
                  trans.AddNewlyCreatedDBObject(text3u, True)

                  'tekst komada
                  Dim p1topu As Point3d = PolarPoint(tpointi, kut0, 400)
                  Dim text4topu As New DBText
                  text4topu.SetDatabaseDefaults(db)
                  With text4topu
                     .HorizontalMode = TextHorizontalMode.TextCenter
                     .VerticalMode = TextVerticalMode.TextVerticalMid
                     .AlignmentPoint = p1topu
                     .Rotation = 0
                     .Height = 25
                     .WidthFactor = 0.8
                     ' The count is a Double, so its text is a whole number such as "2".
                     .TextString = komada(i).ToString
                  End With
                  text4topu.ColorIndex = 7
                  btr.AppendEntity(text4topu)
                  trans.AddNewlyCreatedDBObject(text4topu, True)

                  'tekst J.O.
                  Dim p2topu As Point3d = PolarPoint(p1topu, kut0, 300)
                  Dim Text5topu As New DBText
                  Text5topu.SetDatabaseDefaults(db)
                  With Text5topu
                     .HorizontalMode = TextHorizontalMode.TextCenter
                     .VerticalMode = TextVerticalMode.TextVerticalMid
                     .AlignmentPoint = p2topu
                     .Rotation = 0
                     .Height = 25
                     .WidthFactor = 0.8
                     ' J_Q keeps the unit value as the original text, while the SUMA column shows
                     ' the Double sum formatted by the current culture.
                     .TextString = J_Q(i)
                  End With
                  Text5topu.ColorIndex = 7
                  btr.AppendEntity(Text5topu)
                  trans.AddNewlyCreatedDBObject(Text5topu, True)


                  'tekst SUMA J.O.
                  Dim p3topu As Point3d = PolarPoint(p2topu, kut0, 300)
                  Dim Text6topu As New DBText
                  Text6topu.SetDatabaseDefaults(db)
                  With Text6topu
                     .HorizontalMode = TextHorizontalMode.TextCenter
                     .VerticalMode = TextVerticalMode.TextVerticalMid
                     .AlignmentPoint = p3topu
                     .Rotation = 0
                     .Height = 25
                     .WidthFactor = 0.8
                     .TextString = J_U(i).ToString
                  End With
                  Text6topu.ColorIndex = 7
                  btr.AppendEntity(Text6topu)
                  trans.AddNewlyCreatedDBObject(Text6topu, True)
               Next


               ' Adds four summary rows directly below the grouped rows, continuing the same
               ' 100-unit steps from p1down.
               For i = 0 To 3
                  Dim ps1 As Point3d = PolarPoint(p1down, kut270, 100 * (komada.Count + i + 1))
                  Dim ps2 As Point3d = PolarPoint(p2down, kut270, 100 * (komada.Count + i + 1))

                  Dim l40 As Line = New Line(p1down, ps1)
                  l40.SetDatabaseDefaults(db)
                  l40.Visible = True
                  l40.ColorIndex = 7
                  btr.AppendEntity(l40)
                  trans.AddNewlyCreatedDBObject(l40, True)

                  Dim l41 As Line = New Line(p2down, ps2)
                  l41.SetDatabaseDefaults(db)
                  l41.Visible = True
                  l41.ColorIndex = 7
                  btr.AppendEntity(l41)
                  trans.AddNewlyCreatedDBObject(l41, True)

                  Dim l42 As Line = New Line(ps1, ps2)
                  l42.SetDatabaseDefaults(db)
                  l42.Visible = True
                  l42.ColorIndex = 7
                  btr.AppendEntity(l42)
                  trans.AddNewlyCreatedDBObject(l42, True)

                  'tekst Nazivi
                  Dim tpointi1 As Point3d = New Point3d(p.X + 20, p.Y - 100 * (komada.Count + i + 2), 0)
                  Dim NazivJ = "J.O. UKUPNO"
                  Dim nazivJj = U

                  If i = 0 Then
                     NazivJ = "J.O. UKUPNO"
                     nazivJj = U
                  End If

                  If i = 1 Then
                     ' Brzina is looked up by the exact text of Dn and then used below as a
                     ' diameter in millimetres. Any Dn text not in this list, such as "20" or
                     ' "32,0", keeps the default 16.2.
                     Dim Brzina = 16.2
                     If Dn = "25" Then Brzina = 20.4
                     If Dn = "32" Then Brzina = 26.2
                     If Dn = "40" Then Brzina = 32.6
                     If Dn = "50" Then Brzina = 40.8
                     If Dn = "63" Then Brzina = 51.4
                     If Dn = "75" Then Brzina = 61.4
                     If Dn = "90" Then Brzina = 73.6
                     If Dn = "110" Then Brzina = 90
                     If Dn = "125" Then Brzina = 102.2
                     If Dn = "140" Then Brzina = 114.6
                     If Dn = "160" Then Brzina = 130.8
                     ' Converts millimetres to metres and takes the circle area. For Dn = "32" and
                     ' Qc = "0.5": 0.0262 m, area 0.0262² × π / 4 ≈ 0.000539 m², and 0.5 /
                     ' 0.000539 ≈ 927.4.
                     Dim PrecnikD = Brzina / 1000
                     Dim A3 = (PrecnikD * PrecnikD) * System.Math.PI / 4
                     Dim A2 = CType(Qc, Double) / A3
                     ' Dividing by 1000 treats Qc as litres per second, turning the 927.4 above
                     ' into 0.927 m/s after rounding to three decimals.
                     A2 = A2 / 1000
                     A2 = System.Math.Round(A2, 3)
                     NazivJ = "BRZINA U CIJEVOVODU"
                     nazivJj = A2.ToString & " m/s"
                  End If

                  If i = 2 Then
                     NazivJ = "PROTOK"
                     ' Qc is shown as its normalized XData text with " l/s" appended, not as a
                     ' parsed number.
                     nazivJj = Qc & " l/s"
                  End If
                  If i = 3 Then
                     NazivJ = "ODABRANI PROFIL CIJEVI"
                     ' Qs is shown as the raw XData text, with no unit added.
                     nazivJj = Qs
                  End If

                  Dim texti1 As New DBText
                  texti1.SetDatabaseDefaults(db)
                  With texti1
                     .HorizontalMode = TextHorizontalMode.TextLeft
                     .VerticalMode = TextVerticalMode.TextVerticalMid
                     .AlignmentPoint = tpointi1
                     .Rotation = 0
                     .Height = 25
                     .WidthFactor = 0.8
                     .TextString = NazivJ
                  End With
                  texti1.ColorIndex = 7
                  ' ACI colour 1 is red for the chosen profile row and colour 4 is cyan for the
                  ' total row; the other rows stay at colour 7.
                  If i = 3 Then texti1.ColorIndex = 1
                  If i = 0 Then texti1.ColorIndex = 4

                  btr.AppendEntity(texti1)
                  trans.AddNewlyCreatedDBObject(texti1, True)

                  'tekst nazivJj
                  Dim p1topu1 As Point3d = PolarPoint(tpointi1, kut0, 400)
                  ' 20 + 400 + 830 puts the value 1250 from the pick point, the same offset as the
                  ' SUMA J.O. column, so summary values line up under that header.
                  Dim p1topu2 As Point3d = PolarPoint(p1topu1, kut0, 830)
                  Dim text4topu1 As New DBText
                  text4topu1.SetDatabaseDefaults(db)
                  With text4topu1
                     .HorizontalMode = TextHorizontalMode.TextCenter
                     .VerticalMode = TextVerticalMode.TextVerticalMid
                     .AlignmentPoint = p1topu2
                     .Rotation = 0
                     .Height = 25
                     .WidthFactor = 0.8
                     .TextString = nazivJj
                  End With
                  text4topu1.ColorIndex = 7
                  If i = 3 Then text4topu1.ColorIndex = 1
                  If i = 0 Then text4topu1.ColorIndex = 4

                  btr.AppendEntity(text4topu1)
                  trans.AddNewlyCreatedDBObject(text4topu1, True)
               Next

            End If

            ' Only this commit keeps the drawn entities and any newly registered application name.
            trans.Commit()
            trans.Dispose()
         End Using

      ElseIf s = PromptStatus.Cancel Then
      ElseIf s = PromptStatus.Error Then
      Else
      End If

    End Sub
 End Module
