Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports SolvoZa.Module1_WD
Imports SolvoZa.Module1_WD_INSERT

Partial Public Class Form_brojac1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the quantity count for the water-supply kind chosen on this form and fills
    ''' frm_b_pub.DataGridView1 with labelled amounts. RadioButton2 selects a count that uses 3D
    ''' line lengths, and RadioButton1 one that uses plan lengths. Each count prompts for a
    ''' selection and reads SolvoZa xdata from lines and blocks in a first pass. In a second pass
    ''' inside the same transaction, it books elbows, tees, crosses and reducers at line endpoints.
    ''' It then turns the lists into rows and shows frm_b_pub modally. If neither RadioButton1 nor
    ''' RadioButton2 is checked, the method ends after hiding the form, without a prompt.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' A water-supply kind must be chosen. It decides which layers are counted and which
        ' profile prefix goes into the row names.
        If RadioButton3.Checked = False And RadioButton4.Checked = False And RadioButton5.Checked = False Then
            ' The message box uses Naziv_aplikacije as its title. At this point the form is still
            ' visible and frm_b_pub.DataGridView1 has not been touched, so a previous result table
            ' stays intact and the user can pick a kind and press the button again.
            MsgBox("Odaberite vrstu vodovoda!", vbOKOnly, Naziv_aplikacije)

            ' This return comes before On Error is set up, so a missing kind never reaches the
            ' Greska handler and only the message above is shown.
            Exit Sub
        End If


        ' The grid is cleared first so the row numbering below holds. New rows are written by the
        ' index int_frm, which starts at 0 and assumes the grid holds only rows added in this run.
        frm_b_pub.DataGridView1.Rows.Clear()


        ' The form stays hidden for the rest of the command, and the result is shown in frm_b_pub
        ' instead.
        Me.Hide()

        ' From here to the end of the method, any runtime error jumps to Greska, which shows
        ' Err.Description with Naziv_aplikacije as the title and ends the method. Typical triggers
        ' are CDbl or a String-to-Double conversion meeting text that is not a number in the
        ' current culture, such as a size written as "DN32". Rows already written to the grid stay
        ' there, and the handler does not show this form again.
        On Error GoTo Greska


        ' st2, st3 and st4 hold the prefixes that belong to RadioButton3, RadioButton4 and
        ' RadioButton5, taken from CIJEV_SUFIKS_PROFILA_SAN, _TEH and _HID. The If/Else tests
        ' below always overwrite their "d" starting values, so only the settings decide them.
        Dim st2 As String = "d"
        Dim st3 As String = "d"
        Dim st4 As String = "d"


        ' iz2 goes into every sized row label: pipes, elbows, tees, crosses, reducers, valves and
        ' water meters. The guard at the top makes sure at least one of RadioButton3, 4 or 5 is
        ' checked, so iz2 is always reassigned below. If more than one were checked, the last
        ' matching test would win, in the order 3, 4, 5. Fixture rows such as "WC" carry no
        ' prefix.
        Dim iz2 As String = "d"


        ' Each kind gets a profile prefix: "d" when the matching module setting is "d", and "fi"
        ' for any other value.
        If CIJEV_SUFIKS_PROFILA_SAN = "d" Then
            ' The setting is compared as whole text, so the prefix is "d" only when the setting is
            ' exactly that text; any other text yields "fi".
            st2 = "d"
        Else
            st2 = "fi"
        End If
        ' All three settings are turned into prefixes on every run, whichever kind is chosen. Only
        ' the one copied into iz2 is used afterwards.
        If CIJEV_SUFIKS_PROFILA_TEH = "d" Then
            st3 = "d"
        Else
            st3 = "fi"
        End If
        If CIJEV_SUFIKS_PROFILA_HID = "d" Then
            st4 = "d"
        Else
            st4 = "fi"
        End If

        ' iz2 takes the prefix of the chosen kind. It sits between the row title and the size,
        ' e.g. "CIJEV fi32".
        If RadioButton3.Checked = True Then
            ' For RadioButton3 the label prefix comes from the SAN setting. The layer test in both
            ' passes likewise keeps the SolvoZa_SAN layers only when RadioButton3 is checked, so
            ' the prefix and the counted layers follow the same choice.
            iz2 = st2
        End If
        If RadioButton4.Checked = True Then
            ' RadioButton4 takes the TEH prefix and goes with the SolvoZa_TEH_HL_VOD, _TL_VOD and
            ' _CIR_VOD layers in the layer test.
            iz2 = st3
        End If
        If RadioButton5.Checked = True Then
            ' RadioButton5 takes the HID prefix. Its only layer in the layer test is
            ' SolvoZa_HID_VOD.
            iz2 = st4
        End If

        ' This branch counts with 3D line lengths. The RadioButton1 branch further down does the
        ' same with plan lengths, plus fixed lengths for VERTIKALA and PROMJENA_VISINE blocks.
        If RadioButton2.Checked = True Then


            ' pt1 receives each counted line's start point and then its end point, in selection
            ' order, during the first pass, and it is never changed afterwards. The two points are
            ' always added together, so index 2k is a start and 2k+1 the matching end.
            ' lezi_na_cijevi walks pt1 in these pairs with Step 2.
            Dim pt1 As New List(Of Point3d)
            ' ii1 holds the owning line's id for each pt1 entry. The second pass overwrites
            ' entries with ObjectId.Null as endpoints are booked, so ii1 also records which points
            ' are already settled, while pt1 itself keeps every point.
            Dim ii1 As New List(Of ObjectId)
            ' tip1 holds the owning line's diameter text for each pt1 entry. The joint scans read
            ' it at the same index to collect the sizes that meet at a point.
            Dim tip1 As New List(Of String)
            Dim element1 As New List(Of String)

            ' promjer2 and protok2 pair up by index: entry i is a single-step reducer from
            ' promjer2(i) down to protok2(i), so index 0 is 25/20. Both lists hold text, and the
            ' lookups compare text.
            Dim promjer2 As New List(Of String)
            ' protok2(i) is the smaller size reached by the reducer that starts at promjer2(i). It
            ' is only ever read together with promjer2 at the same index.
            Dim protok2 As New List(Of String)

            ' cijev1 receives one size text per tee, which names a "T komad" row. Entries come
            ' from three-line joints and from free line ends that land between the ends of another
            ' pipe.
            Dim cijev1 As New List(Of String)
            ' komad1 receives one size text per two-line joint, which names a "LUK" row.
            Dim komad1 As New List(Of String)
            ' redukcija1 receives one "larger/smaller" text per reducer step, such as "63/25". A
            ' size change bridged by a chain adds one entry per step, so one joint can add several
            ' entries.
            Dim redukcija1 As New List(Of String)

            ' oboje_lc receives one size text per four-line joint, which names an "X komad" row.
            Dim oboje_lc As New List(Of String)

            Dim Vertikala As New List(Of String)

            ' blok_ventil receives the size text of each VENTIL block, one entry per block. Each
            ' entry later adds one to the valve row of that exact text.
            Dim blok_ventil As New List(Of String)
            ' blok_vodomjer receives the size of each VODOMJER block as a Double. Because of that,
            ' "20" and "20.0" end up in the same row, unlike valve sizes, which stay text.
            Dim blok_vodomjer As New List(Of Double)
            Dim blok_vodomjer_duzina As New List(Of Double)
            Dim cijev_promjer As New List(Of String)
            ' Each list from blok_hidrant down to blok_bojler belongs to one fixed kind name
            ' compared against ws3. Each grows by one entry per block of that kind that passes the
            ' layer test.
            Dim blok_hidrant As New List(Of Double)
            Dim blok_wc As New List(Of Double)
            Dim blok_pisoar As New List(Of Double)
            Dim blok_bide As New List(Of Double)
            Dim blok_tus As New List(Of Double)
            Dim blok_kada As New List(Of Double)
            Dim blok_jakuzzi As New List(Of Double)
            Dim blok_umivaonik As New List(Of Double)
            Dim blok_ves_masina As New List(Of Double)
            Dim blok_sud_masina As New List(Of Double)
            Dim blok_sudoper As New List(Of Double)
            Dim blok_trocadero As New List(Of Double)
            Dim blok_holender_slavina As New List(Of Double)
            Dim blok_bojler As New List(Of Double)


            'spajanje
            promjer2.Add("25")
            ' The table is filled pair by pair, promjer2 then protok2, so both lists stay the same
            ' length, 23 pairs here. The lookups walk both lists with one shared index, and an
            ' entry added to only one of them would shift every later pair.
            protok2.Add("20")
            promjer2.Add("32")
            protok2.Add("20")
            promjer2.Add("32")
            protok2.Add("25")
            promjer2.Add("40")
            protok2.Add("20")
            promjer2.Add("40")
            protok2.Add("25")
            promjer2.Add("40")
            protok2.Add("32")
            promjer2.Add("50")
            protok2.Add("20")
            promjer2.Add("50")
            protok2.Add("25")
            promjer2.Add("50")
            protok2.Add("32")
            promjer2.Add("50")
            protok2.Add("40")
            ' From 63 upward the table no longer reaches every smaller size: 63 lacks 63/20, 75
            ' starts at 40, 90 at 50 and 110 at 63. Those missing pairs are exactly the ones the
            ' fixed chains in the joint rules handle.
            promjer2.Add("63")
            protok2.Add("25")
            promjer2.Add("63")
            protok2.Add("32")
            promjer2.Add("63")
            protok2.Add("40")
            promjer2.Add("63")
            protok2.Add("50")
            ' Every 75 entry steps down to 40 or more. A 75 joint with 20, 25 or 32 therefore
            ' finds no table match and goes through a chain that starts with "75/40".
            promjer2.Add("75")
            protok2.Add("40")
            promjer2.Add("75")
            protok2.Add("50")
            promjer2.Add("75")
            protok2.Add("63")
            promjer2.Add("90")
            protok2.Add("50")
            promjer2.Add("90")
            protok2.Add("63")
            promjer2.Add("90")
            protok2.Add("75")
            promjer2.Add("110")
            protok2.Add("63")
            promjer2.Add("110")
            protok2.Add("75")
            promjer2.Add("110")
            protok2.Add("90")

            Timedate()

            ' The count works on the drawing in the active document window. Both the selection
            ' prompt and the transaction below use this document and its database.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' The database's transaction manager supplies the single transaction through which
            ' both passes read every selected object.
            Dim db As Database = doc.Database
            Dim ppo2 As New PromptPointOptions("")
            ' The filter accepts only entities that carry SolvoZa xdata and are either block
            ' references (INSERT) or lines. The "<or"/"or>" pair groups the two type tests, and
            ' the xdata test outside the group applies to both.
            Dim typeValue(4) As TypedValue
            ' ExtendedDataRegAppName matches any entity that carries xdata registered under
            ' "SolvoZa", whatever that xdata holds. The content is read and interpreted only
            ' later, entity by entity.
            typeValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"), 0)
            typeValue.SetValue(New TypedValue(DxfCode.Operator, "<or"), 1)
            typeValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 2)
            ' DxfCode.Start takes entity type names, and a comma-separated value matches any name
            ' in the list, so this entry stands for lines.
            typeValue.SetValue(New TypedValue(DxfCode.Start, "Line,"), 3)
            typeValue.SetValue(New TypedValue(DxfCode.Operator, "or>"), 4)

            ' GetSelection applies this filter while the user picks, so only lines and block
            ' references with SolvoZa xdata end up in the result.
            Dim sf As New SelectionFilter(typeValue)
            Dim acSSPrompt As PromptSelectionResult

            ' The user picks objects in the drawing. A cancelled pick skips both passes and leaves
            ' every list empty.
            acSSPrompt = doc.Editor.GetSelection(sf)

            ' Only a completed selection gives PromptStatus.OK. Any other status, such as a
            ' cancel, skips both passes and leaves every list empty, which leads to the early
            ' return after the Using block with no table shown.
            If acSSPrompt.Status = PromptStatus.OK Then
                Dim objectsCollection As New ObjectIdCollection
                ' Both passes walk this one collection, so they see the same objects in the same
                ' order. That order decides which line books a joint shared by several lines.
                objectsCollection = New ObjectIdCollection(acSSPrompt.Value.GetObjectIds())



                ' One transaction covers both passes, and the second pass looks up the same
                ' objects again by id.
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim acBlkTbl As BlockTable
                    ' The block table and the model-space record are opened read-only. Nothing in
                    ' this count opens an object for write.
                    acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                        OpenMode.ForRead)

                    ' The first pass collects the two endpoints and the diameter of every line and
                    ' records every known block kind. Joints are resolved only in the second pass,
                    ' once all endpoints are known.
                    For Each ob As Object In objectsCollection


                        ' Each object is opened read-only through the transaction. The cast to
                        ' Entity holds for everything the filter lets through, because lines and
                        ' block references are both entities.
                        Dim ent As Entity = CType(trans.GetObject(ob, OpenMode.ForRead), Entity)
                        ' Lines and blocks on the layers of a water-supply kind that is not chosen
                        ' are passed over. Entities on any layer not named here reach the Else
                        ' branch whatever kind is chosen.
                        If RadioButton3.Checked = False And (ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD") Then

                        ElseIf RadioButton4.Checked = False And (ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD") Then

                        ElseIf RadioButton5.Checked = False And ent.Layer = "SolvoZa_HID_VOD" Then

                        Else

                            ' Only lines give pipe lengths and joints; blocks are handled
                            ' separately below.
                            If TypeOf ent Is Line Then
                                ' linija supplies the two endpoints and the xdata buffer used
                                ' below. The TypeOf test just above makes the cast hold.
                                Dim linija As Line = CType(ent, Line)
                                ' Ako je kao xdata ucitaj punjenje
                                Dim rbin11 As ResultBuffer = linija.GetXDataForApplication("SolvoZa")
                                ' A selected line without SolvoZa xdata ends the whole command: the
                                ' transaction is dropped and no table is shown.
                                If rbin11 Is Nothing Then

                                    ' Disposing drops the transaction without a commit, and the
                                    ' lists collected so far are discarded with the method's
                                    ' locals. The grid stays as it was cleared at the start and
                                    ' frm_b_pub is not shown, so a single line without the buffer
                                    ' yields no table at all.
                                    trans.Dispose()
                                    ' This is a normal return, not an error, so Greska is not
                                    ' reached and no message box appears.
                                    Exit Sub
                                Else

                                End If

                                ' Every local starts as "0", and any position the buffer lacks
                                ' keeps it. For red this shows in the table: a line whose buffer
                                ' ends before the fourth value after the application name is
                                ' counted under size "0", for example in "CIJEV d0".
                                Dim gra1 As String = "0"

                                Dim tip As String = "0"

                                Dim s1 As String = "0"
                                Dim s2 As String = "0"

                                Dim red As String = "0"
                                Dim komada As String = "0"

                                Dim s3 As String = "0"
                                Dim s4 As String = "0"
                                Dim s5 As String = "0"
                                Dim s6 As String = "0"
                                Dim s7 As String = "0"
                                Dim s8 As String = "0"
                                Dim s9 As String = "0"


                                Dim s10 As String = "0"
                                Dim s11 As String = "0"
                                Dim s12 As String = "0"


                                ' counter holds the position of the current TypedValue in the
                                ' buffer. The If chain maps positions 0 to 15 onto the locals, one
                                ' local per position.
                                Dim counter As Integer = 0

                                ' The buffer from GetXDataForApplication begins with the
                                ' registered application name, so counter 0 (gra1) holds "SolvoZa"
                                ' and the data values start at counter 1. Values after counter 15
                                ' are ignored, and any value the buffer lacks keeps its "0".
                                For Each tval As TypedValue In rbin11
                                    If counter = 0 Then
                                        ' tval.Value is an Object, and ToString writes a stored
                                        ' number in the current culture. A Double 32 gives "32",
                                        ' and 32.5 gives "32.5" or "32,5" depending on the
                                        ' culture, before the separator step below rewrites the
                                        ' text.
                                        gra1 = tval.Value.ToString
                                    End If
                                    If counter = 1 Then

                                        tip = tval.Value.ToString

                                    End If

                                    If counter = 2 Then
                                        s1 = tval.Value.ToString
                                    End If
                                    If counter = 3 Then
                                        s2 = tval.Value.ToString
                                    End If

                                    If counter = 4 Then
                                        ' red, the fourth value after the application name, is the
                                        ' diameter text used for this line's pipe row and for
                                        ' every joint and reducer it takes part in, e.g. "32".
                                        red = tval.Value.ToString
                                    End If

                                    If counter = 5 Then
                                        komada = tval.Value.ToString
                                    End If
                                    If counter = 6 Then
                                        s3 = tval.Value.ToString 'X-Komada iliti komadi 
                                    End If

                                    If counter = 7 Then
                                        s4 = tval.Value.ToString 'komad na
                                    End If


                                    If counter = 8 Then
                                        s5 = tval.Value.ToString  'redukcija od
                                    End If

                                    If counter = 9 Then
                                        s6 = tval.Value.ToString  'redukcija na
                                    End If


                                    If counter = 10 Then
                                        s7 = tval.Value.ToString
                                    End If

                                    If counter = 11 Then
                                        s8 = tval.Value.ToString
                                    End If

                                    If counter = 12 Then
                                        s9 = tval.Value.ToString
                                    End If


                                    If counter = 13 Then
                                        s10 = tval.Value.ToString
                                    End If

                                    If counter = 14 Then
                                        s11 = tval.Value.ToString
                                    End If

                                    If counter = 15 Then
                                        s12 = tval.Value.ToString
                                    End If
                                    counter = counter + 1
                                Next


                                'test da li je tacka ili zarez

                                Dim vel As Double = 0.6

                                ' 0.6 is formatted with the current culture, so its second
                                ' character is that culture's decimal separator. Every value is
                                ' rewritten to use that separator, because CDbl parses the
                                ' diameters further down with the current culture. For example,
                                ' "32.5" becomes "32,5" where the separator is a comma.
                                If Mid(vel.ToString, 2, 1) = "." Then

                                    ' In a culture that prints "0.6", this turns a stored "32,5"
                                    ' into "32.5". The rewrite is a plain character replacement,
                                    ' applied to every local alike whether or not it holds a
                                    ' number.
                                    gra1 = gra1.Replace(",", ".")
                                    tip = tip.Replace(",", ".")
                                    s1 = s1.Replace(",", ".")
                                    s2 = s2.Replace(",", ".")
                                    ' red's text is what later goes through CDbl in the joint
                                    ' rules and into the pipe and fitting labels, so after this
                                    ' step those labels carry the culture's own separator.
                                    red = red.Replace(",", ".")
                                    komada = komada.Replace(",", ".")
                                    s3 = s3.Replace(",", ".")
                                    s4 = s4.Replace(",", ".")
                                    s5 = s5.Replace(",", ".")
                                    s6 = s6.Replace(",", ".")
                                    s7 = s7.Replace(",", ".")
                                    s8 = s8.Replace(",", ".")
                                    s9 = s9.Replace(",", ".")
                                    s10 = s10.Replace(",", ".")
                                    s11 = s11.Replace(",", ".")
                                    s12 = s12.Replace(",", ".")


                                End If

                                ' Only one of the two rewrites runs, the one matching the
                                ' separator found above.
                                If Mid(vel.ToString, 2, 1) = "," Then

                                    ' A culture whose separator is neither "." nor "," matches
                                    ' neither test, and every value keeps the text it was read
                                    ' with.
                                    gra1 = gra1.Replace(".", ",")
                                    tip = tip.Replace(".", ",")
                                    s1 = s1.Replace(".", ",")
                                    s2 = s2.Replace(".", ",")
                                    red = red.Replace(".", ",")
                                    komada = komada.Replace(".", ",")
                                    s3 = s3.Replace(".", ",")
                                    s4 = s4.Replace(".", ",")
                                    s5 = s5.Replace(".", ",")
                                    s6 = s6.Replace(".", ",")
                                    s7 = s7.Replace(".", ",")
                                    s8 = s8.Replace(".", ",")
                                    s9 = s9.Replace(".", ",")
                                    s10 = s10.Replace(".", ",")
                                    s11 = s11.Replace(".", ",")
                                    s12 = s12.Replace(".", ",")


                                End If

                                ' Zero-length lines are left out entirely. They add no endpoints
                                ' and no length, and their start would otherwise match their own
                                ' end in the joint scan.
                                If linija.StartPoint.X = linija.EndPoint.X And linija.StartPoint.Y = linija.EndPoint.Y And linija.StartPoint.Z = linija.EndPoint.Z Then

                                Else

                                    ' pt1, ii1 and tip1 run in parallel. Each line adds its start
                                    ' point and then its end point, both with the line's id and
                                    ' diameter. The joint scan reads all three lists at the same
                                    ' index.
                                    pt1.Add(linija.StartPoint)
                                    ' The start and end entries carry the same id. In the second
                                    ' pass, that shared id is how a line tells its own endpoints
                                    ' apart from those of other lines.
                                    ii1.Add(linija.ObjectId)
                                    ' The diameter goes into tip1 as text. Two lines drawn with
                                    ' "32" and "32.0" therefore put different texts into a joint
                                    ' list, although CDbl later treats them as equal.
                                    tip1.Add(red)

                                    ' The end entry always directly follows the start entry, which
                                    ' keeps the even/odd pairing of pt1 that lezi_na_cijevi relies
                                    ' on.
                                    pt1.Add(linija.EndPoint)
                                    ii1.Add(linija.ObjectId)
                                    tip1.Add(red)


                                    ' The length is measured in 3D. A line from (0,0,0) to
                                    ' (300,400,120) gives sqrt(90000+160000+14400) ≈ 514.2; times
                                    ' 0.01 and rounded to two places that is 5.14.
                                    Dim dx22 As Double = linija.StartPoint.X - linija.EndPoint.X
                                    ' Each coordinate difference is squared below, so its sign
                                    ' does not matter and the line's direction has no effect on
                                    ' the length.
                                    Dim dy22 As Double = linija.StartPoint.Y - linija.EndPoint.Y
                                    ' dz22 is what sets this count apart from the plan count: a
                                    ' vertical run drawn as a line adds its full height to the
                                    ' pipe row here.
                                    Dim dz22 As Double = linija.StartPoint.Z - linija.EndPoint.Z
                                    Dim pow0 As Double = 2
                                    ' Each line is rounded to two places on its own, using the
                                    ' .NET default of rounding midpoints to the even digit, and
                                    ' the pipe rows sum these rounded values. For example, three
                                    ' lines of 100.4 units give 1.00 each and 3.00 in total,
                                    ' whereas one line of 301.2 units gives 3.01.
                                    Dim res2 = Math.Round(Math.Sqrt(dx22 ^ pow0 + dy22 ^ pow0 + dz22 ^ pow0) * 0.01, 2)

                                    ' blok_vodomjer_duzina and cijev_promjer also run in parallel,
                                    ' holding one length and its diameter per line. They are later
                                    ' summed per diameter into the "CIJEV" rows.
                                    blok_vodomjer_duzina.Add(res2)
                                    ' cijev_promjer takes red as text, so pipe rows group by exact
                                    ' text: lines marked "32" and "32.0" make two separate "CIJEV"
                                    ' rows.
                                    cijev_promjer.Add(red)

                                End If


                            End If

                            ' For blocks, ws3, the second value after the application name, names
                            ' the kind. od2, the fourth value, gives the size of valves and water
                            ' meters.
                            If TypeOf (ent) Is BlockReference Then
                                Dim blokic As BlockReference
                                blokic = ent
                                ' blokic is the same entity seen as a block reference. Its buffer
                                ' is fetched under the same application name as for lines.
                                Dim rbin10 As ResultBuffer = blokic.GetXDataForApplication("SolvoZa")
                                ' A selected block without SolvoZa xdata ends the whole command in
                                ' the same way as a line.
                                If rbin10 Is Nothing Then

                                    ' As for lines, the transaction is dropped without being
                                    ' saved, and the method returns before the grid gets any rows.
                                    trans.Dispose()
                                    Exit Sub
                                Else

                                End If

                                ' All block values start as "0", and positions the buffer lacks
                                ' keep it. A block whose buffer stops before the kind value has
                                ' ws3 "0" and is counted nowhere. A VENTIL block that lacks its
                                ' size value is counted under "0", for example as "VENTIL d0".
                                Dim ws1 As String = "0"
                                Dim ws2 As String = "0"
                                Dim ws3 As String = "0"
                                Dim od1 As String = "0"
                                Dim od2 As String = "0"
                                Dim od3 As String = "0"
                                Dim od4 As String = "0"
                                Dim od5 As String = "0"
                                Dim od6 As String = "0"
                                Dim od7 As String = "0"
                                Dim od8 As String = "0"

                                Dim od9 As String = "0"

                                Dim od10 As String = "0"
                                Dim od11 As String = "0"
                                Dim od12 As String = "0"
                                Dim sif As String = "0"

                                ' counter2 tracks the buffer position for blocks, as counter does
                                ' for lines. The positions that matter below are 2, which gives
                                ' ws3, and 4, which gives od2.
                                Dim counter2 As Integer = 0
                                ' The block xdata is read by position like the line xdata:
                                ' counter2 0 is the application name, and any value not present
                                ' stays "0".
                                For Each tval4 As TypedValue In rbin10
                                    If counter2 = 0 Then

                                        ws1 = tval4.Value.ToString
                                    End If
                                    If counter2 = 1 Then

                                        ws2 = tval4.Value.ToString
                                    End If
                                    If counter2 = 2 Then

                                        ' ws3 is read as text and later compared to fixed
                                        ' upper-case kind names. It passes through the separator
                                        ' rewrite like every other value.
                                        ws3 = tval4.Value.ToString
                                    End If
                                    If counter2 = 3 Then

                                        od1 = tval4.Value.ToString
                                    End If

                                    If counter2 = 4 Then

                                        ' od2 is the size value. Valves keep it as text, water
                                        ' meters turn it into a Double, and the other kinds in
                                        ' this count do not read it.
                                        od2 = tval4.Value.ToString
                                    End If

                                    If counter2 = 5 Then

                                        od3 = tval4.Value.ToString
                                    End If

                                    If counter2 = 6 Then

                                        od4 = tval4.Value.ToString
                                    End If
                                    If counter2 = 7 Then

                                        od5 = tval4.Value.ToString
                                    End If
                                    If counter2 = 8 Then

                                        od6 = tval4.Value.ToString
                                    End If
                                    If counter2 = 9 Then

                                        od7 = tval4.Value.ToString
                                    End If
                                    If counter2 = 10 Then

                                        od8 = tval4.Value.ToString
                                    End If
                                    If counter2 = 11 Then

                                        od9 = tval4.Value.ToString
                                    End If

                                    If counter2 = 12 Then

                                        od10 = tval4.Value.ToString
                                    End If

                                    If counter2 = 13 Then

                                        od11 = tval4.Value.ToString
                                    End If
                                    If counter2 = 14 Then

                                        od12 = tval4.Value.ToString
                                    End If
                                    If counter2 = 15 Then

                                        sif = tval4.Value.ToString
                                    End If
                                    counter2 = counter2 + 1


                                Next
                                'test da li je tacka ili zarez
                                Dim vel4 As Double = 0.6


                                ' vel4 is the same probe as vel for lines. Both read the current
                                ' culture's decimal separator in the same way.
                                If Mid(vel4.ToString, 2, 1) = "." Then

                                    ws1 = ws1.Replace(",", ".")
                                    ws2 = ws2.Replace(",", ".")
                                    ' ws3 goes through the rewrite too. None of the kind names
                                    ' tested below contains "." or ",", so a name that would match
                                    ' is never altered by it.
                                    ws3 = ws3.Replace(",", ".")
                                    od1 = od1.Replace(",", ".")
                                    ' After this step od2 uses the culture's separator, which the
                                    ' conversion to Double for VODOMJER needs. Where the culture
                                    ' prints "0.6", "20,5" becomes "20.5" and converts to 20.5.
                                    od2 = od2.Replace(",", ".")
                                    od3 = od3.Replace(",", ".")
                                    od4 = od4.Replace(",", ".")
                                    od5 = od5.Replace(",", ".")
                                    od6 = od6.Replace(",", ".")
                                    od7 = od7.Replace(",", ".")
                                    od8 = od8.Replace(",", ".")
                                    od9 = od9.Replace(",", ".")
                                    od10 = od10.Replace(",", ".")
                                    od11 = od11.Replace(",", ".")
                                    od12 = od12.Replace(",", ".")
                                    sif = sif.Replace(",", ".")

                                End If

                                If Mid(vel4.ToString, 2, 1) = "," Then

                                    ws1 = ws1.Replace(".", ",")
                                    ws2 = ws2.Replace(".", ",")
                                    ws3 = ws3.Replace(".", ",")
                                    od1 = od1.Replace(".", ",")
                                    od2 = od2.Replace(".", ",")
                                    od3 = od3.Replace(".", ",")
                                    od4 = od4.Replace(".", ",")
                                    od5 = od5.Replace(".", ",")
                                    od6 = od6.Replace(".", ",")
                                    od7 = od7.Replace(".", ",")
                                    od8 = od8.Replace(".", ",")
                                    od9 = od9.Replace(".", ",")
                                    od10 = od10.Replace(".", ",")
                                    od11 = od11.Replace(".", ",")
                                    od12 = od12.Replace(".", ",")
                                    sif = sif.Replace(".", ",")

                                End If

                                ' The kind names are compared exactly and case-sensitively. A
                                ' block whose kind matches none of them is read but counted
                                ' nowhere.
                                If ws3 = "VENTIL" Then
                                    ' Valves keep od2 as text, so each valve row is named by the
                                    ' size exactly as stored.
                                    blok_ventil.Add(od2)
                                End If


                                ' The fixture lists only count. The value added is never read;
                                ' only Count goes into the table.
                                If ws3 = "HIDRANT" Then
                                    blok_hidrant.Add(1)
                                End If

                                ' blok_vodomjer is a list of Double, so od2 is converted on the
                                ' way in and later written into the row name with Double
                                ' formatting, e.g. "20" stays "20".
                                If ws3 = "VODOMJER" Then
                                    blok_vodomjer.Add(od2)
                                End If

                                If ws3 = "WC" Then
                                    blok_wc.Add(1)
                                End If
                                If ws3 = "PISOAR" Then
                                    blok_pisoar.Add(1)
                                End If

                                If ws3 = "BIDE" Then
                                    blok_bide.Add(1)
                                End If

                                If ws3 = "TUS" Then
                                    blok_tus.Add(1)
                                End If

                                If ws3 = "KADA" Then
                                    blok_kada.Add(1)
                                End If

                                ' Each kind has its own If rather than an ElseIf, so every test
                                ' runs for every block. Because the names are distinct, at most
                                ' one list grows per block.
                                If ws3 = "JAKUZZI" Then
                                    blok_jakuzzi.Add(1)
                                End If

                                If ws3 = "UMIVAONIK" Then
                                    blok_umivaonik.Add(1)
                                End If

                                If ws3 = "VES_MASINA" Then
                                    blok_ves_masina.Add(1)
                                End If

                                If ws3 = "SUD_MASINA" Then
                                    blok_sud_masina.Add(1)
                                End If

                                If ws3 = "SUDOPER" Then
                                    blok_sudoper.Add(1)
                                End If


                                If ws3 = "TROCADERO" Then
                                    blok_trocadero.Add(1)
                                End If

                                If ws3 = "HOLENDER" Then
                                    blok_holender_slavina.Add(1)
                                End If

                                If ws3 = "BOJLER" Then
                                    ' BOJLER is the last kind tested in this count. Nothing here
                                    ' looks for VERTIKALA or PROMJENA_VISINE, so such blocks add
                                    ' nothing in the 3D count, and vertical runs enter only
                                    ' through the Z part of line lengths.
                                    blok_bojler.Add(1)
                                End If


                            End If

                        End If

                    Next

                    ' This is the second pass over the same selection. It may start only after the
                    ' first pass has finished, because joints are found by looking up the
                    ' endpoints of every line in pt1, and lines later in the selection would
                    ' otherwise not be there yet.
                    For Each ob As Object In objectsCollection

                        ' These are reset for every object. int_counter and int_counter2 count the
                        ' other lines ending at this line's start and end point, while dodatak1
                        ' and dodatak2 collect the diameters met there, joined with ";".
                        Dim int_counter As Integer = 0
                        Dim int_counter2 As Integer = 0

                        ' Both strings start empty, so the first diameter at a point goes in
                        ' without a leading ";" and each later one is appended after a ";".
                        Dim dodatak1 As String = ""
                        Dim dodatak2 As String = ""

                        ' Objects are opened again from the same transaction and in the same order
                        ' as in the first pass, so the line that comes first in the selection is
                        ' also the first to claim its endpoints here.
                        Dim ent As Entity = CType(trans.GetObject(ob, OpenMode.ForRead), Entity)
                        ' This layer test must stay identical to the one in the first pass, so
                        ' that both passes work on the same set of lines that pt1 was built from.
                        If RadioButton3.Checked = False And (ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD") Then

                        ElseIf RadioButton4.Checked = False And (ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD") Then

                        ElseIf RadioButton5.Checked = False And ent.Layer = "SolvoZa_HID_VOD" Then

                        Else
                            ' Block references fail this test and pass through the second pass
                            ' without effect. Only lines form joints.
                            If TypeOf ent Is Line Then
                                Dim linija As Line = CType(ent, Line)
                                '------------------------------------------------------------------

                                If linija.StartPoint.X = linija.EndPoint.X And linija.StartPoint.Y = linija.EndPoint.Y And linija.StartPoint.Z = linija.EndPoint.Z Then

                                Else
                                    ' Looks through every collected endpoint for one that lies on
                                    ' this line's start point. Entries that still carry this
                                    ' line's own id are taken without raising int_counter, so
                                    ' dodatak1 also contains this line's own diameter unless
                                    ' another line has already taken the point.
                                    For i22 As Integer = 0 To ii1.Count - 1
                                        ' Of this line's own two entries, only the start entry can
                                        ' match here. Zero-length lines were never added to pt1,
                                        ' so a line's end point never equals its start point.
                                        If ii1(i22) = linija.ObjectId Then

                                            If linija.StartPoint.X = pt1(i22).X Then
                                                If linija.StartPoint.Y = pt1(i22).Y Then
                                                    If linija.StartPoint.Z = pt1(i22).Z Then
                                                        ' Setting the id to Null marks the endpoint as used.
                                                        ' Each endpoint is consumed once in the whole pass,
                                                        ' so a joint is counted only by the first line in
                                                        ' selection order that reaches it. Later lines find
                                                        ' its entries Null and add nothing for that point.
                                                        ii1(i22) = ObjectId.Null
                                                        ' When this line books the point, every other line
                                                        ' that still holds an entry there comes later in the
                                                        ' selection and so later in pt1. This line's own
                                                        ' size is therefore always the first value: for
                                                        ' example, its own "50" followed by another line's
                                                        ' "32" gives "50;32".
                                                        If dodatak1 = "" Then

                                                            dodatak1 = tip1(i22)
                                                        Else

                                                            dodatak1 = dodatak1 + ";" + tip1(i22)
                                                        End If
                                                    End If
                                                End If
                                            End If


                                        ElseIf ii1(i22) = ObjectId.Null Then
                                        Else
                                            ' This is an unused endpoint of another line.
                                            ' Coordinates must match exactly, with no tolerance.
                                            ' Lines that only nearly touch form no joint, and each
                                            ' side is handled as if nothing else ended there.
                                            If linija.StartPoint.X = pt1(i22).X Then
                                                If linija.StartPoint.Y = pt1(i22).Y Then
                                                    If linija.StartPoint.Z = pt1(i22).Z Then
                                                        ' One more line meets at this point. Because the
                                                        ' line's own diameter is also in dodatak1, the
                                                        ' number of ";"-separated values is int_counter + 1,
                                                        ' and the a_length checks below rely on that.
                                                        int_counter = int_counter + 1
                                                        ' Each other line that meets here appends its size
                                                        ' to dodatak1, so a three-line joint at this point
                                                        ' ends with three sizes and two separators.
                                                        If dodatak1 = "" Then
                                                            dodatak1 = tip1(i22)
                                                        Else
                                                            dodatak1 = dodatak1 + ";" + tip1(i22)
                                                        End If
                                                        ' The other line's endpoint is consumed as well.
                                                        ' When that line's turn comes, it finds this point
                                                        ' already taken and counts nothing for it.
                                                        ii1(i22) = ObjectId.Null

                                                    End If
                                                End If
                                            End If
                                        End If

                                    Next
                                    ' The start point is classified by how many other lines end
                                    ' there. With 1 other line it is a two-line joint, booked in
                                    ' komad1 (rows "LUK"). With 2 it is a three-line joint, booked
                                    ' in cijev1 (rows "T komad"). With 3 or more it is a four-line
                                    ' joint, booked in oboje_lc (rows "X komad"). Size changes at
                                    ' a joint go to redukcija1.
                                    If int_counter = 0 Then
                                        ' dodatak1 stays empty when an earlier line in the
                                        ' selection has already taken this point; the point was
                                        ' counted then.
                                        If dodatak1 = "" Then

                                        Else
                                            ' InStr gives 0 when dodatak1 has no ";", which means
                                            ' it holds only this line's own diameter because no
                                            ' other line ends here. That single diameter is added
                                            ' to cijev1 only where the point lies on another pipe
                                            ' between its ends, a branch off it.
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            ' lezi_na_cijevi checks every pipe in pt1, this line's
                                            ' own included, but a point at a pipe's own end never
                                            ' counts as lying on that pipe. For example, a "25"
                                            ' line that ends halfway along a "50" line books one
                                            ' "T komad d25" here, and the 50 line books nothing
                                            ' for that point.
                                            If vece = 0 And lezi_na_cijevi(linija.StartPoint, pt1) Then
                                                'jedan komad
                                                cijev1.Add(dodatak1)
                                            Else

                                            End If
                                        End If


                                    ElseIf int_counter = 1 Then
                                        If dodatak1 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else

                                                ' Split gives this line's diameter plus the other
                                                ' one, e.g. "63;25" becomes {"63","25"} with UBound
                                                ' 1. Any other length books nothing for the point.
                                                Dim dodatak5() As String = dodatak1.Split(";")
                                                ' UBound gives the last index of the split array,
                                                ' which is one less than the number of sizes:
                                                ' "63;25" splits into two parts and gives 1.
                                                Dim a_length As Integer = UBound(dodatak5)

                                                ' Two diameters make one elbow. The angle between
                                                ' the two lines is not checked, so two lines meeting
                                                ' in a straight run are counted here too.
                                                If a_length = 1 Then

                                                    'minimum lc
                                                    If CDbl(dodatak5(0)) = CDbl(dodatak5(1)) Then
                                                        ' The sizes are compared as numbers, so "32" and
                                                        ' "32.0" count as equal. The elbow is booked under
                                                        ' dodatak5(0), which is this line's own size text.
                                                        komad1.Add(dodatak5(0))

                                                    Else

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        prom1 = dodatak5(0)
                                                        prom2 = dodatak5(1)

                                                        ' The larger diameter goes first. The comparison is
                                                        ' numeric through CDbl, but prom1 and prom2 keep the
                                                        ' text exactly as stored, because the reducer lookup
                                                        ' below compares text. Example: "25;63" gives prom1
                                                        ' "63" and prom2 "25".
                                                        If CDbl(dodatak5(0)) > CDbl(dodatak5(1)) Then
                                                            prom1 = dodatak5(0)
                                                            prom2 = dodatak5(1)

                                                        Else

                                                            ' The Else side takes dodatak5(1) as the larger
                                                            ' size. Equal sizes were handled above, so this side
                                                            ' runs only when the second size is strictly larger.
                                                            prom1 = dodatak5(1)
                                                            prom2 = dodatak5(0)

                                                        End If

                                                        ' The elbow is sized by the larger diameter. The
                                                        ' step down to the smaller one is booked separately
                                                        ' as one or more reducers.
                                                        komad1.Add(prom1)
                                                        ' int_com records whether this size change has been
                                                        ' booked. The chain tests and the direct fallback
                                                        ' below run only while it is still 0.
                                                        Dim int_com As Integer = 0

                                                        ' Each pair appears only once in promjer2/protok2,
                                                        ' so this loop adds at most one reducer even though
                                                        ' it does not stop at the first match.
                                                        For i222 As Integer = 0 To promjer2.Count - 1
                                                            ' Example: "25;63" arrives here as prom1 "63" and
                                                            ' prom2 "25", which matches table index 10, so
                                                            ' redukcija1 gets "63/25" and no chain is tried.
                                                            If prom1 = promjer2(i222) And prom2 = protok2(i222) Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If
                                                        Next
                                                        ' A pair with no single-step reducer is built as a
                                                        ' fixed chain through intermediate sizes, with one
                                                        ' redukcija1 entry per step. Example: 110 down to 20
                                                        ' adds 110/63, 63/25 and 25/20, i.e. three reducers.
                                                        If int_com = 0 Then
                                                            ' 110 down to 20, 25, 32, 40 or 50 always passes
                                                            ' through 63 first; 110/63, 110/75 and 110/90 are
                                                            ' already single steps in the table.
                                                            If prom1 = "110" And prom2 = "20" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")
                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "25" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "32" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "40" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/40")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "50" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/50")

                                                                int_com = 1
                                                            End If

                                                            ' 90 down to 20, 25, 32 or 40 passes through 50
                                                            ' first. For example, 90 to 32 adds 90/50 and 50/32,
                                                            ' and 50/32 is itself a single-step pair.
                                                            If prom1 = "90" And prom2 = "20" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "90" And prom2 = "25" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "32" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "40" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/40")

                                                                int_com = 1
                                                            End If


                                                            ' 75 down to 20, 25 or 32 passes through 40; 75/40,
                                                            ' 75/50 and 75/63 are single steps.
                                                            If prom1 = "75" And prom2 = "20" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "25" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/25")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "32" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/32")

                                                                int_com = 1
                                                            End If

                                                            ' 63/20 is the only step from 63 missing in the
                                                            ' table, so it is built as 63/25 then 25/20.
                                                            If prom1 = "63" And prom2 = "20" Then
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")

                                                                int_com = 1
                                                            End If


                                                        End If

                                                        ' Every pair of the sizes 20, 25, 32, 40, 50, 63,
                                                        ' 75, 90 and 110 is covered by the table or a chain
                                                        ' above. Any other pair, or a size written
                                                        ' differently from those texts, is booked as one
                                                        ' direct reducer named "larger/smaller".
                                                        If int_com = 0 Then
                                                            redukcija1.Add(prom1 + "/" + prom2)
                                                            int_com = 1
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        End If


                                    ElseIf int_counter = 2 Then
                                        If dodatak1 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else
                                                'minimum 2 lc
                                                Dim dodatak6() As String = dodatak1.Split(";")
                                                ' For a three-line joint dodatak6 holds this line's
                                                ' diameter and two others, so UBound is 2; other
                                                ' lengths book nothing.
                                                Dim a_length As Integer = UBound(dodatak6)
                                                ' Three diameters make one tee.
                                                If a_length = 2 Then
                                                    ' When all three sizes are equal, one tee of that
                                                    ' size is booked and no reducer.
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) Then
                                                        ' Three sizes that are equal as numbers book one tee
                                                        ' under the first text and skip the reducer rules
                                                        ' entirely.
                                                        cijev1.Add(dodatak6(0))

                                                    Else
                                                        ' promj holds the two smaller diameters as Double.
                                                        ' Reading one back into prom2 turns it into text
                                                        ' again, e.g. "63" becomes 63 and then "63", so the
                                                        ' text lookup still matches whole-number sizes.
                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        ' prom1 and prom2 take the first two sizes only as
                                                        ' placeholders. The largest of the three values
                                                        ' always satisfies its own branch below, so prom1 is
                                                        ' always reassigned.
                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        ' Whichever branch finds its value greatest sets
                                                        ' prom1 and puts the other two values in promj. If
                                                        ' two values tie for the top, more than one branch
                                                        ' runs and promj grows past two entries; the loop
                                                        ' below reads only the first two, and an entry as
                                                        ' large as prom1 gets no reducer.
                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) Then
                                                            ' Each branch converts the two remaining texts to
                                                            ' Double as they go into promj. Example: for
                                                            ' "25;63;32" only the middle branch runs, which
                                                            ' gives prom1 "63" and promj 25, 32.
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))

                                                        End If



                                                        ' The tee is booked at the largest diameter, and
                                                        ' each smaller branch gets its own reducer or
                                                        ' reducer chain.
                                                        cijev1.Add(prom1)

                                                        Dim counter3 As Integer = 0
                                                        ' The loop runs exactly twice, once per smaller
                                                        ' diameter, with the same table, chains and direct
                                                        ' fallback as a two-line joint.
                                                        Do
                                                            prom2 = promj(counter3)


                                                            ' A tie example: with "50;50;32" the first two
                                                            ' branches both run, so promj is 50, 32, 50, 32.
                                                            ' Round one reads 50, which equals prom1, and books
                                                            ' nothing; round two reads 32 and books "50/32". The
                                                            ' result is one "T komad" at 50 and one reducer.
                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                ' prom1 keeps the stored text, while prom2 comes
                                                                ' back from a Double. A largest size stored as
                                                                ' "63.0" therefore matches no table entry, even when
                                                                ' the smaller size would.
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            ' The tee chains are the same list as for two-line
                                                            ' joints. The list appears in eight places (start
                                                            ' and end points, two-, three- and four-line joints,
                                                            ' both counts), and they must stay alike for the
                                                            ' counts to agree.
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 2

                                                    End If
                                                End If
                                            End If

                                        End If


                                    ElseIf int_counter >= 3 Then

                                        ' A four-line joint (int_counter of 3 or more) is handled
                                        ' here.
                                        If dodatak1 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else
                                                Dim dodatak6() As String = dodatak1.Split(";")
                                                Dim a_length As Integer = UBound(dodatak6)
                                                ' A four-line joint needs exactly four diameters:
                                                ' this line's own and three others. Five or more
                                                ' lines at one point give a longer list, and nothing
                                                ' is counted for that point.
                                                If a_length = 3 Then
                                                    ' When all four sizes are equal, one cross of that
                                                    ' size is booked and no reducer.
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) And CDbl(dodatak6(0)) = CDbl(dodatak6(3)) Then
                                                        oboje_lc.Add(dodatak6(0))

                                                    Else
                                                        ' promj is declared inside this branch, so each
                                                        ' cross starts from an empty list and sizes from
                                                        ' another joint never carry over.
                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String


                                                        ' As for tees, these are placeholders. The largest
                                                        ' of the four values always satisfies its own branch
                                                        ' below, so prom1 is always reassigned.
                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        ' This is the same largest-value pick as for tees,
                                                        ' extended to four values. The order of the smaller
                                                        ' ones in promj does not change the result, because
                                                        ' each gets its own reducers.
                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(0)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(1)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) And
                                    CDbl(dodatak6(2)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(3))

                                                        End If

                                                        If CDbl(dodatak6(3)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(3)) >= CDbl(dodatak6(2)) And
                                  CDbl(dodatak6(3)) >= CDbl(dodatak6(0)) Then
                                                            prom1 = dodatak6(3)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(0))

                                                        End If




                                                        ' The cross is sized by the largest of the four
                                                        ' diameters.
                                                        oboje_lc.Add(prom1)

                                                        ' Example "40;110;63;50": only the second branch
                                                        ' runs, so prom1 is "110" and promj holds 40, 63,
                                                        ' 50. The cross is booked at 110. The step from 110
                                                        ' to 40 adds "110/63" and "63/40", 110 to 63 adds
                                                        ' "110/63" from the table, and 110 to 50 adds
                                                        ' "110/63" and "63/50", five reducer entries in all.
                                                        Dim counter3 As Integer = 0
                                                        ' The loop runs three times, once per smaller
                                                        ' diameter, reading the first three promj entries.
                                                        Do
                                                            prom2 = promj(counter3)


                                                            ' A tie example for crosses: "50;50;32;32" lets two
                                                            ' branches run, so promj holds six entries, 50, 32,
                                                            ' 32, 50, 32, 32. The loop reads only the first
                                                            ' three, books nothing for 50 and books "50/32"
                                                            ' twice.
                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                ' The same 23-pair table is searched once for each
                                                                ' smaller size of the cross.
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            ' A size outside the table and the chains, such as
                                                            ' 160 down to 63, becomes one direct reducer
                                                            ' "160/63" for this round.
                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 3
                                                    End If
                                                End If
                                            End If

                                        End If


                                    End If

                                    '-------------------------------

                                    For i23 As Integer = 0 To ii1.Count - 1
                                        ' The same scan now runs for the end point. It comes after
                                        ' the start point is settled, so entries taken there are
                                        ' already Null and cannot be counted a second time.
                                        If ii1(i23) = linija.ObjectId Then

                                            ' The end point must match exactly in X, Y and Z, as
                                            ' the start point did.
                                            If linija.EndPoint.X = pt1(i23).X Then
                                                If linija.EndPoint.Y = pt1(i23).Y Then
                                                    If linija.EndPoint.Z = pt1(i23).Z Then
                                                        ii1(i23) = ObjectId.Null

                                                        ' Example: if this "40" line ends where a later line
                                                        ' in the selection starts, this scan gives "40;40"
                                                        ' and this line books one "LUK d40". The later line
                                                        ' then finds both entries Null and books nothing
                                                        ' there.
                                                        If dodatak2 = "" Then

                                                            dodatak2 = tip1(i23)
                                                        Else

                                                            dodatak2 = dodatak2 + ";" + tip1(i23)
                                                        End If
                                                    End If
                                                End If
                                            End If


                                        ElseIf ii1(i23) = ObjectId.Null Then
                                        Else
                                            If linija.EndPoint.X = pt1(i23).X Then
                                                If linija.EndPoint.Y = pt1(i23).Y Then
                                                    If linija.EndPoint.Z = pt1(i23).Z Then
                                                        ' int_counter2 counts other lines at the end point,
                                                        ' the same way int_counter did at the start point.
                                                        int_counter2 = int_counter2 + 1
                                                        If dodatak2 = "" Then
                                                            dodatak2 = tip1(i23)
                                                        Else
                                                            dodatak2 = dodatak2 + ";" + tip1(i23)
                                                        End If
                                                        ii1(i23) = ObjectId.Null

                                                    End If

                                                End If

                                            End If

                                        End If

                                    Next
                                    ' The end point is classified by the same rules as the start
                                    ' point: a free end on another pipe goes to cijev1, two lines
                                    ' make an elbow, three a tee, four a cross.
                                    If int_counter2 = 0 Then
                                        ' dodatak2 is empty when an earlier line in the selection
                                        ' has already taken this end point; that earlier line
                                        ' booked it.
                                        If dodatak2 = "" Then

                                        Else
                                            ' No ";" in dodatak2 means no other line ends on this
                                            ' end point.
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            ' A lone end point is tested against the middle of
                                            ' every pipe, just as the start point was. If it lies
                                            ' on one, a tee is booked at this line's own size.
                                            If vece = 0 And lezi_na_cijevi(linija.EndPoint, pt1) Then
                                                'jedan komad
                                                cijev1.Add(dodatak2)
                                            Else

                                            End If
                                        End If

                                    ElseIf int_counter2 = 1 Then

                                        If dodatak2 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else

                                                Dim dodatak5() As String = dodatak2.Split(";")
                                                Dim a_length As Integer = UBound(dodatak5)

                                                'minimum lc
                                                If a_length = 1 Then
                                                    ' The two-line rule applies: equal sizes make one
                                                    ' elbow, unequal sizes make an elbow at the larger
                                                    ' size plus reducers.
                                                    If CDbl(dodatak5(0)) = CDbl(dodatak5(1)) Then
                                                        ' Equal sizes at the end point give one elbow under
                                                        ' the first text, which is this line's own size, and
                                                        ' no reducer.
                                                        komad1.Add(dodatak5(0))

                                                    Else

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        prom1 = dodatak5(0)
                                                        prom2 = dodatak5(1)

                                                        ' Larger first by number; prom1 and prom2 keep the
                                                        ' stored text for the lookup.
                                                        If CDbl(dodatak5(0)) > CDbl(dodatak5(1)) Then
                                                            prom1 = dodatak5(0)
                                                            prom2 = dodatak5(1)

                                                        Else

                                                            prom1 = dodatak5(1)
                                                            prom2 = dodatak5(0)

                                                        End If

                                                        ' The elbow is booked at the larger size, as at the
                                                        ' start point.
                                                        komad1.Add(prom1)
                                                        ' The same table, chains and direct fallback follow
                                                        ' as at the start point, repeated here in full.
                                                        Dim int_com As Integer = 0

                                                        For i222 As Integer = 0 To promjer2.Count - 1
                                                            If prom1 = promjer2(i222) And prom2 = protok2(i222) Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If
                                                        Next
                                                        ' Example at an end point: a "90" line ending where
                                                        ' a later "32" line starts gives prom1 "90" and
                                                        ' prom2 "32". The table has no 90/32, so the chain
                                                        ' adds "90/50" and "50/32", next to one "LUK d90".
                                                        If int_com = 0 Then
                                                            If prom1 = "110" And prom2 = "20" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")
                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "25" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "32" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "40" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/40")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "50" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/50")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "20" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "90" And prom2 = "25" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "32" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "40" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/40")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "20" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "25" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/25")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "32" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "63" And prom2 = "20" Then
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")

                                                                int_com = 1
                                                            End If


                                                        End If

                                                        ' A pair that is still unbooked here, such as "160"
                                                        ' down to "110", becomes one direct reducer
                                                        ' "160/110".
                                                        If int_com = 0 Then
                                                            redukcija1.Add(prom1 + "/" + prom2)
                                                            int_com = 1
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        End If


                                    ElseIf int_counter2 = 2 Then
                                        ' A three-line joint at the end point follows the same tee
                                        ' rules as at the start point, with dodatak2 in place of
                                        ' dodatak1.
                                        If dodatak2 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else

                                                Dim dodatak6() As String = dodatak2.Split(";")
                                                Dim a_length As Integer = UBound(dodatak6)

                                                ' Three diameters at the end point make a tee,
                                                ' following the start-point rules.
                                                If a_length = 2 Then
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) Then
                                                        cijev1.Add(dodatak6(0))

                                                    Else
                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        ' Example at an end point: for "20;20;40" only the
                                                        ' third branch runs, so prom1 is "40" and promj
                                                        ' holds 20, 20. Each round books "40/20", so the tee
                                                        ' adds "40/20" twice.
                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) Then
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))

                                                        End If

                                                        ' The tee is booked at the largest size; the two
                                                        ' smaller ones follow as reducers.
                                                        cijev1.Add(prom1)

                                                        ' Example: "32;32;25" books one "T komad d32". The
                                                        ' rounds read 32, which books nothing, and then 25,
                                                        ' which books "32/25" from the table.
                                                        Dim counter3 As Integer = 0
                                                        Do
                                                            prom2 = promj(counter3)


                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 2

                                                    End If
                                                End If
                                            End If

                                        End If


                                    ElseIf int_counter2 >= 3 Then

                                        ' Crosses at the end point repeat the start-point rules,
                                        ' using dodatak2 and int_counter2.
                                        If dodatak2 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else
                                                Dim dodatak6() As String = dodatak2.Split(";")
                                                Dim a_length As Integer = UBound(dodatak6)
                                                ' Four diameters at the end point make a cross; more
                                                ' than four lines book nothing.
                                                If a_length = 3 Then
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) And CDbl(dodatak6(0)) = CDbl(dodatak6(3)) Then
                                                        oboje_lc.Add(dodatak6(0))

                                                    Else

                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String


                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        ' Example at an end point: for "32;25;25;20" only
                                                        ' the first branch runs, so prom1 is "32" and promj
                                                        ' holds 25, 25, 20. The rounds book "32/25" twice
                                                        ' and "32/20" once, all from the table.
                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(0)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(1)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) And
                                    CDbl(dodatak6(2)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(3))

                                                        End If

                                                        If CDbl(dodatak6(3)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(3)) >= CDbl(dodatak6(2)) And
                                  CDbl(dodatak6(3)) >= CDbl(dodatak6(0)) Then
                                                            prom1 = dodatak6(3)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(0))

                                                        End If




                                                        ' The cross is booked at the largest of the four
                                                        ' sizes.
                                                        oboje_lc.Add(prom1)

                                                        Dim counter3 As Integer = 0
                                                        Do
                                                            prom2 = promj(counter3)


                                                            ' A tie example at an end point: for "63;63;63;20"
                                                            ' the first three branches all run, so promj starts
                                                            ' 63, 63, 20. The two 63 rounds book nothing, and
                                                            ' the 20 round finds no table pair and adds the
                                                            ' chain "63/25" and "25/20".
                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 3
                                                    End If
                                                End If
                                            End If

                                        End If


                                    End If

                                End If

                            End If


                        End If

                    Next

                    ' Both passes only read objects, so committing leaves the drawing as it was.
                    trans.Commit()

                End Using
            End If

            ' All lists are tested together. If the selection gave nothing countable, for example
            ' only blocks of unknown kinds, lines on unchosen layers or a cancelled prompt, the
            ' method stops here with the grid cleared and the form hidden, and no dialog appears.
            If blok_vodomjer_duzina.Count = 0 And komad1.Count = 0 And cijev1.Count = 0 And oboje_lc.Count = 0 And redukcija1.Count = 0 And
                blok_ventil.Count = 0 And blok_hidrant.Count = 0 And blok_vodomjer.Count = 0 And blok_wc.Count = 0 And blok_pisoar.Count = 0 And blok_bide.Count = 0 And blok_tus.Count = 0 And blok_kada.Count = 0 And blok_jakuzzi.Count = 0 And blok_umivaonik.Count = 0 And blok_ves_masina.Count = 0 And blok_sud_masina.Count = 0 And blok_sudoper.Count = 0 And blok_trocadero.Count = 0 And blok_holender_slavina.Count = 0 And blok_bojler.Count = 0 Then


                    Exit Sub
            Else

                'unesi polje i uvjet kad je 0
                Dim int_frm As Integer = 0

                ' int_frm is the index of the next new row. Each Rows.Add is followed by writing
                ' that row and raising int_frm by one, which keeps the two in step.
                Dim int_frm2 As Integer = 0

                ' There is one "CIJEV" row per diameter, and lengths with the same label are
                ' summed. For example, 2.50 and 1.20 of "32" give "CIJEV d32" = 3.70.
                For i2 As Integer = 0 To blok_vodomjer_duzina.Count - 1
                    ' int_frm2 is reset for each entry. It becomes 1 once an existing row with the
                    ' same label has taken the amount, and it stays 0 if a new row is needed.
                    int_frm2 = 0
                    ' The search covers every row in the grid, whichever group added it. The
                    ' labels of different groups begin with different words ("CIJEV", "LUK", "T
                    ' komad", "X komad", "Redukcija", "VENTIL", "VODOMJER"), so they never match
                    ' each other.
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        ' Every existing row is scanned for the label, so a row made earlier with
                        ' the same label also receives the amount.
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "CIJEV " + iz2 + cijev_promjer(i2) Then
                            ' The cell holds the running total as an Object, and + adds the new
                            ' length to it as a number. A row is created only when no row has its
                            ' label, so each label exists once and the amount reaches a single
                            ' row.
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + blok_vodomjer_duzina(i2)

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        ' Rows.Add appends one empty row at the end of the grid. Its two cells are
                        ' filled on the next lines.
                        frm_b_pub.DataGridView1.Rows.Add()
                        ' Column 0 holds the label and column 1 the amount. The label joins the
                        ' row title, iz2 and the line's size text: "CIJEV " + "fi" + "25" gives
                        ' "CIJEV fi25".
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "CIJEV " + iz2 + cijev_promjer(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_vodomjer_duzina(i2)

                        int_frm = int_frm + 1

                    End If

                Next

                ' Each komad1 entry adds one elbow to the row "LUK" + prefix + size.
                For i2 As Integer = 0 To komad1.Count - 1
                    ' Elbow rows are created after all pipe rows, so every "LUK" row appears below
                    ' the last "CIJEV" row.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "LUK " + iz2 + komad1(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "LUK " + iz2 + komad1(i2)

                        ' A new elbow row starts at 1 for the entry that created it. Later entries
                        ' with the same label raise it through the search above.
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If


                Next

                ' Each cijev1 entry adds one tee to the row "T komad" + prefix + size.
                For i2 As Integer = 0 To cijev1.Count - 1
                    ' Tee rows merge both sources of cijev1, three-line joints and branch ends
                    ' lying on another pipe, so "T komad d25" counts both together.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "T komad " + iz2 + cijev1(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "T komad " + iz2 + cijev1(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next

                '-------------------------- lc ---------------
                For i2 As Integer = 0 To oboje_lc.Count - 1
                    ' Each oboje_lc entry adds one cross to the row "X komad" + prefix + size.
                    int_frm2 = 0
                    ' A four-line joint adds exactly one entry to oboje_lc, and therefore one
                    ' count to its cross row.
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "X komad " + iz2 + oboje_lc(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "X komad " + iz2 + oboje_lc(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next


                ' Each reducer step is one count, e.g. "Redukcija d110/63". A chain therefore
                ' raises several rows by one each.
                For i2 As Integer = 0 To redukcija1.Count - 1
                    ' One joint can raise the same reducer row more than once: the cross example
                    ' 40, 110, 63, 50 adds three to the "110/63" row.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "Redukcija " + iz2 + redukcija1(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "Redukcija " + iz2 + redukcija1(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next
                ' There is one valve row per stored size text.
                For i2 As Integer = 0 To blok_ventil.Count - 1
                    ' Valve labels use the exact od2 text, so "20" and "20.0" make two rows,
                    ' unlike water meters below.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "VENTIL " + iz2 + blok_ventil(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "VENTIL " + iz2 + blok_ventil(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next

                ' Example: meter sizes 20, 20 and 25 give "VODOMJER d20" with 2 and "VODOMJER d25"
                ' with 1. The rows follow the order in which the sizes first appear.
                For i2 As Integer = 0 To blok_vodomjer.Count - 1
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        ' & joins the Double size using current-culture formatting, so the label
                        ' follows the same formatting every time it is built.
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "VODOMJER " & iz2 & blok_vodomjer(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "VODOMJER " & iz2 & blok_vodomjer(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next


                ' Fixture rows are appended without a label search, since each title occurs once
                ' and differs from every other row title.
                If blok_hidrant.Count > 0 Then
                    ' Fixture rows are added only for kinds that occurred, in this fixed order
                    ' from HIDRANT to BOJLER, after all sized rows.
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "HIDRANT"

                    ' The amount is the number of HIDRANT blocks that passed the layer test, since
                    ' each such block added one entry.
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_hidrant.Count

                    int_frm = int_frm + 1

                End If


                If blok_wc.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "WC"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_wc.Count

                    int_frm = int_frm + 1

                End If

                If blok_pisoar.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "PISOAR"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_pisoar.Count

                    int_frm = int_frm + 1

                End If

                If blok_bide.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "BIDE"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_bide.Count

                    int_frm = int_frm + 1

                End If
                If blok_tus.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "TUS"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_tus.Count

                    int_frm = int_frm + 1

                End If

                If blok_kada.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "KADA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_kada.Count

                    int_frm = int_frm + 1

                End If

                If blok_jakuzzi.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "JAKUZZI"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_jakuzzi.Count

                    int_frm = int_frm + 1

                End If

                If blok_umivaonik.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "UMIVAONIK"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_umivaonik.Count

                    int_frm = int_frm + 1

                End If

                ' The row title differs from the kind name read from the block.
                If blok_ves_masina.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    ' Blocks whose kind is "VES_MASINA" appear under the title "PERILICA RUBLJA".
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "PERILICA RUBLJA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_ves_masina.Count

                    int_frm = int_frm + 1

                End If

                If blok_sud_masina.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    ' Blocks whose kind is "SUD_MASINA" appear under the title "PERILICA SUDA".
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "PERILICA SUDA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_sud_masina.Count

                    int_frm = int_frm + 1

                End If

                If blok_sudoper.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "SUDOPER"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_sudoper.Count

                    int_frm = int_frm + 1

                End If
                If blok_trocadero.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "TROCADERO"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_trocadero.Count

                    int_frm = int_frm + 1

                End If
                If blok_holender_slavina.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    ' Blocks whose kind is "HOLENDER" appear under the title "HOLENDER SLAVINA".
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "HOLENDER SLAVINA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_holender_slavina.Count

                    int_frm = int_frm + 1

                End If
                If blok_bojler.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    ' BOJLER is the last row, and the grid is complete once it is written.
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "BOJLER"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_bojler.Count

                    int_frm = int_frm + 1

                End If

                ' The table is shown modally inside AutoCAD, and this call returns when the dialog
                ' is closed.
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_b_pub)

            End If


        End If

        ' The plan count follows the same steps as the branch above, except that line length
        ' ignores Z and vertical runs are taken from VERTIKALA and PROMJENA_VISINE blocks.
        If RadioButton1.Checked = True Then


            ' The plan count starts from fresh lists. Each branch declares its own locals, so
            ' nothing from the 3D branch carries over.
            Dim pt1 As New List(Of Point3d)
            Dim ii1 As New List(Of ObjectId)
            Dim tip1 As New List(Of String)

            ' This is the same reducer table as in the 3D count. Both copies must hold the same
            ' pairs for the two counts to agree.
            Dim promjer2 As New List(Of String)
            Dim protok2 As New List(Of String)

            ' The fitting lists fill exactly as in the 3D count. Only the lengths differ, plus the
            ' vertical amounts that come from blocks.
            Dim cijev1 As New List(Of String)
            Dim komad1 As New List(Of String)
            Dim redukcija1 As New List(Of String)


            Dim oboje_lc As New List(Of String)

            ' Valves and water meters are collected the same way in both counts.
            Dim blok_ventil As New List(Of String)
            Dim blok_vodomjer As New List(Of Double)
            ' blok_vodomjer_duzina here receives plan lengths, paired by index with cijev_promjer
            ' as in the 3D count.
            Dim blok_vodomjer_duzina As New List(Of Double)
            Dim cijev_promjer As New List(Of String)
            Dim blok_hidrant As New List(Of Double)
            Dim blok_wc As New List(Of Double)
            Dim blok_pisoar As New List(Of Double)
            Dim blok_bide As New List(Of Double)
            Dim blok_tus As New List(Of Double)
            Dim blok_kada As New List(Of Double)
            Dim blok_jakuzzi As New List(Of Double)
            Dim blok_umivaonik As New List(Of Double)
            Dim blok_ves_masina As New List(Of Double)
            Dim blok_sud_masina As New List(Of Double)
            Dim blok_sudoper As New List(Of Double)
            Dim blok_trocadero As New List(Of Double)
            Dim blok_holender_slavina As New List(Of Double)
            Dim blok_bojler As New List(Of Double)

            ' These hold the od2 size text of VERTIKALA and PROMJENA_VISINE blocks. Each block
            ' adds a fixed length from NumericUpDown1 or NumericUpDown2 to the pipe row of that
            ' size.
            Dim blok_vertikala As New List(Of String)
            Dim blok_promjena_visine As New List(Of String)


            'spajanje
            promjer2.Add("25")
            protok2.Add("20")
            promjer2.Add("32")
            protok2.Add("20")
            promjer2.Add("32")
            protok2.Add("25")
            promjer2.Add("40")
            protok2.Add("20")
            promjer2.Add("40")
            protok2.Add("25")
            promjer2.Add("40")
            protok2.Add("32")
            promjer2.Add("50")
            protok2.Add("20")
            promjer2.Add("50")
            protok2.Add("25")
            promjer2.Add("50")
            protok2.Add("32")
            promjer2.Add("50")
            protok2.Add("40")
            promjer2.Add("63")
            protok2.Add("25")
            promjer2.Add("63")
            protok2.Add("32")
            promjer2.Add("63")
            protok2.Add("40")
            promjer2.Add("63")
            protok2.Add("50")
            promjer2.Add("75")
            protok2.Add("40")
            promjer2.Add("75")
            protok2.Add("50")
            promjer2.Add("75")
            protok2.Add("63")
            promjer2.Add("90")
            protok2.Add("50")
            promjer2.Add("90")
            protok2.Add("63")
            promjer2.Add("90")
            protok2.Add("75")
            promjer2.Add("110")
            protok2.Add("63")
            promjer2.Add("110")
            protok2.Add("75")
            promjer2.Add("110")
            protok2.Add("90")

            Timedate()

            ' As in the 3D count, only the drawing in the active window is read.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ppo2 As New PromptPointOptions("")
            ' The selection filter is the same as in the 3D count: SolvoZa xdata on a block
            ' reference or a line.
            Dim typeValue(4) As TypedValue
            typeValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"), 0)
            typeValue.SetValue(New TypedValue(DxfCode.Operator, "<or"), 1)
            typeValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 2)
            typeValue.SetValue(New TypedValue(DxfCode.Start, "Line,"), 3)
            typeValue.SetValue(New TypedValue(DxfCode.Operator, "or>"), 4)

            Dim sf As New SelectionFilter(typeValue)
            Dim acSSPrompt As PromptSelectionResult

            ' The prompt for the plan count uses the same filter, so the user picks from the same
            ' kinds of objects.
            acSSPrompt = doc.Editor.GetSelection(sf)

            ' A cancelled or otherwise unfinished selection skips both passes, and the plan
            ' count's empty check then ends the method.
            If acSSPrompt.Status = PromptStatus.OK Then
                Dim objectsCollection As New ObjectIdCollection
                objectsCollection = New ObjectIdCollection(acSSPrompt.Value.GetObjectIds())


                ' One read-only transaction holds both passes; the plan count does not write to
                ' the drawing either.
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                        OpenMode.ForRead)

                    ' The first pass collects line endpoints and block kinds as in the 3D count;
                    ' joints wait for the second pass.
                    For Each ob As Object In objectsCollection


                        Dim ent As Entity = CType(trans.GetObject(ob, OpenMode.ForRead), Entity)

                        ' The layer rule is the same as in the 3D count; the second pass below
                        ' must use the same test.
                        If RadioButton3.Checked = False And (ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD") Then

                        ElseIf RadioButton4.Checked = False And (ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD") Then

                        ElseIf RadioButton5.Checked = False And ent.Layer = "SolvoZa_HID_VOD" Then

                        Else
                            ' In the first pass only lines feed pt1 and the lengths. Blocks are
                            ' read in the BlockReference test below.
                            If TypeOf ent Is Line Then
                                Dim linija As Line = CType(ent, Line)
                                ' Ako je kao xdata ucitaj punjenje
                                Dim rbin11 As ResultBuffer = linija.GetXDataForApplication("SolvoZa")
                                ' A selected line without SolvoZa xdata ends the command with no
                                ' table.
                                If rbin11 Is Nothing Then

                                    ' The whole plan count ends here, with no rows and no dialog,
                                    ' in the same way as the 3D count.
                                    trans.Dispose()
                                    Exit Sub
                                Else

                                End If

                                ' The defaults are "0" again, so a line with no diameter value is
                                ' counted under size "0" in every row it reaches.
                                Dim gra1 As String = "0"

                                Dim tip As String = "0"

                                Dim s1 As String = "0"
                                Dim s2 As String = "0"

                                Dim red As String = "0"
                                Dim komada As String = "0"

                                Dim s3 As String = "0"
                                Dim s4 As String = "0"
                                Dim s5 As String = "0"
                                Dim s6 As String = "0"
                                Dim s7 As String = "0"
                                Dim s8 As String = "0"
                                Dim s9 As String = "0"


                                Dim s10 As String = "0"
                                Dim s11 As String = "0"
                                Dim s12 As String = "0"


                                Dim counter As Integer = 0

                                ' counter 0 is the application name; red arrives at counter 4.
                                For Each tval As TypedValue In rbin11
                                    If counter = 0 Then
                                        gra1 = tval.Value.ToString
                                    End If
                                    If counter = 1 Then

                                        tip = tval.Value.ToString

                                    End If

                                    If counter = 2 Then
                                        s1 = tval.Value.ToString
                                    End If
                                    If counter = 3 Then
                                        s2 = tval.Value.ToString
                                    End If

                                    If counter = 4 Then
                                        ' red is the diameter text for this line's pipe row and
                                        ' its joints.
                                        red = tval.Value.ToString
                                    End If

                                    If counter = 5 Then
                                        komada = tval.Value.ToString
                                    End If
                                    If counter = 6 Then
                                        s3 = tval.Value.ToString 'X-Komada iliti komadi 
                                    End If

                                    If counter = 7 Then
                                        s4 = tval.Value.ToString 'komad na
                                    End If


                                    If counter = 8 Then
                                        s5 = tval.Value.ToString  'redukcija od
                                    End If

                                    If counter = 9 Then
                                        s6 = tval.Value.ToString  'redukcija na
                                    End If


                                    If counter = 10 Then
                                        s7 = tval.Value.ToString
                                    End If

                                    If counter = 11 Then
                                        s8 = tval.Value.ToString
                                    End If

                                    If counter = 12 Then
                                        s9 = tval.Value.ToString
                                    End If


                                    If counter = 13 Then
                                        s10 = tval.Value.ToString
                                    End If

                                    If counter = 14 Then
                                        s11 = tval.Value.ToString
                                    End If

                                    If counter = 15 Then
                                        s12 = tval.Value.ToString
                                    End If
                                    counter = counter + 1
                                Next


                                'test da li je tacka ili zarez

                                Dim vel As Double = 0.6

                                ' The current culture's decimal separator is taken from how 0.6
                                ' prints, so that CDbl later parses the values.
                                If Mid(vel.ToString, 2, 1) = "." Then

                                    gra1 = gra1.Replace(",", ".")
                                    tip = tip.Replace(",", ".")
                                    s1 = s1.Replace(",", ".")
                                    s2 = s2.Replace(",", ".")
                                    ' red is normalized here as in the 3D count. The same text
                                    ' later names pipe rows, and it must equal a block's od2 text
                                    ' for a vertical amount to join that line's row.
                                    red = red.Replace(",", ".")
                                    komada = komada.Replace(",", ".")
                                    s3 = s3.Replace(",", ".")
                                    s4 = s4.Replace(",", ".")
                                    s5 = s5.Replace(",", ".")
                                    s6 = s6.Replace(",", ".")
                                    s7 = s7.Replace(",", ".")
                                    s8 = s8.Replace(",", ".")
                                    s9 = s9.Replace(",", ".")
                                    s10 = s10.Replace(",", ".")
                                    s11 = s11.Replace(",", ".")
                                    s12 = s12.Replace(",", ".")


                                End If

                                If Mid(vel.ToString, 2, 1) = "," Then

                                    gra1 = gra1.Replace(".", ",")
                                    tip = tip.Replace(".", ",")
                                    s1 = s1.Replace(".", ",")
                                    s2 = s2.Replace(".", ",")
                                    red = red.Replace(".", ",")
                                    komada = komada.Replace(".", ",")
                                    s3 = s3.Replace(".", ",")
                                    s4 = s4.Replace(".", ",")
                                    s5 = s5.Replace(".", ",")
                                    s6 = s6.Replace(".", ",")
                                    s7 = s7.Replace(".", ",")
                                    s8 = s8.Replace(".", ",")
                                    s9 = s9.Replace(".", ",")
                                    s10 = s10.Replace(".", ",")
                                    s11 = s11.Replace(".", ",")
                                    s12 = s12.Replace(".", ",")


                                End If

                                ' The zero-length test uses Z as well. A line that is vertical in
                                ' plan (same X and Y, different Z) is kept: it still adds
                                ' endpoints for the joint scan but contributes a plan length of 0.
                                If linija.StartPoint.X = linija.EndPoint.X And linija.StartPoint.Y = linija.EndPoint.Y And linija.StartPoint.Z = linija.EndPoint.Z Then

                                Else

                                    ' Start point then end point, with id and diameter at matching
                                    ' indexes in pt1, ii1 and tip1.
                                    pt1.Add(linija.StartPoint)
                                    ii1.Add(linija.ObjectId)
                                    tip1.Add(red)

                                    pt1.Add(linija.EndPoint)
                                    ii1.Add(linija.ObjectId)
                                    tip1.Add(red)


                                    ' This is the plan length, with Z ignored. A line from (0,0,0)
                                    ' to (300,400,120) gives sqrt(90000+160000) = 500, so 5.00.
                                    Dim dx22 As Double = linija.StartPoint.X - linija.EndPoint.X
                                    Dim dy22 As Double = linija.StartPoint.Y - linija.EndPoint.Y

                                    Dim pow0 As Double = 2
                                    ' res1 is the squared plan distance. Example: a line from
                                    ' (100,0,0) to (100,250,500) gives dx 0 and dy -250, so res1
                                    ' is 62500 and the length 2.50; the 500 of height is left out.
                                    Dim res1 = dx22 ^ pow0 + dy22 ^ pow0
                                    ' As in the 3D count, each line is rounded to two places on
                                    ' its own before the rows sum the values.
                                    Dim res2 = Math.Round(Math.Sqrt(res1) * 0.01, 2)
                                    ' Each line adds one entry even when its plan length is 0. A
                                    ' size used only by risers therefore still gets a pipe row,
                                    ' which holds 0 until vertical amounts are added.
                                    blok_vodomjer_duzina.Add(res2)
                                    ' The diameter text is stored unchanged, so a plan length and
                                    ' a vertical amount land in one row only when the line's red
                                    ' and the block's od2 are the same text.
                                    cijev_promjer.Add(red)

                                End If


                            End If

                            If TypeOf (ent) Is BlockReference Then
                                Dim blokic As BlockReference
                                blokic = ent
                                Dim rbin10 As ResultBuffer = blokic.GetXDataForApplication("SolvoZa")
                                ' A selected block without SolvoZa xdata ends the command with no
                                ' table.
                                If rbin10 Is Nothing Then

                                    ' This is the same early end as for lines: the transaction is
                                    ' dropped and no table is shown.
                                    trans.Dispose()
                                    Exit Sub
                                Else

                                End If

                                ' Block values default to "0", so a VERTIKALA block that lacks its
                                ' size adds its amount to the row "CIJEV " + iz2 + "0".
                                Dim ws1 As String = "0"
                                Dim ws2 As String = "0"
                                Dim ws3 As String = "0"
                                Dim od1 As String = "0"
                                Dim od2 As String = "0"
                                Dim od3 As String = "0"
                                Dim od4 As String = "0"
                                Dim od5 As String = "0"
                                Dim od6 As String = "0"
                                Dim od7 As String = "0"
                                Dim od8 As String = "0"

                                Dim od9 As String = "0"

                                Dim od10 As String = "0"
                                Dim od11 As String = "0"
                                Dim od12 As String = "0"
                                Dim sif As String = "0"

                                ' counter2 again maps positions: ws3 at 2 and od2 at 4 are the two
                                ' values this count uses.
                                Dim counter2 As Integer = 0
                                ' The block xdata layout is the same as in the 3D count: ws3 is
                                ' the kind and od2 the size.
                                For Each tval4 As TypedValue In rbin10
                                    If counter2 = 0 Then

                                        ws1 = tval4.Value.ToString
                                    End If
                                    If counter2 = 1 Then

                                        ws2 = tval4.Value.ToString
                                    End If
                                    If counter2 = 2 Then

                                        ws3 = tval4.Value.ToString
                                    End If
                                    If counter2 = 3 Then

                                        od1 = tval4.Value.ToString
                                    End If

                                    If counter2 = 4 Then

                                        ' In the plan count od2 serves four kinds: valve, water
                                        ' meter, VERTIKALA and PROMJENA_VISINE sizes.
                                        od2 = tval4.Value.ToString
                                    End If

                                    If counter2 = 5 Then

                                        od3 = tval4.Value.ToString
                                    End If

                                    If counter2 = 6 Then

                                        od4 = tval4.Value.ToString
                                    End If
                                    If counter2 = 7 Then

                                        od5 = tval4.Value.ToString
                                    End If
                                    If counter2 = 8 Then

                                        od6 = tval4.Value.ToString
                                    End If
                                    If counter2 = 9 Then

                                        od7 = tval4.Value.ToString
                                    End If
                                    If counter2 = 10 Then

                                        od8 = tval4.Value.ToString
                                    End If
                                    If counter2 = 11 Then

                                        od9 = tval4.Value.ToString
                                    End If

                                    If counter2 = 12 Then

                                        od10 = tval4.Value.ToString
                                    End If

                                    If counter2 = 13 Then

                                        od11 = tval4.Value.ToString
                                    End If
                                    If counter2 = 14 Then

                                        od12 = tval4.Value.ToString
                                    End If
                                    If counter2 = 15 Then

                                        sif = tval4.Value.ToString
                                    End If

                                    counter2 = counter2 + 1


                                Next
                                'test da li je tacka ili zarez
                                Dim vel4 As Double = 0.6


                                If Mid(vel4.ToString, 2, 1) = "." Then

                                    ws1 = ws1.Replace(",", ".")
                                    ws2 = ws2.Replace(",", ".")
                                    ws3 = ws3.Replace(",", ".")
                                    od1 = od1.Replace(",", ".")
                                    od2 = od2.Replace(",", ".")
                                    od3 = od3.Replace(",", ".")
                                    od4 = od4.Replace(",", ".")
                                    od5 = od5.Replace(",", ".")
                                    od6 = od6.Replace(",", ".")
                                    od7 = od7.Replace(",", ".")
                                    od8 = od8.Replace(",", ".")
                                    od9 = od9.Replace(",", ".")
                                    od10 = od10.Replace(",", ".")
                                    od11 = od11.Replace(",", ".")
                                    od12 = od12.Replace(",", ".")
                                    sif = sif.Replace(",", ".")

                                End If

                                If Mid(vel4.ToString, 2, 1) = "," Then

                                    ws1 = ws1.Replace(".", ",")
                                    ws2 = ws2.Replace(".", ",")
                                    ws3 = ws3.Replace(".", ",")
                                    od1 = od1.Replace(".", ",")
                                    od2 = od2.Replace(".", ",")
                                    od3 = od3.Replace(".", ",")
                                    od4 = od4.Replace(".", ",")
                                    od5 = od5.Replace(".", ",")
                                    od6 = od6.Replace(".", ",")
                                    od7 = od7.Replace(".", ",")
                                    od8 = od8.Replace(".", ",")
                                    od9 = od9.Replace(".", ",")
                                    od10 = od10.Replace(".", ",")
                                    od11 = od11.Replace(".", ",")
                                    od12 = od12.Replace(".", ",")
                                    sif = sif.Replace(".", ",")

                                End If

                                ' Kind names are compared exactly; unknown kinds are counted
                                ' nowhere.
                                If ws3 = "VENTIL" Then
                                    blok_ventil.Add(od2)
                                End If


                                If ws3 = "HIDRANT" Then
                                    blok_hidrant.Add(1)
                                End If

                                ' od2 is converted to Double for water meters.
                                If ws3 = "VODOMJER" Then
                                    blok_vodomjer.Add(od2)
                                End If

                                If ws3 = "WC" Then
                                    blok_wc.Add(1)
                                End If
                                If ws3 = "PISOAR" Then
                                    blok_pisoar.Add(1)
                                End If

                                If ws3 = "BIDE" Then
                                    blok_bide.Add(1)
                                End If

                                If ws3 = "TUS" Then
                                    blok_tus.Add(1)
                                End If

                                If ws3 = "KADA" Then
                                    blok_kada.Add(1)
                                End If

                                If ws3 = "JAKUZZI" Then
                                    blok_jakuzzi.Add(1)
                                End If

                                If ws3 = "UMIVAONIK" Then
                                    blok_umivaonik.Add(1)
                                End If

                                If ws3 = "VES_MASINA" Then
                                    blok_ves_masina.Add(1)
                                End If

                                If ws3 = "SUD_MASINA" Then
                                    blok_sud_masina.Add(1)
                                End If

                                If ws3 = "SUDOPER" Then
                                    blok_sudoper.Add(1)
                                End If


                                If ws3 = "TROCADERO" Then
                                    blok_trocadero.Add(1)
                                End If

                                If ws3 = "HOLENDER" Then
                                    blok_holender_slavina.Add(1)
                                End If

                                If ws3 = "BOJLER" Then
                                    ' After BOJLER come the two kinds that only the plan count
                                    ' recognizes; the 3D count has no tests for them.
                                    blok_bojler.Add(1)
                                End If
                                ' VERTIKALA keeps od2 as text. Each such block later adds
                                ' NumericUpDown1.Value of pipe at that size.
                                If ws3 = "VERTIKALA" Then
                                    blok_vertikala.Add(od2)
                                End If
                                ' PROMJENA_VISINE keeps od2 as text, and each such block later
                                ' adds NumericUpDown2.Value of pipe at that size.
                                If ws3 = "PROMJENA_VISINE" Then
                                    blok_promjena_visine.Add(od2)
                                End If

                            End If

                        End If

                    Next

                    ' The second pass resolves joints with the same rules as the 3D count and may
                    ' start only after every endpoint is in pt1.
                    For Each ob As Object In objectsCollection

                        ' The counters and size lists are declared inside the loop body, so each
                        ' object starts with zero counts and empty strings.
                        Dim int_counter As Integer = 0
                        Dim int_counter2 As Integer = 0

                        Dim dodatak1 As String = ""
                        Dim dodatak2 As String = ""

                        Dim ent As Entity = CType(trans.GetObject(ob, OpenMode.ForRead), Entity)
                        ' The test must match the first-pass layer test so that both passes see
                        ' the same lines.
                        If RadioButton3.Checked = False And (ent.Layer = "SolvoZa_SAN_HL_VOD" Or ent.Layer = "SolvoZa_SAN_TL_VOD" Or ent.Layer = "SolvoZa_SAN_CIR_VOD") Then

                        ElseIf RadioButton4.Checked = False And (ent.Layer = "SolvoZa_TEH_HL_VOD" Or ent.Layer = "SolvoZa_TEH_TL_VOD" Or ent.Layer = "SolvoZa_TEH_CIR_VOD") Then

                        ElseIf RadioButton5.Checked = False And ent.Layer = "SolvoZa_HID_VOD" Then

                        Else

                            ' Only lines are scanned for joints. Blocks, VERTIKALA and
                            ' PROMJENA_VISINE included, take no part in fittings, whatever length
                            ' they add.
                            If TypeOf ent Is Line Then
                                Dim linija As Line = CType(ent, Line)
                                '------------------------------------------------------------------

                                If linija.StartPoint.X = linija.EndPoint.X And linija.StartPoint.Y = linija.EndPoint.Y And linija.StartPoint.Z = linija.EndPoint.Z Then

                                Else
                                    ' This scan finds the start point. Own entries are taken
                                    ' without counting, and other lines' unused entries raise
                                    ' int_counter; both are marked Null.
                                    For i22 As Integer = 0 To ii1.Count - 1
                                        If ii1(i22) = linija.ObjectId Then

                                            If linija.StartPoint.X = pt1(i22).X Then
                                                If linija.StartPoint.Y = pt1(i22).Y Then
                                                    If linija.StartPoint.Z = pt1(i22).Z Then
                                                        ii1(i22) = ObjectId.Null
                                                        If dodatak1 = "" Then

                                                            dodatak1 = tip1(i22)
                                                        Else

                                                            dodatak1 = dodatak1 + ";" + tip1(i22)
                                                        End If
                                                    End If
                                                End If
                                            End If


                                        ElseIf ii1(i22) = ObjectId.Null Then
                                        Else
                                            ' Joints still compare Z. In the plan count, two lines
                                            ' that meet in plan at different heights are not
                                            ' joined.
                                            If linija.StartPoint.X = pt1(i22).X Then
                                                If linija.StartPoint.Y = pt1(i22).Y Then
                                                    If linija.StartPoint.Z = pt1(i22).Z Then
                                                        ' Example: in the plan count, line ends at
                                                        ' (500,500,0) and (500,500,300) share X and Y but
                                                        ' not Z, so neither counts the other, and each end
                                                        ' is treated as free.
                                                        int_counter = int_counter + 1
                                                        If dodatak1 = "" Then
                                                            dodatak1 = tip1(i22)
                                                        Else
                                                            dodatak1 = dodatak1 + ";" + tip1(i22)
                                                        End If
                                                        ' Marked as used, so this joint is booked once, by
                                                        ' the first line in selection order that reaches it.
                                                        ii1(i22) = ObjectId.Null

                                                    End If
                                                End If
                                            End If
                                        End If

                                    Next
                                    ' As in the 3D count: 0 is a free end (a tee only on another
                                    ' pipe), 1 an elbow, 2 a tee, and 3 or more a cross.
                                    If int_counter = 0 Then
                                        ' dodatak1 is empty when an earlier line already took this
                                        ' point.
                                        If dodatak1 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            ' In VB, And evaluates both sides, so lezi_na_cijevi
                                            ' runs for every such end. It walks all pairs in pt1,
                                            ' so each call scans every counted line.
                                            If vece = 0 And lezi_na_cijevi(linija.StartPoint, pt1) Then
                                                'jedan komad
                                                cijev1.Add(dodatak1)
                                            Else

                                            End If
                                        End If


                                    ElseIf int_counter = 1 Then
                                        ' Two-line joints in the plan count use the same elbow and
                                        ' reducer rules as the 3D count. Lengths play no part in
                                        ' joints, so the same drawing gives the same fittings in
                                        ' both counts.
                                        If dodatak1 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else

                                                Dim dodatak5() As String = dodatak1.Split(";")
                                                Dim a_length As Integer = UBound(dodatak5)

                                                ' Two diameters make an elbow at the larger size,
                                                ' plus reducers when the sizes differ.
                                                If a_length = 1 Then

                                                    'minimum lc
                                                    If CDbl(dodatak5(0)) = CDbl(dodatak5(1)) Then
                                                        komad1.Add(dodatak5(0))

                                                    Else

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        prom1 = dodatak5(0)
                                                        prom2 = dodatak5(1)

                                                        ' The comparison is by number, but prom1 and prom2
                                                        ' keep the stored text for the table lookup.
                                                        If CDbl(dodatak5(0)) > CDbl(dodatak5(1)) Then
                                                            prom1 = dodatak5(0)
                                                            prom2 = dodatak5(1)

                                                        Else

                                                            prom1 = dodatak5(1)
                                                            prom2 = dodatak5(0)

                                                        End If

                                                        ' The elbow is booked at the larger size before the
                                                        ' reducers: "40;25" gives "LUK d40" and "40/25".
                                                        komad1.Add(prom1)
                                                        Dim int_com As Integer = 0

                                                        ' At most one table pair matches, since each pair
                                                        ' appears once.
                                                        For i222 As Integer = 0 To promjer2.Count - 1
                                                            If prom1 = promjer2(i222) And prom2 = protok2(i222) Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If
                                                        Next
                                                        ' If no single step fits, the fixed chains through
                                                        ' 63, 50, 40 or 25 apply.
                                                        If int_com = 0 Then
                                                            ' Every step of every chain is itself a table pair,
                                                            ' so for the standard sizes, reducer rows only ever
                                                            ' name pairs that appear in promjer2 and protok2.
                                                            If prom1 = "110" And prom2 = "20" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")
                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "25" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "32" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "40" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/40")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "50" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/50")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "20" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "90" And prom2 = "25" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "32" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "40" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/40")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "20" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "25" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/25")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "32" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "63" And prom2 = "20" Then
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")

                                                                int_com = 1
                                                            End If


                                                        End If

                                                        ' Pairs outside the table and the chains become one
                                                        ' direct "larger/smaller" reducer.
                                                        If int_com = 0 Then
                                                            redukcija1.Add(prom1 + "/" + prom2)
                                                            int_com = 1
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        End If


                                    ElseIf int_counter = 2 Then
                                        If dodatak1 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else
                                                'minimum 2 lc
                                                Dim dodatak6() As String = dodatak1.Split(";")
                                                Dim a_length As Integer = UBound(dodatak6)
                                                ' Three diameters make a tee; other list lengths
                                                ' book nothing.
                                                If a_length = 2 Then
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) Then
                                                        cijev1.Add(dodatak6(0))

                                                    Else
                                                        ' promj takes the smaller sizes as Double, and each
                                                        ' one returns to text when read into prom2.
                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) Then
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))

                                                        End If



                                                        ' The tee is booked at the largest size.
                                                        cijev1.Add(prom1)

                                                        ' Example "110;50;50": prom1 is "110" and promj
                                                        ' holds 50, 50. Each round books the chain "110/63"
                                                        ' and "63/50", so the tee adds "110/63" twice and
                                                        ' "63/50" twice.
                                                        Dim counter3 As Integer = 0
                                                        ' The loop runs twice, once per smaller diameter.
                                                        Do
                                                            prom2 = promj(counter3)


                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 2

                                                    End If
                                                End If
                                            End If

                                        End If


                                    ElseIf int_counter >= 3 Then

                                        ' Crosses at a start point in the plan count follow the 3D
                                        ' rules unchanged.
                                        If dodatak1 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak1, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else
                                                Dim dodatak6() As String = dodatak1.Split(";")
                                                Dim a_length As Integer = UBound(dodatak6)
                                                ' Four diameters make a cross. Five or more lines at
                                                ' one point book nothing.
                                                If a_length = 3 Then
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) And CDbl(dodatak6(0)) = CDbl(dodatak6(3)) Then
                                                        oboje_lc.Add(dodatak6(0))

                                                    Else
                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String


                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(0)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(1)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) And
                                    CDbl(dodatak6(2)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(3))

                                                        End If

                                                        If CDbl(dodatak6(3)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(3)) >= CDbl(dodatak6(2)) And
                                  CDbl(dodatak6(3)) >= CDbl(dodatak6(0)) Then
                                                            prom1 = dodatak6(3)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(0))

                                                        End If




                                                        ' The cross is booked at the largest size; the three
                                                        ' smaller sizes get reducers below.
                                                        oboje_lc.Add(prom1)

                                                        ' Example: "75;40;40;40" books "X komad d75", and
                                                        ' the three rounds each book "75/40" from the table.
                                                        Dim counter3 As Integer = 0
                                                        ' The loop runs three times, once per smaller
                                                        ' diameter.
                                                        Do
                                                            prom2 = promj(counter3)


                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 3
                                                    End If
                                                End If
                                            End If

                                        End If


                                    End If

                                    '-------------------------------

                                    For i23 As Integer = 0 To ii1.Count - 1
                                        ' The end-point scan runs after the start point is
                                        ' settled, so entries taken there are already Null.
                                        If ii1(i23) = linija.ObjectId Then

                                            If linija.EndPoint.X = pt1(i23).X Then
                                                If linija.EndPoint.Y = pt1(i23).Y Then
                                                    If linija.EndPoint.Z = pt1(i23).Z Then
                                                        ii1(i23) = ObjectId.Null

                                                        If dodatak2 = "" Then

                                                            dodatak2 = tip1(i23)
                                                        Else

                                                            dodatak2 = dodatak2 + ";" + tip1(i23)
                                                        End If
                                                    End If
                                                End If
                                            End If


                                        ElseIf ii1(i23) = ObjectId.Null Then
                                        Else
                                            If linija.EndPoint.X = pt1(i23).X Then
                                                If linija.EndPoint.Y = pt1(i23).Y Then
                                                    If linija.EndPoint.Z = pt1(i23).Z Then
                                                        int_counter2 = int_counter2 + 1
                                                        If dodatak2 = "" Then
                                                            dodatak2 = tip1(i23)
                                                        Else
                                                            dodatak2 = dodatak2 + ";" + tip1(i23)
                                                        End If
                                                        ii1(i23) = ObjectId.Null

                                                    End If

                                                End If

                                            End If

                                        End If

                                    Next
                                    ' The end point follows the same classification as the start
                                    ' point.
                                    If int_counter2 = 0 Then
                                        If dodatak2 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            ' As at the start point, a lone end lying in the
                                            ' middle of another pipe books a tee sized by this
                                            ' line, not by the pipe it lands on.
                                            If vece = 0 And lezi_na_cijevi(linija.EndPoint, pt1) Then
                                                'jedan komad
                                                cijev1.Add(dodatak2)
                                            Else

                                            End If
                                        End If

                                    ElseIf int_counter2 = 1 Then

                                        ' Two diameters at the end point make an elbow.
                                        If dodatak2 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else

                                                Dim dodatak5() As String = dodatak2.Split(";")
                                                Dim a_length As Integer = UBound(dodatak5)

                                                'minimum lc
                                                If a_length = 1 Then
                                                    If CDbl(dodatak5(0)) = CDbl(dodatak5(1)) Then
                                                        komad1.Add(dodatak5(0))

                                                    Else

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        prom1 = dodatak5(0)
                                                        prom2 = dodatak5(1)

                                                        ' Unequal sizes: the larger number becomes prom1.
                                                        ' For example, "25;32" gives prom1 "32" and prom2
                                                        ' "25", which yields "LUK d32" and the reducer
                                                        ' "32/25".
                                                        If CDbl(dodatak5(0)) > CDbl(dodatak5(1)) Then
                                                            prom1 = dodatak5(0)
                                                            prom2 = dodatak5(1)

                                                        Else

                                                            prom1 = dodatak5(1)
                                                            prom2 = dodatak5(0)

                                                        End If

                                                        komad1.Add(prom1)
                                                        Dim int_com As Integer = 0

                                                        For i222 As Integer = 0 To promjer2.Count - 1
                                                            If prom1 = promjer2(i222) And prom2 = protok2(i222) Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If
                                                        Next
                                                        If int_com = 0 Then
                                                            If prom1 = "110" And prom2 = "20" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")
                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "25" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "32" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "40" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/40")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "110" And prom2 = "50" Then
                                                                redukcija1.Add("110/63")
                                                                redukcija1.Add("63/50")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "20" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "90" And prom2 = "25" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/25")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "32" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "90" And prom2 = "40" Then
                                                                redukcija1.Add("90/50")
                                                                redukcija1.Add("50/40")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "20" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/20")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "25" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/25")

                                                                int_com = 1
                                                            End If


                                                            If prom1 = "75" And prom2 = "32" Then
                                                                redukcija1.Add("75/40")
                                                                redukcija1.Add("40/32")

                                                                int_com = 1
                                                            End If

                                                            If prom1 = "63" And prom2 = "20" Then
                                                                redukcija1.Add("63/25")
                                                                redukcija1.Add("25/20")

                                                                int_com = 1
                                                            End If


                                                        End If

                                                        If int_com = 0 Then
                                                            redukcija1.Add(prom1 + "/" + prom2)
                                                            int_com = 1
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        End If


                                    ElseIf int_counter2 = 2 Then
                                        If dodatak2 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else

                                                Dim dodatak6() As String = dodatak2.Split(";")
                                                Dim a_length As Integer = UBound(dodatak6)

                                                ' Three diameters at the end point make a tee.
                                                If a_length = 2 Then
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) Then
                                                        cijev1.Add(dodatak6(0))

                                                    Else
                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String

                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        ' A tie example: for "63;75;75" the second and third
                                                        ' branches both run, so promj starts 63, 75. Round
                                                        ' one books "75/63" from the table, and round two
                                                        ' reads 75, equal to prom1, and books nothing.
                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) Then
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))

                                                        End If

                                                        cijev1.Add(prom1)

                                                        Dim counter3 As Integer = 0
                                                        Do
                                                            prom2 = promj(counter3)


                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 2

                                                    End If
                                                End If
                                            End If

                                        End If


                                    ElseIf int_counter2 >= 3 Then

                                        If dodatak2 = "" Then

                                        Else
                                            Dim vece As Integer = InStr(1, dodatak2, ";", CompareMethod.Binary)
                                            If vece = 0 Then

                                            Else
                                                Dim dodatak6() As String = dodatak2.Split(";")
                                                Dim a_length As Integer = UBound(dodatak6)
                                                ' Four diameters at the end point make a cross.
                                                If a_length = 3 Then
                                                    If CDbl(dodatak6(0)) = CDbl(dodatak6(1)) And CDbl(dodatak6(0)) = CDbl(dodatak6(2)) And CDbl(dodatak6(0)) = CDbl(dodatak6(3)) Then
                                                        oboje_lc.Add(dodatak6(0))

                                                    Else

                                                        Dim promj = New List(Of Double)
                                                        promj.Clear()

                                                        Dim prom1 As String
                                                        Dim prom2 As String


                                                        prom1 = dodatak6(0)
                                                        prom2 = dodatak6(1)

                                                        ' A tie example for crosses: for "90;32;90;90" three
                                                        ' branches run, and promj starts 32, 90, 90. The 32
                                                        ' round adds the chain "90/50" and "50/32", and the
                                                        ' two 90 rounds book nothing.
                                                        If CDbl(dodatak6(0)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(0)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(0)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(0)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))
                                                        End If
                                                        If CDbl(dodatak6(1)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(1)) >= CDbl(dodatak6(2)) And
                                    CDbl(dodatak6(1)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(1)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(3))

                                                        End If


                                                        If CDbl(dodatak6(2)) >= CDbl(dodatak6(0)) And CDbl(dodatak6(2)) >= CDbl(dodatak6(1)) And
                                    CDbl(dodatak6(2)) >= CDbl(dodatak6(3)) Then
                                                            prom1 = dodatak6(2)
                                                            promj.Add(dodatak6(0))
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(3))

                                                        End If

                                                        If CDbl(dodatak6(3)) >= CDbl(dodatak6(1)) And CDbl(dodatak6(3)) >= CDbl(dodatak6(2)) And
                                  CDbl(dodatak6(3)) >= CDbl(dodatak6(0)) Then
                                                            prom1 = dodatak6(3)
                                                            promj.Add(dodatak6(1))
                                                            promj.Add(dodatak6(2))
                                                            promj.Add(dodatak6(0))

                                                        End If




                                                        oboje_lc.Add(prom1)

                                                        Dim counter3 As Integer = 0
                                                        Do
                                                            prom2 = promj(counter3)


                                                            Dim int_com As Integer = If(CDbl(prom1) = CDbl(prom2), 1, 0)

                                                            For i2222 As Integer = 0 To promjer2.Count - 1
                                                                If prom1 = promjer2(i2222) And prom2 = protok2(i2222) Then
                                                                    redukcija1.Add(prom1 + "/" + prom2)
                                                                    int_com = 1
                                                                End If
                                                            Next
                                                            If int_com = 0 Then
                                                                If prom1 = "110" And prom2 = "20" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "25" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "32" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "40" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "110" And prom2 = "50" Then
                                                                    redukcija1.Add("110/63")
                                                                    redukcija1.Add("63/50")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "20" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "90" And prom2 = "25" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/25")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "32" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "90" And prom2 = "40" Then
                                                                    redukcija1.Add("90/50")
                                                                    redukcija1.Add("50/40")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "75" And prom2 = "20" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/20")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "25" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/25")

                                                                    int_com = 1
                                                                End If


                                                                If prom1 = "75" And prom2 = "32" Then
                                                                    redukcija1.Add("75/40")
                                                                    redukcija1.Add("40/32")

                                                                    int_com = 1
                                                                End If

                                                                If prom1 = "63" And prom2 = "20" Then
                                                                    redukcija1.Add("63/25")
                                                                    redukcija1.Add("25/20")

                                                                    int_com = 1
                                                                End If


                                                            End If

                                                            If int_com = 0 Then
                                                                redukcija1.Add(prom1 + "/" + prom2)
                                                                int_com = 1
                                                            End If

                                                            counter3 = counter3 + 1
                                                        Loop Until counter3 = 3
                                                    End If
                                                End If
                                            End If

                                        End If


                                    End If

                                End If

                            End If

                        End If
                    Next

                    ' Nothing was changed in the drawing; the commit only closes the transaction.
                    trans.Commit()

                End Using
            End If

            ' When every list is empty, the command ends here without showing a table; a cancelled
            ' selection also lands here.
            If blok_vodomjer_duzina.Count = 0 And komad1.Count = 0 And cijev1.Count = 0 And oboje_lc.Count = 0 And redukcija1.Count = 0 And blok_vertikala.Count = 0 And blok_promjena_visine.Count = 0 And
                blok_ventil.Count = 0 And blok_hidrant.Count = 0 And blok_vodomjer.Count = 0 And blok_wc.Count = 0 And blok_pisoar.Count = 0 And blok_bide.Count = 0 And blok_tus.Count = 0 And blok_kada.Count = 0 And blok_jakuzzi.Count = 0 And blok_umivaonik.Count = 0 And blok_ves_masina.Count = 0 And blok_sud_masina.Count = 0 And blok_sudoper.Count = 0 And blok_trocadero.Count = 0 And blok_holender_slavina.Count = 0 And blok_bojler.Count = 0 Then


                    Exit Sub
            Else

                'unesi polje i uvjet kad je 0
                Dim int_frm As Integer = 0

                Dim int_frm2 As Integer = 0


                ' Pipe rows from lines are written first, so the vertical amounts below find and
                ' extend them.
                For i2 As Integer = 0 To blok_vodomjer_duzina.Count - 1
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "CIJEV " + iz2 + cijev_promjer(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + blok_vodomjer_duzina(i2)

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "CIJEV " + iz2 + cijev_promjer(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_vodomjer_duzina(i2)

                        int_frm = int_frm + 1

                    End If

                Next
                ' Each VERTIKALA block adds the whole NumericUpDown1 value to the row of its size.
                ' For example, three blocks of "25" with 3.00 add 9.00 to "CIJEV d25". A size with
                ' no pipe row yet gets a new row.
                For i2 As Integer = 0 To blok_vertikala.Count - 1
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        ' The label is built from the block's od2 text with the same title and
                        ' prefix as pipe rows, which is what lets the amount merge into an
                        ' existing "CIJEV" row.
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "CIJEV " + iz2 + blok_vertikala(i2) Then
                            ' The amount is the current NumericUpDown1.Value, the same for every
                            ' VERTIKALA block.
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + NumericUpDown1.Value


                            int_frm2 = 1
                        End If
                    Next
                    ' If no line of this size was counted, a new pipe row is created that holds
                    ' only the NumericUpDown1 amount.
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "CIJEV " + iz2 + blok_vertikala(i2)

                        ' NumericUpDown1.Value is a Decimal. The first VERTIKALA block of a new
                        ' size sets the cell to it, and later blocks of that size add to it.
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = NumericUpDown1.Value

                        int_frm = int_frm + 1

                    End If

                Next

                ' Each PROMJENA_VISINE block adds the whole NumericUpDown2 value to the pipe row
                ' of its size.
                For i2 As Integer = 0 To blok_promjena_visine.Count - 1
                    ' PROMJENA_VISINE blocks are added after VERTIKALA blocks, and both can raise
                    ' the same row. Example: one "32" line of 4.00, two VERTIKALA "32" blocks with
                    ' 3.00 and one PROMJENA_VISINE "32" block with 0.50 give "CIJEV d32" = 10.50.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        ' Labels are compared as whole texts, so "CIJEV d32" never matches "CIJEV
                        ' d320".
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "CIJEV " + iz2 + blok_promjena_visine(i2) Then
                            ' The amount is the current NumericUpDown2.Value, the same for every
                            ' block of this kind.
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + NumericUpDown2.Value


                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "CIJEV " + iz2 + blok_promjena_visine(i2)

                        ' As with VERTIKALA, a size without a pipe row starts a new one that holds
                        ' only NumericUpDown2.Value.
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = NumericUpDown2.Value

                        int_frm = int_frm + 1

                    End If

                Next

                ' Each komad1 entry adds one elbow per size, as in the 3D count.
                For i2 As Integer = 0 To komad1.Count - 1
                    ' Fitting rows follow all pipe rows, including those created for vertical
                    ' blocks.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "LUK " + iz2 + komad1(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "LUK " + iz2 + komad1(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If


                Next

                ' Each cijev1 entry adds one tee per size.
                For i2 As Integer = 0 To cijev1.Count - 1
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "T komad " + iz2 + cijev1(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "T komad " + iz2 + cijev1(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next

                '-------------------------- lc ---------------
                For i2 As Integer = 0 To oboje_lc.Count - 1
                    ' Each oboje_lc entry adds one cross per size.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "X komad " + iz2 + oboje_lc(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "X komad " + iz2 + oboje_lc(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next


                ' Each reducer step is one count, so a chain raises several rows.
                For i2 As Integer = 0 To redukcija1.Count - 1
                    ' Reducer rows come after crosses and before valves in both counts, so the two
                    ' tables list their groups in the same order.
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "Redukcija " + iz2 + redukcija1(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "Redukcija " + iz2 + redukcija1(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next
                ' Valve rows are named by the stored size text.
                For i2 As Integer = 0 To blok_ventil.Count - 1
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "VENTIL " + iz2 + blok_ventil(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "VENTIL " + iz2 + blok_ventil(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next

                For i2 As Integer = 0 To blok_vodomjer.Count - 1
                    int_frm2 = 0
                    For i3 As Integer = 0 To frm_b_pub.DataGridView1.RowCount - 1
                        ' The Double size is joined with current-culture formatting.
                        If frm_b_pub.DataGridView1.Rows(i3).Cells(0).Value = "VODOMJER " & iz2 & blok_vodomjer(i2) Then
                            frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value = frm_b_pub.DataGridView1.Rows(i3).Cells(1).Value + 1

                            int_frm2 = 1
                        End If
                    Next
                    If int_frm2 = 0 Then
                        frm_b_pub.DataGridView1.Rows.Add()
                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "VODOMJER " & iz2 & blok_vodomjer(i2)

                        frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = 1

                        int_frm = int_frm + 1

                    End If

                Next

                ' Fixture rows are appended directly, one per kind that occurs.
                If blok_hidrant.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "HIDRANT"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_hidrant.Count

                    int_frm = int_frm + 1

                End If


                If blok_wc.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "WC"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_wc.Count

                    int_frm = int_frm + 1

                End If

                If blok_pisoar.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "PISOAR"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_pisoar.Count

                    int_frm = int_frm + 1

                End If

                If blok_bide.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "BIDE"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_bide.Count

                    int_frm = int_frm + 1

                End If
                If blok_tus.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "TUS"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_tus.Count

                    int_frm = int_frm + 1

                End If

                If blok_kada.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "KADA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_kada.Count

                    int_frm = int_frm + 1

                End If

                If blok_jakuzzi.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "JAKUZZI"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_jakuzzi.Count

                    int_frm = int_frm + 1

                End If

                If blok_umivaonik.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "UMIVAONIK"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_umivaonik.Count

                    int_frm = int_frm + 1

                End If

                If blok_ves_masina.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "PERILICA RUBLJA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_ves_masina.Count

                    int_frm = int_frm + 1

                End If

                If blok_sud_masina.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "PERILICA SUDA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_sud_masina.Count

                    int_frm = int_frm + 1

                End If

                If blok_sudoper.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "SUDOPER"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_sudoper.Count

                    int_frm = int_frm + 1

                End If
                If blok_trocadero.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "TROCADERO"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_trocadero.Count

                    int_frm = int_frm + 1

                End If
                If blok_holender_slavina.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "HOLENDER SLAVINA"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_holender_slavina.Count

                    int_frm = int_frm + 1

                End If
                If blok_bojler.Count > 0 Then
                    frm_b_pub.DataGridView1.Rows.Add()
                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(0).Value = "BOJLER"

                    frm_b_pub.DataGridView1.Rows(int_frm).Cells(1).Value = blok_bojler.Count

                    int_frm = int_frm + 1

                End If

                ' The table is shown modally, and this call returns when the dialog is closed.
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_b_pub)

            End If


        End If

        ' This return keeps a normal run from falling into the Greska handler below.
        Exit Sub
' Execution reaches this label only through On Error GoTo, when a runtime error occurs after the
' form was hidden.
Greska:
        ' Err.Description carries the message of the error that was raised. After the box closes,
        ' the method ends, and rows already written stay in the grid.
        MsgBox(Err.Description, vbOKOnly, Naziv_aplikacije)

    End Sub

    ''' <summary>
    ''' Whether the point lies on a counted pipe between its two ends. pt1 holds each pipe's start
    ''' and end point in turn. A pipe end that no other pipe end meets is a tee only there, where a
    ''' branch leaves a pipe that runs on; any other free end books nothing.
    ''' </summary>
    Private Function lezi_na_cijevi(tocka As Point3d, pt1 As List(Of Point3d)) As Boolean
        ' k steps over the start indexes 0, 2, 4 and so on. With an empty pt1 the loop does not
        ' run and the function returns False.
        For k As Integer = 0 To pt1.Count - 2 Step 2
            ' a runs from the pipe's start to the point, and b runs from the point to the pipe's
            ' end.
            Dim a As Vector3d = pt1(k).GetVectorTo(tocka)
            ' The length of a×b equals the point's distance from the pipe's line times the pipe's
            ' length, so comparing it with 0.001 times that length tests the distance itself.
            ' Example: the pipe (0,0,0) to (10,0,0) and the point (4,0,0) give a=(4,0,0) and
            ' b=(6,0,0), cross product 0 and dot product 24, so True. The point (0,0,0) makes a
            ' zero, so the dot product is 0 and the result False.
            Dim b As Vector3d = tocka.GetVectorTo(pt1(k + 1))
            ' Off the pipe's line by less than 0.001 and strictly between its ends.
            If a.CrossProduct(b).Length < 0.001 * pt1(k).DistanceTo(pt1(k + 1)) And a.DotProduct(b) > 0 Then Return True
        Next
        ' Only lines that passed the layer test are in pt1, so a branch ending on a pipe of an
        ' unchosen kind books no tee. Booked points are recorded in ii1 rather than removed from
        ' pt1, so every counted pipe is checked.
        Return False
    End Function

End Class
