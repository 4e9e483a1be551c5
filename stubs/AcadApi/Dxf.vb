' Stand-in for the CAD host's drawing files: reads and writes the ASCII DXF subset that the host program
' opens and saves (layers, regapps, blocks, LINE, CIRCLE, ARC, TEXT, INSERT, LWPOLYLINE, with xdata), and
' describes entities as text for the host's listing.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices
    Partial Public Class Database
        ''' <summary>Reads a DXF file into this (new) database.</summary>
        Public Sub DxfIn(fileName As String, logFilename As String)
            ' The logFilename argument is ignored and no log is written, while AutoCAD's DxfIn
            ' takes it as the path of a log file for the import; only ASCII lines are read, as
            ' UTF-8.
            StandIn.Dxf.Read(Me, File.ReadAllLines(fileName, Encoding.UTF8))
        End Sub
        ''' <summary>
        ''' precision and saveThumbnailImage are ignored: numbers are always rounded to at most six
        ''' decimals by N, whereas AutoCAD's DxfOut writes the number of decimal places given by
        ''' precision.
        ''' </summary>
        Public Sub DxfOut(fileName As String, precision As Integer, saveThumbnailImage As Boolean)
            File.WriteAllText(fileName, StandIn.Dxf.Write(Me), New UTF8Encoding(False))
        End Sub
    End Class
End Namespace

Namespace StandIn
    Public NotInheritable Class Dxf
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private Sub New()
        End Sub

        Public Shared Function TypeName(e As Entity) As String
            Select Case True
                Case TypeOf e Is Line : Return "LINE"
                Case TypeOf e Is Circle : Return "CIRCLE"
                Case TypeOf e Is Arc : Return "ARC"
                Case TypeOf e Is DBText : Return "TEXT"
                Case TypeOf e Is BlockReference : Return "INSERT"
                Case TypeOf e Is Polyline : Return "LWPOLYLINE"
                Case TypeOf e Is Hatch : Return "HATCH"
                Case TypeOf e Is Solid3d : Return "3DSOLID"
                Case Else : Return e.GetType().Name.ToUpperInvariant()
            End Select
        End Function

        Private Shared Function N(d As Double) As String
            Return Math.Round(d, 6).ToString("0.######", Inv)
        End Function
        Private Shared Function P(pt As Point3d) As String
            Return "(" & N(pt.X) & "," & N(pt.Y) & "," & N(pt.Z) & ")"
        End Function

        Public Shared Function Describe(e As Entity) As String
            Dim sb As New StringBuilder
            sb.Append("#" & e.Handle.ToString() & " " & TypeName(e) & " layer=" & e.Layer & " color=" & e.ColorIndex & " ")
            Select Case True
                Case TypeOf e Is Line
                    Dim l = CType(e, Line) : sb.Append(P(l.StartPoint) & "-" & P(l.EndPoint))
                Case TypeOf e Is Circle
                    Dim c = CType(e, Circle) : sb.Append("center=" & P(c.Center) & " r=" & N(c.Radius))
                Case TypeOf e Is Arc
                    Dim a = CType(e, Arc) : sb.Append("center=" & P(a.Center) & " r=" & N(a.Radius) & " " & P(a.StartPoint) & "-" & P(a.EndPoint))
                Case TypeOf e Is DBText
                    Dim t = CType(e, DBText) : sb.Append("at=" & P(t.Anchor) & " h=" & N(t.Height) & " rot=" & N(t.Rotation) & " """ & t.TextString & """")
                Case TypeOf e Is BlockReference
                    Dim b = CType(e, BlockReference) : sb.Append("block=" & b.Name & " at=" & P(b.Position) & " rot=" & N(b.Rotation))
                    For Each id In CType(b.BlockTableRecord.Obj, BlockTableRecord).Entities
                        If TypeOf id.Obj Is DBText Then sb.Append(" text=""" & CType(id.Obj, DBText).TextString & """")
                    Next
                Case TypeOf e Is Polyline
                    Dim pl = CType(e, Polyline) : sb.Append(String.Join("-", pl.KeyPoints().Select(Function(x) P(x))) & If(pl.Closed, " closed", ""))
                Case TypeOf e Is Solid3d
                    Dim s = CType(e, Solid3d), mp = s.MassProperties
                    sb.Append("r=" & N(s.ProfileRadius) & " path=" & P(s.Path(0)) & "-" & P(s.Path(s.Path.Count - 1)) & " centroid=" & P(mp.Centroid))
                Case TypeOf e Is Hatch
                    sb.Append("pattern=" & CType(e, Hatch).PatternName)
            End Select
            For Each g In e.XGroups
                sb.Append(" xdata[" & CStr(g(0).Value) & "]=" & String.Join("|", g.Skip(1).Select(Function(v) Convert.ToString(v.Value, Inv))))
            Next
            Return sb.ToString()
        End Function

        ' ---------------------------------------------------------------- writing
        Public Shared Function Write(db As Database) As String
            Dim w As New StringBuilder
            Dim pair = Sub(code As Integer, value As Object)
                           w.Append(code.ToString(Inv)).Append(vbLf)
                           w.Append(If(TypeOf value Is Double, N(CDbl(value)), Convert.ToString(value, Inv))).Append(vbLf)
                       End Sub
            Dim pt = Sub(code As Integer, p As Point3d)
                         pair(code, p.X) : pair(code + 10, p.Y) : pair(code + 20, p.Z)
                     End Sub
            Dim ent As Action(Of Entity) = Nothing
            ent = Sub(e As Entity)
                      Dim name = TypeName(e)
                      ' Hatches and 3D solids are left out of the file here, unlike AutoCAD's
                      ' DxfOut, which writes HATCH and 3DSOLID entities, so such entities are lost
                      ' when a drawing is written and read back.
                      If name = "HATCH" OrElse name = "3DSOLID" Then Return
                      pair(0, name) : pair(8, e.Layer)
                      If e.ColorIndex <> 256 Then pair(62, e.ColorIndex)
                      Select Case True
                          Case TypeOf e Is Line
                              Dim l = CType(e, Line) : pt(10, l.StartPoint) : pt(11, l.EndPoint)
                          Case TypeOf e Is Circle
                              Dim c = CType(e, Circle) : pt(10, c.Center) : pair(40, c.Radius)
                          Case TypeOf e Is Arc
                              Dim a = CType(e, Arc) : pt(10, a.Center) : pair(40, a.Radius)
                              pair(50, a.StartAngle * 180 / Math.PI) : pair(51, (a.StartAngle + a.Sweep) * 180 / Math.PI)
                          Case TypeOf e Is DBText
                              Dim t = CType(e, DBText)
                              pt(10, t.Position) : pair(40, t.Height) : pair(1, t.TextString)
                              If t.Rotation <> 0 Then pair(50, t.Rotation * 180 / Math.PI)
                              If t.WidthFactor <> 1 Then pair(41, t.WidthFactor)
                              If t.HorizontalMode <> 0 Then pair(72, CInt(t.HorizontalMode))
                              If t.HorizontalMode <> 0 OrElse t.VerticalMode <> 0 Then pt(11, t.AlignmentPoint)
                              If t.VerticalMode <> 0 Then pair(73, CInt(t.VerticalMode))
                          Case TypeOf e Is BlockReference
                              Dim b = CType(e, BlockReference)
                              pair(2, b.Name) : pt(10, b.Position)
                              If b.ScaleX <> 1 Then pair(41, b.ScaleX) : pair(42, b.ScaleX) : pair(43, b.ScaleX)
                              If b.Rotation <> 0 Then pair(50, b.Rotation * 180 / Math.PI)
                          Case TypeOf e Is Polyline
                              Dim pl = CType(e, Polyline)
                              pair(90, pl.NumberOfVertices) : pair(70, If(pl.Closed, 1, 0))
                              If pl.Elevation <> 0 Then pair(38, pl.Elevation)
                              For i = 0 To pl.NumberOfVertices - 1
                                  pair(10, pl.Vertices(i).X) : pair(20, pl.Vertices(i).Y)
                                  If pl.Bulges(i) <> 0 Then pair(42, pl.Bulges(i))
                              Next
                      End Select
                      For Each g In e.XGroups
                          pair(1001, CStr(g(0).Value))
                          For Each v In g.Skip(1)
                              pair(v.TypeCode, v.Value)
                          Next
                      Next
                  End Sub
            Dim tables = Function(id As ObjectId) CType(id.Obj, SymbolTable).Records.Where(Function(r) Not r.IsErased).Select(Function(r) r.Obj).ToList()
            ' The header holds only $ACADVER, and the file has no CLASSES or OBJECTS section,
            ' unlike a DXF written by AutoCAD, which carries the full set of header variables and
            ' those sections.
            pair(0, "SECTION") : pair(2, "HEADER") : pair(9, "$ACADVER") : pair(1, "AC1015") : pair(0, "ENDSEC")
            pair(0, "SECTION") : pair(2, "TABLES")
            pair(0, "TABLE") : pair(2, "LAYER")
            For Each r As LayerTableRecord In tables(db.LayerTableId)
                pair(0, "LAYER") : pair(2, r.Name)
                pair(70, If(r.IsFrozen, 1, 0) Or If(r.IsLocked, 4, 0))
                pair(62, If(r.IsOff, -1, 1) * r.Color.ColorIndex)
                ' Every layer is written with the CONTINUOUS linetype, whatever linetype the layer
                ' has, unlike AutoCAD, which writes each layer's own linetype.
                pair(6, "CONTINUOUS")
            Next
            pair(0, "ENDTAB")
            pair(0, "TABLE") : pair(2, "APPID")
            For Each r As RegAppTableRecord In tables(db.RegAppTableId)
                pair(0, "APPID") : pair(2, r.Name) : pair(70, 0)
            Next
            pair(0, "ENDTAB") : pair(0, "ENDSEC")
            pair(0, "SECTION") : pair(2, "BLOCKS")
            For Each b As BlockTableRecord In tables(db.BlockTableId)
                If b.IsLayout Then Continue For
                pair(0, "BLOCK") : pair(8, "0") : pair(2, b.Name) : pair(70, 0) : pt(10, b.Origin)
                For Each id In b.Entities
                    If Not id.IsErased Then ent(CType(id.Obj, Entity))
                Next
                pair(0, "ENDBLK")
            Next
            pair(0, "ENDSEC")
            pair(0, "SECTION") : pair(2, "ENTITIES")
            For Each id In db.ModelSpaceRecord.Entities
                If Not id.IsErased Then ent(CType(id.Obj, Entity))
            Next
            pair(0, "ENDSEC") : pair(0, "EOF")
            Return w.ToString()
        End Function

        ' ---------------------------------------------------------------- reading
        Public Shared Sub Read(db As Database, lines As String())
            Dim pairs As New List(Of KeyValuePair(Of Integer, String))
            For i = 0 To lines.Length - 2 Step 2
                pairs.Add(New KeyValuePair(Of Integer, String)(Integer.Parse(lines(i).Trim(), Inv), lines(i + 1).TrimEnd(ChrW(13))))
            Next
            Dim bt = CType(db.BlockTableId.Obj, BlockTable)
            Dim lt = CType(db.LayerTableId.Obj, LayerTable)
            Dim rt = CType(db.RegAppTableId.Obj, RegAppTable)
            Dim section = "", table = ""
            Dim target As BlockTableRecord = Nothing
            Dim pendingInserts As New List(Of Tuple(Of BlockReference, String, BlockTableRecord))
            Dim k = 0
            While k < pairs.Count
                Dim code = pairs(k).Key, value = pairs(k).Value
                If code <> 0 Then k += 1 : Continue While
                ' Gather this record's groups.
                Dim rec As New List(Of KeyValuePair(Of Integer, String))
                Dim j = k + 1
                While j < pairs.Count AndAlso pairs(j).Key <> 0
                    rec.Add(pairs(j)) : j += 1
                End While
                k = j
                Dim g = Function(c As Integer, def As String) As String
                            Dim f = rec.FirstOrDefault(Function(x) x.Key = c)
                            Return If(f.Value Is Nothing, def, f.Value)
                        End Function
                Dim d = Function(c As Integer) Double.Parse(g(c, "0"), Inv)
                Select Case value
                    Case "SECTION" : section = g(2, "")
                    Case "ENDSEC" : section = ""
                    Case "TABLE" : table = g(2, "")
                    Case "ENDTAB" : table = ""
                    Case "LAYER"
                        If section = "TABLES" Then
                            Dim name = g(2, "0"), color = CInt(g(62, "7")), flags = CInt(g(70, "0"))
                            Dim r = If(CType(lt.Record(name), LayerTableRecord), New LayerTableRecord With {.Name = name})
                            r.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(Math.Abs(color)))
                            r.IsOff = color < 0 : r.IsFrozen = (flags And 1) <> 0 : r.IsLocked = (flags And 4) <> 0
                            If r.Database Is Nothing Then lt.AddRecord(r)
                        End If
                    Case "APPID"
                        If section = "TABLES" AndAlso Not rt.Has(g(2, "")) Then rt.AddRecord(New RegAppTableRecord With {.Name = g(2, "")})
                    Case "BLOCK"
                        Dim name = g(2, "")
                        target = CType(bt.Record(name), BlockTableRecord)
                        If target Is Nothing Then
                            target = New BlockTableRecord With {.Name = name}
                            bt.AddRecord(target)
                        End If
                        target.Origin = New Point3d(d(10), d(20), d(30))
                    Case "ENDBLK"
                        target = Nothing
                    Case "LINE", "CIRCLE", "ARC", "TEXT", "INSERT", "LWPOLYLINE"
                        ' Entity records of any other type (for example HATCH or 3DSOLID) never
                        ' reach this case and are dropped without notice, while AutoCAD's DxfIn
                        ' imports them.
                        If section <> "ENTITIES" AndAlso section <> "BLOCKS" Then Continue While
                        Dim e As Entity = Nothing
                        Select Case value
                            Case "LINE" : e = New Line(New Point3d(d(10), d(20), d(30)), New Point3d(d(11), d(21), d(31)))
                            Case "CIRCLE" : e = New Circle(New Point3d(d(10), d(20), d(30)), Vector3d.ZAxis, d(40))
                            Case "ARC" : e = New Arc(New Point3d(d(10), d(20), d(30)), d(40), d(50) * Math.PI / 180, d(51) * Math.PI / 180)
                            Case "TEXT"
                                e = New DBText With {.Position = New Point3d(d(10), d(20), d(30)), .Height = d(40), .TextString = g(1, ""),
                                    .Rotation = d(50) * Math.PI / 180, .WidthFactor = CDbl(Double.Parse(g(41, "1"), Inv)),
                                    .HorizontalMode = CType(CInt(g(72, "0")), TextHorizontalMode), .VerticalMode = CType(CInt(g(73, "0")), TextVerticalMode),
                                    .AlignmentPoint = New Point3d(d(11), d(21), d(31))}
                            Case "INSERT"
                                Dim br As New BlockReference(New Point3d(d(10), d(20), d(30)), ObjectId.Null) With {
                                    .Rotation = d(50) * Math.PI / 180, .ScaleX = Double.Parse(g(41, "1"), Inv)}
                                pendingInserts.Add(Tuple.Create(br, g(2, ""), target))
                                e = br
                            Case "LWPOLYLINE"
                                ' Bulge groups (42) are not read back, so every vertex gets bulge
                                ' 0 and arc segments become straight, although Write emits them;
                                ' AutoCAD's DxfIn keeps a polyline's arc segments.
                                Dim pl As New Polyline With {.Closed = (CInt(g(70, "0")) And 1) <> 0, .Elevation = d(38)}
                                Dim xs = rec.Where(Function(x) x.Key = 10).ToList(), ys = rec.Where(Function(x) x.Key = 20).ToList()
                                For i = 0 To xs.Count - 1
                                    pl.AddVertexAt(i, New Point2d(Double.Parse(xs(i).Value, Inv), Double.Parse(ys(i).Value, Inv)), 0, 0, 0)
                                Next
                                e = pl
                        End Select
                        e.Layer = g(8, "0")
                        e.ColorIndex = CInt(g(62, "256"))
                        If Not lt.Has(e.Layer) Then lt.AddRecord(New LayerTableRecord With {.Name = e.Layer})
                        ' Extended data: 1001 starts an application's group.
                        Dim grp As List(Of TypedValue) = Nothing
                        For Each x In rec
                            If x.Key = 1001 Then
                                grp = New List(Of TypedValue) From {New TypedValue(1001, x.Value)}
                                e.XGroups.Add(grp)
                                If Not rt.Has(x.Value) Then rt.AddRecord(New RegAppTableRecord With {.Name = x.Value})
                            ElseIf grp IsNot Nothing AndAlso x.Key > 1001 Then
                                Dim v As Object = x.Value
                                If x.Key >= 1010 AndAlso x.Key < 1060 Then v = Double.Parse(x.Value, Inv)
                                If x.Key >= 1060 AndAlso x.Key <= 1071 Then v = CInt(x.Value)
                                grp.Add(New TypedValue(x.Key, v))
                            ElseIf grp IsNot Nothing AndAlso x.Key = 1000 Then
                                grp.Add(New TypedValue(1000, x.Value))
                            End If
                        Next
                        If target IsNot Nothing Then
                            target.AppendEntity(e)
                        ElseIf section = "ENTITIES" Then
                            db.ModelSpaceRecord.AppendEntity(e)
                        End If
                End Select
            End While
            ' Block references name their definitions, which may come after them.
            Dim refField = GetType(BlockReference).GetField("_BlockTableRecord", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            For Each pi In pendingInserts
                refField.SetValue(pi.Item1, bt(pi.Item2))
            Next
        End Sub
    End Class
End Namespace
