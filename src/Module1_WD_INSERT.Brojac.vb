Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem

Partial Module Module1_WD_INSERT
    ''' <summary>
    ''' Builds a bill of materials from the selected pipe lines. The first pass collects every
    ''' line's two endpoints, its diameter label and its length. The second pass visits each
    ''' endpoint, finds the other lines that meet there and turns the joint into fittings: one other
    ''' line gives an elbow, two give a tee, three give a cross. Diameter changes at a joint add
    ''' reducers. The totals are then grouped by label into Form11's grid.
    ''' </summary>
    Sub WDBROJAC_NE_VALJA()
        ' t_list_tacka, t_list_id and t_list_cijen are parallel and get two entries per line,
        ' start point then end point, so index k in one always belongs with index k in the others.
        Dim t_list_tacka As New List(Of Point3d)
        ' t_list_id entries are never removed when a joint is handled; they are overwritten with
        ' ObjectId.Null. Because of this, the three parallel lists keep the same length and the
        ' same indexes for the whole second pass, and an index found for a point always still
        ' points at that point's diameter label in t_list_cijen.
        Dim t_list_id As New List(Of ObjectId)
        ' Each entry holds the diameter label as text, already rewritten to the current culture's
        ' decimal separator. Joints therefore join and compare labels in the same form that later
        ' appears after the grid prefixes.
        Dim t_list_cijen As New List(Of String)
        ' t_list_dn1 collects elbow diameters, t_list_dn2 tee diameters, t_list_dn3 cross
        ' diameters and t_list_dn_R reducers as "big/small" text; each entry is one piece.
        Dim t_list_dn1 As New List(Of String)
        ' These lists hold bare label texts without any prefix; the grid adds "LUK DN", "T komad
        ' DN" or "X komad DN" when it groups them. Grouping compares text, so two labels that
        ' differ only in form, such as "32" and "32.0", end up on separate grid rows even though
        ' the joint logic treats them as one size.
        Dim t_list_dn2 As New List(Of String)
        Dim t_list_dn3 As New List(Of String)
        ' Every reducer piece is stored as "larger/smaller" text and later grouped under
        ' "Redukcija DN". A chain adds one entry per piece, so a single branch can add up to three
        ' entries here, as 110 to 20 does.
        Dim t_list_dn_R As New List(Of String)
        ' t_list_dn_R1 and t_list_dn_R2 are read as pairs by index: entry j means a single reducer
        ' from t_list_dn_R1(j) down to t_list_dn_R2(j). Adding a size means adding to both lists
        ' on the same line.
        Dim t_list_dn_R1 As New List(Of String)
        Dim t_list_dn_R2 As New List(Of String)
        ' t_list_duzina and t_list_slojevi are parallel with one entry per non-degenerate line:
        ' its length and its diameter label.
        Dim t_list_duzina As New List(Of Double)
        ' These two lists are indexed per line, not per endpoint: entry i here belongs to the line
        ' whose endpoints sit at indexes 2i and 2i+1 in the point lists, because both kinds of
        ' entry are added inside the same branch of the first pass.
        Dim t_list_slojevi As New List(Of String)

        ' Reducer pairs that are counted as one piece. A pair missing here is either built from a
        ' chain of these pieces further down or counted as a single "max/min" piece. The match is
        ' exact text, so "32" and "32.0" are different sizes here.
        t_list_dn_R1.Add("25") : t_list_dn_R2.Add("20")
        ' Pairs are matched as a whole and no pair appears twice, so the order of this table
        ' changes no result; only which pairs are present matters.
        t_list_dn_R1.Add("32") : t_list_dn_R2.Add("20")
        t_list_dn_R1.Add("32") : t_list_dn_R2.Add("25")

        ' 40 reaches each of the three smaller sizes in one piece.
        t_list_dn_R1.Add("40") : t_list_dn_R2.Add("20")
        t_list_dn_R1.Add("40") : t_list_dn_R2.Add("25")
        t_list_dn_R1.Add("40") : t_list_dn_R2.Add("32")

        ' 50 reaches every smaller size in one piece, so chains that pass through 50 need just one
        ' more piece after leaving 90.
        t_list_dn_R1.Add("50") : t_list_dn_R2.Add("20")
        t_list_dn_R1.Add("50") : t_list_dn_R2.Add("25")
        t_list_dn_R1.Add("50") : t_list_dn_R2.Add("32")
        t_list_dn_R1.Add("50") : t_list_dn_R2.Add("40")

        ' 63 has a direct piece to every smaller size except 20.
        t_list_dn_R1.Add("63") : t_list_dn_R2.Add("25")
        t_list_dn_R1.Add("63") : t_list_dn_R2.Add("32")
        t_list_dn_R1.Add("63") : t_list_dn_R2.Add("40")
        t_list_dn_R1.Add("63") : t_list_dn_R2.Add("50")

        ' 75 reaches only 63, 50 and 40 in one piece, so any smaller target starts with 75/40.
        t_list_dn_R1.Add("75") : t_list_dn_R2.Add("40")
        t_list_dn_R1.Add("75") : t_list_dn_R2.Add("50")
        t_list_dn_R1.Add("75") : t_list_dn_R2.Add("63")

        ' 90 reaches 75, 63 and 50 in one piece, so any smaller target starts with 90/50.
        t_list_dn_R1.Add("90") : t_list_dn_R2.Add("50")
        t_list_dn_R1.Add("90") : t_list_dn_R2.Add("63")
        t_list_dn_R1.Add("90") : t_list_dn_R2.Add("75")

        ' 110 has direct pieces only to 90, 75 and 63, so any smaller target starts with 110/63.
        t_list_dn_R1.Add("110") : t_list_dn_R2.Add("63")
        t_list_dn_R1.Add("110") : t_list_dn_R2.Add("75")
        t_list_dn_R1.Add("110") : t_list_dn_R2.Add("90")

        Timedate()

        ' Works on the drawing that is active when the command runs.
        Dim dw As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Both passes read the selected entities from this database through one transaction.
        Dim db As Database = dw.Database
        Dim pPtRes As PromptPointResult
        Dim pPtOpts As PromptPointOptions = New PromptPointOptions("")
        ' VB sizes arrays by upper bound, so etus(3) holds four filter entries: a registered
        ' application name and an OR group around a second one.
        Dim etus(3) As TypedValue
        ' A TypedValue pairs a DXF group code with a value: group 1001 names a registered
        ' application, and group -4 with "<OR" and "OR>" opens and closes a logical group.
        etus.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa"), 0)
        etus.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 1)
        ' The second application name sits inside the OR group. Conditions outside any group are
        ' combined with AND by the selection filter.
        etus.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "SolvoZa_CIJEV"), 2)
        etus.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 3)
        ' The editor applies the filter during the pick, so the code below only sees entities that
        ' have already passed it.
        Dim sf As SelectionFilter = New SelectionFilter(etus)
        ' Lets the user pick entities; only those carrying extended data for the named
        ' applications pass the filter. Any status other than OK skips all counting and goes
        ' straight to the totals.
        Dim psr As PromptSelectionResult = dw.Editor.GetSelection(sf)

        If psr.Status = PromptStatus.OK Then
            ' The ids are copied into one collection, and both passes walk that same collection.
            ' They therefore see the lines in the same selection order, and that order decides
            ' which line handles each shared joint.
            Dim acSSet As ObjectIdCollection = New ObjectIdCollection()
            acSSet = New ObjectIdCollection(psr.Value.GetObjectIds())
            ' A single transaction spans both passes. The point lists keep ObjectIds rather than
            ' the opened Line objects, and the second pass compares those ids to tell a line's own
            ' entries from the entries of other lines.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                ' Model space is looked up from the block table by its standard name; the selected
                ' entities are read by their ids and not through this record.
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' First pass: gather endpoints, diameters and lengths for every selected line
                ' before any joint is examined, because the second pass needs the endpoints of all
                ' lines.
                For Each idobj As ObjectId In acSSet
                    ' Entities are opened for read only; neither pass changes a selected entity.
                    Dim ent As Entity = tr.GetObject(idobj, OpenMode.ForRead)
                    ' Only Line entities are counted; anything else that passes the filter is
                    ' ignored in both passes.
                    If TypeOf (ent) Is Line Then
                        Dim lin As Line = ent
                        ' Only the buffer for the SolvoZa application is read, even when the
                        ' entity also carries SolvoZa_CIJEV data.
                        Dim x_data As ResultBuffer = lin.GetXDataForApplication("SolvoZa")
                        ' A line without SolvoZa extended data ends the whole command here. The
                        ' transaction is disposed without Commit and no dialog is shown, even for
                        ' lines already collected.
                        If x_data Is Nothing Then Exit Sub

                        ' Every field defaults to "0" so that a buffer with fewer than sixteen
                        ' values still leaves each variable set; values past the sixteenth are
                        ' ignored.
                        Dim _dn1 As String = "0" : Dim _dn2 As String = "0" : Dim _dn3 As String = "0" : Dim _dn4 As String = "0"
                        Dim _cijena As String = "0" : Dim _slojevi As String = "0" : Dim _name1 As String = "0" : Dim _PVC_BIG As String = "0"
                        Dim _dn_R1 As String = "0" : Dim _dn_R2 As String = "0" : Dim _name As String = "0" : Dim _crtez_ISO_DIM As String = "0"
                        Dim _xd12 As String = "0" : Dim _xd13 As String = "0" : Dim _xd14 As String = "0" : Dim _xd15 As String = "0"
                        ' k is the position of the current value within the buffer, counted from
                        ' 0, and it picks which variable receives the value.
                        Dim k As Integer = 0
                        ' Values are taken purely by position. The buffer returned for an
                        ' application begins with the application name record, so position 0 is
                        ' that name and the diameter label used below is the value at position 4
                        ' (_cijena). Of all the fields read here, only _cijena is used further on.
                        For Each xd As TypedValue In x_data
                            ' ToString on the boxed value follows its stored type. A real number
                            ' is formatted with the current culture's decimal separator, which the
                            ' rewrite below has to bring to one form.
                            If k = 0 Then _dn1 = xd.Value.ToString()
                            If k = 1 Then _dn2 = xd.Value.ToString()
                            If k = 2 Then _dn3 = xd.Value.ToString()
                            If k = 3 Then _dn4 = xd.Value.ToString()
                            If k = 4 Then _cijena = xd.Value.ToString()
                            If k = 5 Then _slojevi = xd.Value.ToString()
                            If k = 6 Then _name1 = xd.Value.ToString()
                            If k = 7 Then _PVC_BIG = xd.Value.ToString()
                            If k = 8 Then _dn_R1 = xd.Value.ToString()
                            If k = 9 Then _dn_R2 = xd.Value.ToString()
                            If k = 10 Then _name = xd.Value.ToString()
                            If k = 11 Then _crtez_ISO_DIM = xd.Value.ToString()
                            If k = 12 Then _xd12 = xd.Value.ToString()
                            If k = 13 Then _xd13 = xd.Value.ToString()
                            If k = 14 Then _xd14 = xd.Value.ToString()
                            If k = 15 Then _xd15 = xd.Value.ToString()
                            k = k + 1
                        Next

                        ' Formats 0.6 with the current culture; the second character of the result
                        ' is the decimal separator in use, "." or ",".
                        Dim xx1 As Double = 0.6
                        ' Rewrites each decimal separator to the current culture's separator, so
                        ' the later CDbl calls, which parse with the current culture, read "32,5"
                        ' and "32.5" as the same number. Labels keep the rewritten text.
                        If Mid(xx1.ToString, 2, 1) = "." Then _dn1 = _dn1.Replace(",", ".") : _dn2 = _dn2.Replace(",", ".") : _dn3 = _dn3.Replace(",", ".") : _dn4 = _dn4.Replace(",", ".") : _cijena = _cijena.Replace(",", ".") : _slojevi = _slojevi.Replace(",", ".") : _name1 = _name1.Replace(",", ".") : _PVC_BIG = _PVC_BIG.Replace(",", ".") : _dn_R1 = _dn_R1.Replace(",", ".") : _dn_R2 = _dn_R2.Replace(",", ".") : _name = _name.Replace(",", ".") : _crtez_ISO_DIM = _crtez_ISO_DIM.Replace(",", ".") : _xd12 = _xd12.Replace(",", ".") : _xd13 = _xd13.Replace(",", ".") : _xd14 = _xd14.Replace(",", ".") : _xd15 = _xd15.Replace(",", ".")
                        ' At most one of the two rewrites runs, because the separator test looks
                        ' at a single character. With a separator other than "." or ",", the text
                        ' stays exactly as read.
                        If Mid(xx1.ToString, 2, 1) = "," Then _dn1 = _dn1.Replace(".", ",") : _dn2 = _dn2.Replace(".", ",") : _dn3 = _dn3.Replace(".", ",") : _dn4 = _dn4.Replace(".", ",") : _cijena = _cijena.Replace(".", ",") : _slojevi = _slojevi.Replace(".", ",") : _name1 = _name1.Replace(".", ",") : _PVC_BIG = _PVC_BIG.Replace(".", ",") : _dn_R1 = _dn_R1.Replace(".", ",") : _dn_R2 = _dn_R2.Replace(".", ",") : _name = _name.Replace(".", ",") : _crtez_ISO_DIM = _crtez_ISO_DIM.Replace(".", ",") : _xd12 = _xd12.Replace(".", ",") : _xd13 = _xd13.Replace(".", ",") : _xd14 = _xd14.Replace(".", ",") : _xd15 = _xd15.Replace(".", ",")
                        ' A line whose start and end coincide has no length and no direction. It
                        ' is left out here and again in the second pass, so it adds neither pipe
                        ' length nor fittings.
                        If lin.StartPoint.X = lin.EndPoint.X And lin.StartPoint.Y = lin.EndPoint.Y And lin.StartPoint.Z = lin.EndPoint.Z Then

                        Else
                            ' Start point entry. It carries the line's own ObjectId so the second
                            ' pass can tell this line's entry apart from the entries of lines that
                            ' meet it.
                            t_list_tacka.Add(lin.StartPoint)
                            t_list_id.Add(lin.ObjectId)
                            t_list_cijen.Add(_cijena)

                            ' End point entry, at the odd index right after the start point entry.
                            t_list_tacka.Add(lin.EndPoint)
                            t_list_id.Add(lin.ObjectId)
                            t_list_cijen.Add(_cijena)


                            ' Only the X and Y differences enter the length. For example, a line
                            ' from (0,0,0) to (0,0,200) passes the degenerate test and puts its
                            ' two endpoints into the joint lists, but it adds 0.00 to its
                            ' diameter's total.
                            Dim x As Double = Math.Pow((lin.StartPoint.X - lin.EndPoint.X), 2)
                            Dim y As Double = Math.Pow((lin.StartPoint.Y - lin.EndPoint.Y), 2)
                            ' Planar length, Z ignored, scaled by 0.01 and rounded to two
                            ' decimals. For example, a line from (0,0) to (300,400) is 500 units
                            ' long and adds 5.00.
                            Dim resx As Double = Math.Round(Math.Sqrt(x + y) * 0.01, 2)
                            ' Math.Round rounds to even by default, so a value exactly halfway,
                            ' such as 1.125, becomes 1.12 and not 1.13.
                            t_list_duzina.Add(resx)
                            ' The diameter label is stored next to the length so lengths can later
                            ' be summed per diameter.
                            t_list_slojevi.Add(_cijena)
                        End If
                    End If
                Next


                ' Second pass: each line examines its start point, then its end point. Every
                ' endpoint entry that has been consumed is set to ObjectId.Null. This makes each
                ' joint counted once, by the first line in selection order that reaches it.
                For Each idobj As ObjectId In acSSet
                    ' brojac1 and string1 belong to the start point, and brojac2 and string2 to
                    ' the end point. All four start fresh for each line, so nothing carries over
                    ' from one line's joints to the next.
                    Dim brojac1 As Integer = 0
                    Dim brojac2 As Integer = 0
                    Dim string1 As String = ""
                    Dim string2 As String = ""
                    ' Each id is opened again instead of reusing an object from the first pass;
                    ' only the line's geometry and ObjectId are needed here.
                    Dim ent As Entity = tr.GetObject(idobj, OpenMode.ForRead)
                    If TypeOf (ent) Is Line Then
                        Dim lin As Line = ent
                        ' This is the same degenerate test as in the first pass. Such a line has
                        ' no entries in the point lists. Without this skip it would consume and
                        ' count other lines' entries at its single point while contributing no
                        ' diameter of its own.
                        If lin.StartPoint.X = lin.EndPoint.X And lin.StartPoint.Y = lin.EndPoint.Y And lin.StartPoint.Z = lin.EndPoint.Z Then

                        Else
                            ' Points match only when X, Y and Z are exactly equal; no tolerance is
                            ' applied, so endpoints that are off by rounding form no joint.
                            For k = 0 To t_list_id.Count - 1
                                ' This line's own entry at its start point: it is consumed and its
                                ' diameter joins the joint's list, but it is not counted as a
                                ' connecting line.
                                If t_list_id(k) = lin.ObjectId Then
                                    ' The comparison uses the Point3d stored from this same line
                                    ' in the first pass, so the own start entry matches here
                                    ' unless an earlier line has already consumed it. The own end
                                    ' entry has the same id but a different point, so it fails
                                    ' these tests and is left for the end point pass.
                                    If lin.StartPoint.X = t_list_tacka(k).X Then
                                        If lin.StartPoint.Y = t_list_tacka(k).Y Then
                                            If lin.StartPoint.Z = t_list_tacka(k).Z Then
                                                ' Consuming the own entry means a later line meeting
                                                ' this point will not count this line again.
                                                t_list_id(k) = ObjectId.Null
                                                ' Labels are joined in list order, which is
                                                ' selection order, so the first label in string1 is
                                                ' not necessarily this line's own. Later code uses
                                                ' only the count and the values, never the position
                                                ' of this line's label.
                                                If string1 = "" Then
                                                    string1 = t_list_cijen(k)
                                                Else
                                                    string1 = string1 + ";" + t_list_cijen(k)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Another line's entry at the same point that no earlier joint
                                    ' has consumed. brojac1 counts these, and it decides the
                                    ' fitting type below.
                                    If Not t_list_id(k) = ObjectId.Null Then
                                        If lin.StartPoint.X = t_list_tacka(k).X Then
                                            If lin.StartPoint.Y = t_list_tacka(k).Y Then
                                                If lin.StartPoint.Z = t_list_tacka(k).Z Then
                                                    ' Counting happens only in this branch, so brojac1
                                                    ' is the number of other line ends at the point and
                                                    ' never includes this line.
                                                    brojac1 = 1 + brojac1
                                                    If string1 = "" Then
                                                        string1 = t_list_cijen(k)
                                                    Else
                                                        string1 = string1 + ";" + t_list_cijen(k)
                                                    End If
                                                    ' Consuming the other line's entry keeps that line
                                                    ' from reporting this same joint again when its own
                                                    ' turn comes.
                                                    t_list_id(k) = ObjectId.Null
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' With no other line at the point, string1 holds only this line's own
                            ' diameter. Such a free end adds one entry to the tee list at that
                            ' diameter. For example, a single DN25 line that touches nothing adds
                            ' two tee entries, one for each end.
                            If brojac1 = 0 Then
                                If Not string1 = "" Then
                                    If InStr(1, string1, ";") = 0 Then
                                        t_list_dn2.Add(string1)
                                    End If
                                End If
                            End If
                            ' One other line meets here, which gives an elbow. string1 then holds
                            ' exactly two diameters separated by ";".
                            If brojac1 = 1 Then
                                ' InStr returns the 1-based position of ";" or 0, and VB treats
                                ' any nonzero Integer as True, so this only tests whether more
                                ' than one label was collected. The same test guards the tee and
                                ' cross blocks.
                                If InStr(1, string1, ";") Then
                                    Dim split1 As String() = string1.Split(";")
                                    ' Anything other than exactly two diameters adds nothing at
                                    ' this joint.
                                    If UBound(split1) = 1 Then
                                        ' The comparison is numeric, so "32" and "32.0" count as
                                        ' equal, but the stored label is the text of the first
                                        ' value.
                                        If CDbl(split1(0)) = CDbl(split1(1)) Then
                                            t_list_dn1.Add(split1(0))
                                        Else
                                            ' max and min keep the original text from the extended
                                            ' data, because the reducer table and the grid labels
                                            ' compare text.
                                            Dim max As String = (split1(0))
                                            Dim min As String = (split1(1))
                                            ' The two values differ at this point. For 32 and 50,
                                            ' the Else branch sets max to "50" and min to "32".
                                            If CDbl(split1(0)) > CDbl(split1(1)) Then
                                                max = (split1(0))
                                                min = (split1(1))
                                            Else
                                                max = (split1(1))
                                                min = (split1(0))
                                            End If
                                            ' The elbow is counted at the larger diameter, and a
                                            ' reducer takes it down to the smaller one. For
                                            ' example, 50 and 32 give LUK DN50 plus Redukcija
                                            ' DN50/32.
                                            t_list_dn1.Add(max)

                                            ' provjera_brojac1 records that the pair has been
                                            ' handled, so the chain checks and the single-piece
                                            ' fallback below are skipped once a piece has been
                                            ' added.
                                            Dim provjera_brojac1 As Integer = 0
                                            ' A direct table pair gives one reducer piece.
                                            For j = 0 To t_list_dn_R1.Count - 1
                                                ' The loop runs over the whole table without
                                                ' stopping. No pair appears twice, so at most one
                                                ' piece is added. Both sides compare as text, so
                                                ' "50,0" matches no table entry.
                                                If max = t_list_dn_R1(j) And min = t_list_dn_R2(j) Then
                                                    t_list_dn_R.Add(max + "/" + min)
                                                    provjera_brojac1 = 1
                                                End If
                                            Next
                                            ' Pairs not in the table are built from table pieces
                                            ' in steps.
                                            If provjera_brojac1 = 0 Then

                                                ' The chains step down through fixed intermediate
                                                ' sizes: 110 goes through 63, 90 goes through 50, 75
                                                ' goes through 40, and 63 to 20 goes through 25. For
                                                ' example, 110 to 20 adds three pieces: 110/63,
                                                ' 63/25 and 25/20.
                                                If max = "110" And min = "20" Then
                                                    ' Every link of a chain is itself a pair from the
                                                    ' table, so chained pieces land on the same grid
                                                    ' rows as direct pieces with the same text.
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "25" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "32" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/32")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "40" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/40")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "50" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/50")
                                                    provjera_brojac1 = 1
                                                End If

                                                ' The chain checks each test a different pair, so at
                                                ' most one of them adds pieces for a given max and
                                                ' min.
                                                If max = "90" And min = "20" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/20")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "90" And min = "25" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/25")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "90" And min = "32" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/32")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "90" And min = "40" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/40")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "75" And min = "20" Then
                                                    t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/20")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "75" And min = "25" Then
                                                    t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/25")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "75" And min = "32" Then
                                                    t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/32")
                                                    provjera_brojac1 = 1
                                                End If
                                                ' 63 to 20 needs two steps because the table has no
                                                ' 63/20 entry, while it does have 63/25 and 25/20.
                                                If max = "63" And min = "20" Then
                                                    t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                    provjera_brojac1 = 1
                                                End If
                                            End If
                                            ' A pair found neither in the table nor in a chain is
                                            ' counted as a single piece with its literal text, for
                                            ' example "160/110".
                                            If provjera_brojac1 = 0 Then
                                                ' Among the nine sizes from 20 to 110, every
                                                ' descending pair is covered by the table or by a
                                                ' chain. This fallback is therefore reached only for
                                                ' other sizes or for text that differs from the
                                                ' table. For example, a label written "63.0" against
                                                ' "32" gives "63.0/32" in a culture that uses ".".
                                                t_list_dn_R.Add(max + "/" + min)
                                                provjera_brojac1 = 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' Two other lines meet here, which gives a tee. string1 must then hold
                            ' exactly three diameters.
                            If brojac1 = 2 Then
                                ' For a tee, string1 must split into exactly three labels; with
                                ' any other count, nothing is added at this joint.
                                If InStr(1, string1, ";") Then
                                    Dim split1 As String() = string1.Split(";")
                                    If UBound(split1) = 2 Then
                                        ' VB's And evaluates both sides, so all three labels are
                                        ' parsed here even when the first comparison already
                                        ' fails.
                                        If CDbl(split1(0)) = CDbl(split1(1)) And CDbl(split1(0)) = CDbl(split1(2)) Then
                                            t_list_dn2.Add(split1(0))
                                        Else

                                            ' Collects the diameters other than the largest; each
                                            ' one gets its own reducer from the largest.
                                            Dim t_list_double As New List(Of Double)
                                            t_list_double.Clear()
                                            ' min is only a placeholder until the loop below
                                            ' assigns each remaining value to it in turn.
                                            Dim max As String = (split1(0))
                                            Dim min As String = (split1(1))
                                            ' With >=, the first of several equal largest values
                                            ' wins. With 63, 63 and 32, this branch takes index 0
                                            ' as max.
                                            If CDbl(split1(0)) >= CDbl(split1(1)) And CDbl(split1(0)) >= CDbl(split1(2)) Then
                                                max = (split1(0))
                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(2)))
                                            ElseIf CDbl(split1(1)) >= CDbl(split1(0)) And CDbl(split1(1)) >= CDbl(split1(2)) Then
                                                ' This branch runs when index 1 is at least as large
                                                ' as both others and index 0 was not.
                                                max = (split1(1))
                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(2)))
                                            ElseIf CDbl(split1(2)) >= CDbl(split1(0)) And CDbl(split1(2)) >= CDbl(split1(1)) Then
                                                ' When the first two tests fail, the value at index
                                                ' 2 is the largest, so this test holds and one of
                                                ' the three branches always sets max for numeric
                                                ' labels.
                                                max = (split1(2))
                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(1)))
                                            End If
                                            ' Every value equal to the largest is removed, so a
                                            ' branch that shares the largest size gets no reducer.
                                            ' For example, 63, 63 and 32 leave only 32 and give
                                            ' one reducer, 63/32.
                                            t_list_double.RemoveAll(Function(d As Double) d = CDbl(max))
                                            ' The tee is counted at the largest diameter. For
                                            ' example, 110, 63 and 32 give T komad DN110, 110/63
                                            ' from the table, and the chain 110/63 plus 63/32 for
                                            ' the 32 branch.
                                            t_list_dn2.Add(max)

                                            ' Each remaining branch gets its own reducer series,
                                            ' so two smaller branches of the same size are both
                                            ' counted. For example, 110, 32 and 32 add 110/63 and
                                            ' 63/32 twice.
                                            For k = 0 To t_list_double.Count - 1
                                                ' The Double is turned back into text with the
                                                ' current culture, so whole numbers such as 32
                                                ' become "32" and still match the text table.
                                                min = t_list_double(k)
                                                ' The flag is reset for each branch, so a branch
                                                ' found in the table does not stop the next branch
                                                ' from using a chain or the fallback.
                                                Dim provjera_brojac1 As Integer = 0
                                                For j = 0 To t_list_dn_R1.Count - 1
                                                    ' Here max is the text from the extended data while
                                                    ' min comes from a Double, so a table match needs
                                                    ' max to be written exactly as in the table.
                                                    If max = t_list_dn_R1(j) And min = t_list_dn_R2(j) Then
                                                        t_list_dn_R.Add(max + "/" + min)
                                                        provjera_brojac1 = 1
                                                    End If
                                                Next
                                                If provjera_brojac1 = 0 Then

                                                    If max = "110" And min = "20" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "25" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "32" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "40" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "50" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/50")
                                                        provjera_brojac1 = 1
                                                    End If

                                                    If max = "90" And min = "20" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "25" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "32" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "40" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "20" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "25" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "32" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "63" And min = "20" Then
                                                        t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                End If
                                                If provjera_brojac1 = 0 Then
                                                    t_list_dn_R.Add(max + "/" + min)
                                                    provjera_brojac1 = 1
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                            ' Three or more other lines meet here, which gives a cross. Only
                            ' exactly four diameters are counted; with more, nothing is added, but
                            ' the entries are already consumed, so no other line reports the point
                            ' either.
                            If brojac1 >= 3 Then
                                If InStr(1, string1, ";") Then
                                    Dim split1 As String() = string1.Split(";")
                                    ' With brojac1 equal to 3, string1 holds the three other
                                    ' labels plus this line's own label, and only then does UBound
                                    ' reach 3.
                                    If UBound(split1) = 3 Then
                                        If CDbl(split1(0)) = CDbl(split1(1)) And CDbl(split1(0)) = CDbl(split1(2)) And CDbl(split1(0)) = CDbl(split1(3)) Then
                                            t_list_dn3.Add(split1(0))
                                        Else
                                            ' Holds the diameters other than the largest,
                                            ' each of which gets a reducer from the largest.
                                            Dim t_list_double As New List(Of Double)
                                            t_list_double.Clear()
                                            Dim max As String = (split1(0))
                                            Dim min As String = (split1(1))
                                            ' As with the tee, >= lets the first of several equal
                                            ' largest values take the max.
                                            If CDbl(split1(0)) >= CDbl(split1(1)) And CDbl(split1(0)) >= CDbl(split1(2)) And CDbl(split1(0)) >= CDbl(split1(3)) Then
                                                max = (split1(0))
                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(2)))
                                                t_list_double.Add(CDbl(split1(3)))
                                            ElseIf CDbl(split1(1)) >= CDbl(split1(0)) And CDbl(split1(1)) >= CDbl(split1(2)) And CDbl(split1(1)) >= CDbl(split1(3)) Then
                                                max = (split1(1))
                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(2)))
                                                t_list_double.Add(CDbl(split1(3)))
                                            ElseIf CDbl(split1(2)) >= CDbl(split1(0)) And CDbl(split1(2)) >= CDbl(split1(1)) And CDbl(split1(2)) >= CDbl(split1(3)) Then
                                                max = (split1(2))

                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(3)))
                                            ElseIf CDbl(split1(3)) >= CDbl(split1(1)) And CDbl(split1(3)) >= CDbl(split1(2)) And CDbl(split1(3)) >= CDbl(split1(0)) Then
                                                ' When the first three tests fail, index 3 holds the
                                                ' largest value, so this last test holds for numeric
                                                ' labels even though it compares the others in a
                                                ' different order.
                                                max = (split1(3))

                                                ' The order in which the remaining values are added
                                                ' only changes the order in which reducers are
                                                ' appended, not the totals shown in the grid.
                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(2)))
                                                t_list_double.Add(CDbl(split1(0)))
                                            End If
                                            ' For example, 90, 90, 50 and 50 leave 50 and 50 after
                                            ' the removal, which gives X komad DN90 and two 90/50
                                            ' reducers.
                                            t_list_double.RemoveAll(Function(d As Double) d = CDbl(max))
                                            ' The cross is counted at the largest diameter. For
                                            ' example, 90, 50, 40 and 32 give X komad DN90 and the
                                            ' reducers 90/50; 90/50, 50/40; and 90/50, 50/32.
                                            t_list_dn3.Add(max)

                                            ' Each remaining value is turned back into text when
                                            ' it is assigned to min, exactly as in the tee.
                                            For k = 0 To t_list_double.Count - 1
                                                min = t_list_double(k)
                                                Dim provjera_brojac1 As Integer = 0
                                                For j = 0 To t_list_dn_R1.Count - 1
                                                    If max = t_list_dn_R1(j) And min = t_list_dn_R2(j) Then
                                                        t_list_dn_R.Add(max + "/" + min)
                                                        provjera_brojac1 = 1
                                                    End If
                                                Next
                                                If provjera_brojac1 = 0 Then

                                                    If max = "110" And min = "20" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "25" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "32" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "40" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "50" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/50")
                                                        provjera_brojac1 = 1
                                                    End If

                                                    If max = "90" And min = "20" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "25" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "32" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "40" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "20" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "25" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "32" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "63" And min = "20" Then
                                                        t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                End If
                                                ' This is the same fallback as for elbows and tees.
                                                ' Because each branch is handled on its own, a cross
                                                ' can add up to nine reducer pieces. For example,
                                                ' 110 with three DN20 branches adds three pieces for
                                                ' each branch.
                                                If provjera_brojac1 = 0 Then
                                                    t_list_dn_R.Add(max + "/" + min)
                                                    provjera_brojac1 = 1
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If

                            ' End point pass: the same rules as the start point pass, using
                            ' string2 and brojac2. Entries consumed at the start point stay
                            ' consumed, so a joint already handled there is not repeated.
                            For k = 0 To t_list_id.Count - 1
                                ' This line's own end entry sits at the odd index right after its
                                ' start entry. It is already Null when an earlier line consumed it
                                ' while handling this same point.
                                If t_list_id(k) = lin.ObjectId Then
                                    If lin.EndPoint.X = t_list_tacka(k).X Then
                                        If lin.EndPoint.Y = t_list_tacka(k).Y Then
                                            If lin.EndPoint.Z = t_list_tacka(k).Z Then
                                                t_list_id(k) = ObjectId.Null
                                                If string2 = "" Then
                                                    string2 = t_list_cijen(k)
                                                Else
                                                    string2 = string2 + ";" + t_list_cijen(k)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    If Not t_list_id(k) = ObjectId.Null Then
                                        If lin.EndPoint.X = t_list_tacka(k).X Then
                                            If lin.EndPoint.Y = t_list_tacka(k).Y Then
                                                If lin.EndPoint.Z = t_list_tacka(k).Z Then
                                                    ' brojac2 counts only the lines whose entries at
                                                    ' this point were still unconsumed when this loop
                                                    ' reached them.
                                                    brojac2 = 1 + brojac2
                                                    If string2 = "" Then
                                                        string2 = t_list_cijen(k)
                                                    Else
                                                        string2 = string2 + ";" + t_list_cijen(k)
                                                    End If
                                                    t_list_id(k) = ObjectId.Null
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' For example, two DN32 lines where the first ends at the second's
                            ' start: the first line's start adds a tee entry, its end finds the
                            ' second line and adds an elbow, the second line's start is already
                            ' consumed and adds nothing, and its end adds another tee entry.
                            If brojac2 = 0 Then
                                If Not string2 = "" Then
                                    If InStr(1, string2, ";") = 0 Then
                                        t_list_dn2.Add(string2)
                                    End If
                                End If
                            End If
                            ' Elbow at the end point: the same rules as the start point elbow
                            ' above.
                            If brojac2 = 1 Then
                                ' No angle between the lines is checked, so two collinear lines
                                ' joined end to end also count as an elbow.
                                If InStr(1, string2, ";") Then
                                    Dim split1 As String() = string2.Split(";")
                                    If UBound(split1) = 1 Then
                                        ' The comparison is numeric, so "32" and "32.0" give one
                                        ' elbow, labelled with whichever text comes first in list
                                        ' order.
                                        If CDbl(split1(0)) = CDbl(split1(1)) Then
                                            t_list_dn1.Add(split1(0))
                                        Else
                                            Dim max As String = (split1(0))
                                            Dim min As String = (split1(1))
                                            If CDbl(split1(0)) > CDbl(split1(1)) Then
                                                max = (split1(0))
                                                min = (split1(1))
                                            Else
                                                max = (split1(1))
                                                min = (split1(0))
                                            End If
                                            t_list_dn1.Add(max)

                                            ' The flag is reset for this joint. The same sequence
                                            ' follows as at the start point: table lookup, then
                                            ' chains, then the single-piece fallback.
                                            Dim provjera_brojac1 As Integer = 0
                                            For j = 0 To t_list_dn_R1.Count - 1
                                                If max = t_list_dn_R1(j) And min = t_list_dn_R2(j) Then
                                                    t_list_dn_R.Add(max + "/" + min)
                                                    provjera_brojac1 = 1
                                                End If
                                            Next
                                            If provjera_brojac1 = 0 Then

                                                If max = "110" And min = "20" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "25" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "32" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/32")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "40" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/40")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "110" And min = "50" Then
                                                    t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/50")
                                                    provjera_brojac1 = 1
                                                End If

                                                If max = "90" And min = "20" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/20")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "90" And min = "25" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/25")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "90" And min = "32" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/32")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "90" And min = "40" Then
                                                    t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/40")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "75" And min = "20" Then
                                                    t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/20")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "75" And min = "25" Then
                                                    t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/25")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "75" And min = "32" Then
                                                    t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/32")
                                                    provjera_brojac1 = 1
                                                End If
                                                If max = "63" And min = "20" Then
                                                    t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                    provjera_brojac1 = 1
                                                End If
                                            End If
                                            ' Reached only when neither the table nor any chain
                                            ' matched the pair of texts.
                                            If provjera_brojac1 = 0 Then
                                                t_list_dn_R.Add(max + "/" + min)
                                                provjera_brojac1 = 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' Tee at the end point: the same rules as the start point tee above.
                            If brojac2 = 2 Then
                                If InStr(1, string2, ";") Then
                                    Dim split1 As String() = string2.Split(";")
                                    If UBound(split1) = 2 Then
                                        ' Three equal diameters give a plain tee with no reducers.
                                        If CDbl(split1(0)) = CDbl(split1(1)) And CDbl(split1(0)) = CDbl(split1(2)) Then
                                            t_list_dn2.Add(split1(0))
                                        Else

                                            Dim t_list_double As New List(Of Double)
                                            t_list_double.Clear()
                                            Dim max As String = (split1(0))
                                            Dim min As String = (split1(1))
                                            If CDbl(split1(0)) >= CDbl(split1(1)) And CDbl(split1(0)) >= CDbl(split1(2)) Then
                                                max = (split1(0))
                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(2)))
                                            ElseIf CDbl(split1(1)) >= CDbl(split1(0)) And CDbl(split1(1)) >= CDbl(split1(2)) Then
                                                max = (split1(1))
                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(2)))
                                            ElseIf CDbl(split1(2)) >= CDbl(split1(0)) And CDbl(split1(2)) >= CDbl(split1(1)) Then
                                                max = (split1(2))
                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(1)))
                                            End If
                                            ' Values are compared as Double against CDbl of the
                                            ' text max, so a branch labelled "63.0" is removed
                                            ' together with one labelled "63".
                                            t_list_double.RemoveAll(Function(d As Double) d = CDbl(max))
                                            t_list_dn2.Add(max)

                                            For k = 0 To t_list_double.Count - 1
                                                ' min becomes the culture-formatted text of the
                                                ' Double, so a branch labelled "32.0" is looked up
                                                ' as "32" here. The elbow path works differently,
                                                ' because it keeps the original text in min.
                                                min = t_list_double(k)
                                                Dim provjera_brojac1 As Integer = 0
                                                For j = 0 To t_list_dn_R1.Count - 1
                                                    If max = t_list_dn_R1(j) And min = t_list_dn_R2(j) Then
                                                        t_list_dn_R.Add(max + "/" + min)
                                                        provjera_brojac1 = 1
                                                    End If
                                                Next
                                                If provjera_brojac1 = 0 Then

                                                    If max = "110" And min = "20" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "25" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "32" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "40" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "50" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/50")
                                                        provjera_brojac1 = 1
                                                    End If

                                                    If max = "90" And min = "20" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "25" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "32" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "40" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "20" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "25" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "32" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "63" And min = "20" Then
                                                        t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                End If
                                                If provjera_brojac1 = 0 Then
                                                    t_list_dn_R.Add(max + "/" + min)
                                                    provjera_brojac1 = 1
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                            ' Cross at the end point: the same rules as the start point cross
                            ' above, including the limit of exactly four diameters.
                            If brojac2 >= 3 Then
                                If InStr(1, string2, ";") Then
                                    Dim split1 As String() = string2.Split(";")
                                    If UBound(split1) = 3 Then
                                        ' Four equal diameters give a plain cross with no
                                        ' reducers.
                                        If CDbl(split1(0)) = CDbl(split1(1)) And CDbl(split1(0)) = CDbl(split1(2)) And CDbl(split1(0)) = CDbl(split1(3)) Then
                                            t_list_dn3.Add(split1(0))
                                        Else
                                            Dim t_list_double As New List(Of Double)
                                            t_list_double.Clear()
                                            Dim max As String = (split1(0))
                                            Dim min As String = (split1(1))
                                            If CDbl(split1(0)) >= CDbl(split1(1)) And CDbl(split1(0)) >= CDbl(split1(2)) And CDbl(split1(0)) >= CDbl(split1(3)) Then
                                                max = (split1(0))
                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(2)))
                                                t_list_double.Add(CDbl(split1(3)))
                                            ElseIf CDbl(split1(1)) >= CDbl(split1(0)) And CDbl(split1(1)) >= CDbl(split1(2)) And CDbl(split1(1)) >= CDbl(split1(3)) Then
                                                max = (split1(1))
                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(2)))
                                                t_list_double.Add(CDbl(split1(3)))
                                            ElseIf CDbl(split1(2)) >= CDbl(split1(0)) And CDbl(split1(2)) >= CDbl(split1(1)) And CDbl(split1(2)) >= CDbl(split1(3)) Then
                                                max = (split1(2))

                                                t_list_double.Add(CDbl(split1(0)))
                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(3)))
                                            ElseIf CDbl(split1(3)) >= CDbl(split1(1)) And CDbl(split1(3)) >= CDbl(split1(2)) And CDbl(split1(3)) >= CDbl(split1(0)) Then
                                                max = (split1(3))

                                                t_list_double.Add(CDbl(split1(1)))
                                                t_list_double.Add(CDbl(split1(2)))
                                                t_list_double.Add(CDbl(split1(0)))
                                            End If
                                            t_list_double.RemoveAll(Function(d As Double) d = CDbl(max))
                                            ' The cross is entered once for the joint, however
                                            ' many reducers follow for its branches.
                                            t_list_dn3.Add(max)

                                            For k = 0 To t_list_double.Count - 1
                                                min = t_list_double(k)
                                                Dim provjera_brojac1 As Integer = 0
                                                For j = 0 To t_list_dn_R1.Count - 1
                                                    If max = t_list_dn_R1(j) And min = t_list_dn_R2(j) Then
                                                        t_list_dn_R.Add(max + "/" + min)
                                                        provjera_brojac1 = 1
                                                    End If
                                                Next
                                                If provjera_brojac1 = 0 Then

                                                    If max = "110" And min = "20" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "25" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "32" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "40" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "110" And min = "50" Then
                                                        t_list_dn_R.Add("110/63") : t_list_dn_R.Add("63/50")
                                                        provjera_brojac1 = 1
                                                    End If

                                                    If max = "90" And min = "20" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "25" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "32" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "90" And min = "40" Then
                                                        t_list_dn_R.Add("90/50") : t_list_dn_R.Add("50/40")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "20" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "25" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/25")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "75" And min = "32" Then
                                                        t_list_dn_R.Add("75/40") : t_list_dn_R.Add("40/32")
                                                        provjera_brojac1 = 1
                                                    End If
                                                    If max = "63" And min = "20" Then
                                                        t_list_dn_R.Add("63/25") : t_list_dn_R.Add("25/20")
                                                        provjera_brojac1 = 1
                                                    End If
                                                End If
                                                ' Every value left in the list differs from max, so
                                                ' each pass of this loop adds at least one reducer:
                                                ' the fallback fires whenever nothing else did.
                                                If provjera_brojac1 = 0 Then
                                                    t_list_dn_R.Add(max + "/" + min)
                                                    provjera_brojac1 = 1
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' The transaction ends here, before the dialog is built, so no database objects
                ' stay open while the modal form is shown.
                tr.Commit()
            End Using
        End If

        ' When the selection is cancelled or finds nothing, every list is empty and no dialog is
        ' created. If any one list has entries, the dialog appears, even when it holds, for
        ' example, only pipe lengths.
        If Not (t_list_duzina.Count = 0 And t_list_dn1.Count = 0 And t_list_dn2.Count = 0 And t_list_dn3.Count = 0 And t_list_dn_R.Count = 0) Then

            ' Column 0 of the grid holds the item label and column 1 its quantity.
            Dim dialog As New Form11

            ' row_broj is the index of the next appended row. It relies on the grid holding no
            ' data rows when Form11 is created, because rows are addressed by this counter rather
            ' than by the index Rows.Add returns.
            Dim row_broj As Integer = 0
            ' kantanaocar becomes 1 when the current entry found an existing row with its label.
            ' The code after the scan uses it to decide whether to append a new row.
            Dim kantanaocar As Integer = 0

            ' Pipe lengths are summed per diameter label. For example, DN32 lines of 2.50 and 1.25
            ' give one row, "CIJEV DN32", with 3.75.
            For k1 = 0 To t_list_duzina.Count - 1
                kantanaocar = 0
                ' The scan covers every row added so far, including rows of other categories.
                ' Their labels start with different prefixes, so they never match. Rows are only
                ' added when no match was found, so each label has exactly one row.
                For k = 0 To dialog.DataGridView1.RowCount - 1

                    ' Comparing an Object cell to a String is late-bound; a cell with no value
                    ' compares as an empty string and does not match.
                    If dialog.DataGridView1.Rows(k).Cells(0).Value = "CIJEV DN" + t_list_slojevi(k1) Then
                        ' The cell value is an Object, so the sum is late-bound; it stays numeric
                        ' only as long as the cell holds a number.
                        dialog.DataGridView1.Rows(k).Cells(1).Value = dialog.DataGridView1.Rows(k).Cells(1).Value + t_list_duzina(k1)
                        kantanaocar = 1
                    End If
                Next
                ' A label seen for the first time starts a new row with this entry's value.
                If kantanaocar = 0 Then
                    ' Rows.Add() appends an empty row, whose cells are then filled through
                    ' row_broj, which has to point at that new row.
                    dialog.DataGridView1.Rows.Add()
                    dialog.DataGridView1.Rows(row_broj).Cells(0).Value = "CIJEV DN" + t_list_slojevi(k1)
                    ' Length rows start with a Double, while the fitting rows below start with the
                    ' Integer 1.
                    dialog.DataGridView1.Rows(row_broj).Cells(1).Value = t_list_duzina(k1)
                    row_broj = row_broj + 1
                End If
            Next


            ' Each elbow entry adds one piece to its label's row.
            For k1 = 0 To t_list_dn1.Count - 1
                kantanaocar = 0
                For k = 0 To dialog.DataGridView1.RowCount - 1

                    If dialog.DataGridView1.Rows(k).Cells(0).Value = "LUK DN" + t_list_dn1(k1) Then
                        ' Adding 1 to a cell that holds an Integer keeps an Integer there, so
                        ' fitting quantities stay whole numbers.
                        dialog.DataGridView1.Rows(k).Cells(1).Value = dialog.DataGridView1.Rows(k).Cells(1).Value + 1
                        kantanaocar = 1
                    End If
                Next
                ' Within each category, rows appear in the order their labels are first seen. The
                ' categories follow in the order pipes, elbows, tees, crosses and reducers,
                ' because each loop runs after the previous one.
                If kantanaocar = 0 Then
                    dialog.DataGridView1.Rows.Add()
                    dialog.DataGridView1.Rows(row_broj).Cells(0).Value = "LUK DN" + t_list_dn1(k1)
                    dialog.DataGridView1.Rows(row_broj).Cells(1).Value = 1
                    row_broj = row_broj + 1
                End If
            Next

            ' Each tee entry adds one piece to its label's row.
            For k1 = 0 To t_list_dn2.Count - 1
                kantanaocar = 0
                For k = 0 To dialog.DataGridView1.RowCount - 1

                    ' Tee entries also include free line ends from the brojac1 = 0 and brojac2 = 0
                    ' cases, so this quantity counts those ends too.
                    If dialog.DataGridView1.Rows(k).Cells(0).Value = "T komad DN" + t_list_dn2(k1) Then
                        dialog.DataGridView1.Rows(k).Cells(1).Value = dialog.DataGridView1.Rows(k).Cells(1).Value + 1
                        kantanaocar = 1
                    End If
                Next
                If kantanaocar = 0 Then
                    dialog.DataGridView1.Rows.Add()
                    dialog.DataGridView1.Rows(row_broj).Cells(0).Value = "T komad DN" + t_list_dn2(k1)
                    dialog.DataGridView1.Rows(row_broj).Cells(1).Value = 1
                    row_broj = row_broj + 1
                End If
            Next

            ' Each cross entry adds one piece to its label's row.
            For k1 = 0 To t_list_dn3.Count - 1
                kantanaocar = 0
                For k = 0 To dialog.DataGridView1.RowCount - 1

                    ' Crosses come only from joints where exactly four labels were collected.
                    If dialog.DataGridView1.Rows(k).Cells(0).Value = "X komad DN" + t_list_dn3(k1) Then
                        dialog.DataGridView1.Rows(k).Cells(1).Value = dialog.DataGridView1.Rows(k).Cells(1).Value + 1
                        kantanaocar = 1
                    End If
                Next
                If kantanaocar = 0 Then
                    dialog.DataGridView1.Rows.Add()
                    dialog.DataGridView1.Rows(row_broj).Cells(0).Value = "X komad DN" + t_list_dn3(k1)
                    dialog.DataGridView1.Rows(row_broj).Cells(1).Value = 1
                    row_broj = row_broj + 1
                End If
            Next

            ' Each reducer entry adds one piece, so a chain such as 110/63 plus 63/25 shows up
            ' under two separate labels.
            For k1 = 0 To t_list_dn_R.Count - 1
                kantanaocar = 0
                For k = 0 To dialog.DataGridView1.RowCount - 1

                    ' A reducer label always shows the larger size first, as in "Redukcija
                    ' DN110/63", because every entry was built as max followed by min.
                    If dialog.DataGridView1.Rows(k).Cells(0).Value = "Redukcija DN" + t_list_dn_R(k1) Then
                        dialog.DataGridView1.Rows(k).Cells(1).Value = dialog.DataGridView1.Rows(k).Cells(1).Value + 1
                        kantanaocar = 1
                    End If
                Next
                If kantanaocar = 0 Then
                    dialog.DataGridView1.Rows.Add()
                    dialog.DataGridView1.Rows(row_broj).Cells(0).Value = "Redukcija DN" + t_list_dn_R(k1)
                    dialog.DataGridView1.Rows(row_broj).Cells(1).Value = 1
                    row_broj = row_broj + 1
                End If
            Next
            ' Shows the totals modally, owned by the AutoCAD main window; the command does not
            ' return until the dialog closes. The dialog is new on every run, so it is disposed.
            ShowModalDialog(dialog)
            dialog.Dispose()
        End If
    End Sub


End Module
