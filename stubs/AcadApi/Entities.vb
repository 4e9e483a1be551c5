' Stand-in for the CAD host's API (Autodesk.AutoCAD.DatabaseServices): symbol tables and entities, with the
' geometry the plug-in relies on (transforms, intersections, sweeps, extents) computed for real.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Friend Records As New List(Of ObjectId)

        Friend Function Record(name As String) As SymbolTableRecord
            For Each id In Records
                Dim r = CType(id.Obj, SymbolTableRecord)
                If Not r.IsErased AndAlso String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase) Then Return r
            Next
            Return Nothing
        End Function
        Public Function Has(name As String) As Boolean
            Return Record(name) IsNot Nothing
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return Records.Contains(id)
        End Function
        Public Function Add(value As SymbolTableRecord) As ObjectId
            If Database Is Nothing Then Throw New InvalidOperationException("eNoDatabase")
            ' A name already in the table gives an InvalidOperationException in this stub, unlike
            ' AutoCAD, which throws an Autodesk.AutoCAD.Runtime.Exception with the
            ' eDuplicateRecordName status.
            If Has(value.Name) Then Throw New InvalidOperationException("eDuplicateRecordName: " & value.Name)
            Return AddRecord(value)
        End Function
        Friend Function AddRecord(value As SymbolTableRecord) As ObjectId
            Dim id = Database.AddObject(value)
            value.OwnerIdValue = ObjectId
            Records.Add(id)
            If TypeOf value Is BlockTableRecord Then CType(value, BlockTableRecord).AddPendingEntities()
            Return id
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim r = Record(name)
                ' A missing name gives an InvalidOperationException here, unlike AutoCAD, which
                ' throws its own Runtime.Exception with the eKeyNotFound status.
                If r Is Nothing Then Throw New InvalidOperationException("eKeyNotFound: " & name)
                Return r.ObjectId
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records.Where(Function(i) Not i.IsErased).ToList().GetEnumerator()
        End Function
        Protected Friend Overrides Sub CopyLists()
            Records = New List(Of ObjectId)(Records)
        End Sub
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class
    Public Class LayerTable
        Inherits SymbolTable
    End Class
    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Public Property IsOff As Boolean
        Public Property IsLocked As Boolean
        Public Property IsHidden As Boolean
        Public Property IsFrozen As Boolean
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Friend Entities As New List(Of ObjectId)
        Public Property Origin As Point3d
        Public Property Explodable As Boolean = True
        Private drawOrder As DrawOrderTable

        ''' <summary>A definition not yet in the drawing keeps its entities until it is added.</summary>
        Public Function AppendEntity(e As Entity) As ObjectId
            If Database Is Nothing Then
                Entities.Add(New ObjectId(e))
                Return New ObjectId(e)
            End If
            Dim id = Database.AddObject(e)
            e.OwnerIdValue = ObjectId
            Entities.Add(id)
            Return id
        End Function
        Friend Sub AddPendingEntities()
            For Each id In Entities
                If id.Obj.Database Is Nothing Then Database.AddObject(id.Obj) : id.Obj.OwnerIdValue = ObjectId
            Next
        End Sub
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*")
            End Get
        End Property
        Public ReadOnly Property DrawOrderTableId As ObjectId
            Get
                If drawOrder Is Nothing Then
                    drawOrder = New DrawOrderTable With {.Owner = Me}
                    Database.AddObject(drawOrder)
                End If
                Return drawOrder.ObjectId
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entities.Where(Function(i) Not i.IsErased).ToList().GetEnumerator()
        End Function
        Protected Friend Overrides Sub CopyLists()
            Entities = New List(Of ObjectId)(Entities)
        End Sub
    End Class

    Public Class DrawOrderTable
        Inherits DBObject
        Friend Owner As BlockTableRecord
        ''' <summary>
        ''' This stub reorders the owner's entity list, so enumerating the block record sees the new
        ''' order. In AutoCAD, the draw order table is kept apart and enumeration order does not
        ''' change.
        ''' </summary>
        Public Sub MoveToTop(ids As ObjectIdCollection)
            For Each id In ids
                If Owner.Entities.Remove(id) Then Owner.Entities.Add(id)
            Next
        End Sub
        Public Sub MoveToBottom(ids As ObjectIdCollection)
            Dim i = 0
            For Each id In ids
                If Owner.Entities.Remove(id) Then Owner.Entities.Insert(i, id) : i += 1
            Next
        End Sub
    End Class

    ''' <summary>Plan extents used for window selection and picking.</summary>
    Public Structure Extents3d
        Public ReadOnly MinPoint As Point3d, MaxPoint As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min : MaxPoint = max
        End Sub
        Friend Shared Function Of_(pts As IEnumerable(Of Point3d)) As Extents3d
            Return New Extents3d(New Point3d(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Min(Function(p) p.Z)),
                                 New Point3d(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), pts.Max(Function(p) p.Z)))
        End Function
    End Structure

    Public MustInherit Class Entity
        Inherits DBObject
        Public Property Layer As String = "0"
        Public Property ColorIndex As Integer = 256
        Public Property Visible As Boolean = True
        ''' <summary>
        ''' The body is empty in this stub, so layer and colour keep their defaults. AutoCAD fills
        ''' in the layer, colour, linetype and other properties from the working database.
        ''' </summary>
        Public Sub SetDatabaseDefaults()
        End Sub
        ''' <summary>
        ''' Only the layer and colour are set in this stub. AutoCAD also sets the linetype, linetype
        ''' scale, lineweight and the other database defaults.
        ''' </summary>
        Public Sub SetDatabaseDefaults(db As Database)
            Layer = CType(db.Clayer.Obj, LayerTableRecord).Name
            ColorIndex = 256
        End Sub
        ''' <summary>
        ''' An entity type that does not override this is left unchanged by any matrix in this stub.
        ''' AutoCAD transforms every entity type.
        ''' </summary>
        Public Overridable Sub TransformBy(m As Matrix3d)
        End Sub
        ''' <summary>Points that describe the entity in plan (for extents and picking).</summary>
        Friend MustOverride Function KeyPoints() As IEnumerable(Of Point3d)
        ''' <summary>Distance from a point to the entity in plan.</summary>
        Friend Overridable Function PlanDistance(p As Point3d) As Double
            Return KeyPoints().Min(Function(k) Math.Sqrt((k.X - p.X) ^ 2 + (k.Y - p.Y) ^ 2))
        End Function
        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Return Extents3d.Of_(KeyPoints())
            End Get
        End Property
        ''' <summary>Intersections of two straight curves; ExtendBoth treats both as infinite lines.</summary>
        Public Sub IntersectWith(other As Entity, mode As Intersect, points As Point3dCollection, thisGsMarker As IntPtr, otherGsMarker As IntPtr)
            ' Intersections are found only between two Line entities in this stub. Any other pair
            ' adds no points, whereas AutoCAD intersects arcs, circles, polylines and other curves
            ' as well.
            Dim a = TryCast(Me, Line), b = TryCast(other, Line)
            If a Is Nothing OrElse b Is Nothing Then Return
            Dim d1 = a.StartPoint.GetVectorTo(a.EndPoint), d2 = b.StartPoint.GetVectorTo(b.EndPoint)
            Dim den = d1.X * d2.Y - d1.Y * d2.X
            If Math.Abs(den) < 0.000000001 Then Return
            Dim w = a.StartPoint.GetVectorTo(b.StartPoint)
            Dim t = (w.X * d2.Y - w.Y * d2.X) / den
            Dim u = (w.X * d1.Y - w.Y * d1.X) / den
            Dim inA = t >= -0.000000001 AndAlso t <= 1.000000001, inB = u >= -0.000000001 AndAlso u <= 1.000000001
            Dim ok = mode = Intersect.ExtendBoth OrElse (mode = Intersect.OnBothOperands AndAlso inA AndAlso inB) OrElse
                     (mode = Intersect.ExtendThis AndAlso inB) OrElse (mode = Intersect.ExtendArgument AndAlso inA)
            If ok Then points.Add(a.StartPoint + d1 * t)
        End Sub
        Public Sub IntersectWith(other As Entity, mode As Intersect, points As Point3dCollection, thisGsMarker As Long, otherGsMarker As Long)
            IntersectWith(other, mode, points, IntPtr.Zero, IntPtr.Zero)
        End Sub
    End Class

    Public MustInherit Class Curve
        Inherits Entity
        Public MustOverride Property StartPoint As Point3d
        Public MustOverride Property EndPoint As Point3d
    End Class

    Public Class Line
        Inherits Curve
        Private sp As Point3d, ep As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            sp = pointer1 : ep = pointer2
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return sp
            End Get
            Set(value As Point3d)
                sp = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return ep
            End Get
            Set(value As Point3d)
                ep = value
            End Set
        End Property
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Overrides Sub TransformBy(m As Matrix3d)
            sp = sp.TransformBy(m) : ep = ep.TransformBy(m)
        End Sub
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Return {sp, ep}
        End Function
        Friend Overrides Function PlanDistance(p As Point3d) As Double
            Return SegmentDistance(p, sp, ep)
        End Function
        Friend Shared Function SegmentDistance(p As Point3d, a As Point3d, b As Point3d) As Double
            Dim dx = b.X - a.X, dy = b.Y - a.Y, l2 = dx * dx + dy * dy
            Dim t = If(l2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / l2)))
            Return Math.Sqrt((a.X + t * dx - p.X) ^ 2 + (a.Y + t * dy - p.Y) ^ 2)
        End Function
    End Class

    Public Class Circle
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Normal = normal : Me.Radius = radius
        End Sub
        Public Overrides Property StartPoint As Point3d
            Get
                Return Center + Normal.GetPerpendicularVector() * Radius
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return StartPoint
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim edge = (Center + Normal.GetPerpendicularVector() * Radius).TransformBy(m)
            Center = Center.TransformBy(m)
            Normal = Normal.TransformBy(m).GetNormal()
            Radius = Center.DistanceTo(edge)
        End Sub
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Return {New Point3d(Center.X - Radius, Center.Y - Radius, Center.Z), New Point3d(Center.X + Radius, Center.Y + Radius, Center.Z)}
        End Function
        Friend Overrides Function PlanDistance(p As Point3d) As Double
            Return Math.Abs(Math.Sqrt((p.X - Center.X) ^ 2 + (p.Y - Center.Y) ^ 2) - Radius)
        End Function
    End Class

    Public Class Arc
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.Center = center : Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, radius, startAngle, endAngle)
            Me.Normal = normal
        End Sub
        Private Function Axes() As Vector3d()
            Dim n = Normal.GetNormal()
            Dim x = If(Math.Abs(n.Z - 1) < 0.000000001, Vector3d.XAxis, Vector3d.ZAxis.CrossProduct(n).GetNormal())
            If x.Length = 0 Then x = Vector3d.XAxis
            Return {x, n.CrossProduct(x)}
        End Function
        Friend Function PointAt(angle As Double) As Point3d
            Dim a = Axes()
            Return Center + a(0) * (Radius * Math.Cos(angle)) + a(1) * (Radius * Math.Sin(angle))
        End Function
        Friend ReadOnly Property Sweep As Double
            Get
                Dim s = EndAngle - StartAngle
                While s <= 0 : s += 2 * Math.PI : End While
                Return s
            End Get
        End Property
        Public Overrides Property StartPoint As Point3d
            Get
                Return PointAt(StartAngle)
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return PointAt(StartAngle + Sweep)
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Friend Function Samples(n As Integer) As List(Of Point3d)
            Return Enumerable.Range(0, n + 1).Select(Function(i) PointAt(StartAngle + Sweep * i / n)).ToList()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim s = StartPoint.TransformBy(m), e = EndPoint.TransformBy(m)
            Center = Center.TransformBy(m)
            Normal = Normal.TransformBy(m).GetNormal()
            Radius = Center.DistanceTo(s)
            Dim sw = Sweep
            Dim a = Axes()
            Dim v = Center.GetVectorTo(s)
            StartAngle = Math.Atan2(v.DotProduct(a(1)), v.DotProduct(a(0)))
            EndAngle = StartAngle + sw
        End Sub
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Return Samples(16)
        End Function
    End Class

    Public Class Polyline
        Inherits Curve
        Friend Vertices As New List(Of Point2d)
        Friend Bulges As New List(Of Double)
        Public Property Closed As Boolean
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Elevation As Double
        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub
        ''' <summary>
        ''' The start and end widths are ignored in this stub. AutoCAD stores them for each segment.
        ''' </summary>
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            Vertices.Insert(index, pt) : Bulges.Insert(index, bulge)
        End Sub
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return Vertices.Count
            End Get
        End Property
        Public Function GetPoint2dAt(i As Integer) As Point2d
            Return Vertices(i)
        End Function
        Public Function GetPoint3dAt(i As Integer) As Point3d
            Return New Point3d(Vertices(i).X, Vertices(i).Y, Elevation)
        End Function
        Public Overrides Property StartPoint As Point3d
            Get
                Return GetPoint3dAt(0)
            End Get
            Set(value As Point3d)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return GetPoint3dAt(Vertices.Count - 1)
            End Get
            Set(value As Point3d)
            End Set
        End Property
        ''' <summary>
        ''' This stub moves only the vertex positions. Elevation, normal and bulges are not changed,
        ''' unlike AutoCAD, which updates the polyline's plane and arc segments with the transform.
        ''' </summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            For i = 0 To Vertices.Count - 1
                Dim p = GetPoint3dAt(i).TransformBy(m)
                Vertices(i) = New Point2d(p.X, p.Y)
            Next
        End Sub
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Return Enumerable.Range(0, Vertices.Count).Select(Function(i) GetPoint3dAt(i)).ToList()
        End Function
        Protected Friend Overrides Sub CopyLists()
            Vertices = New List(Of Point2d)(Vertices) : Bulges = New List(Of Double)(Bulges)
        End Sub
    End Class

    Public Class DBText
        Inherits Entity
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double = 2.5
        Public Property Rotation As Double
        Public Property WidthFactor As Double = 1
        Public Property HorizontalMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Public Property VerticalMode As TextVerticalMode = TextVerticalMode.TextBase
        Public Property Normal As Vector3d = Vector3d.ZAxis
        ''' <summary>Where the text stands: its alignment point unless it is plain left/base text.</summary>
        Friend ReadOnly Property Anchor As Point3d
            Get
                If HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase Then Return Position
                Return AlignmentPoint
            End Get
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim dir = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(m)
            Position = Position.TransformBy(m) : AlignmentPoint = AlignmentPoint.TransformBy(m)
            Rotation = New Vector2d(dir.X, dir.Y).Angle
        End Sub
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Return {Anchor}
        End Function
    End Class

    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property ScaleX As Double = 1
        Public ReadOnly Property BlockTableRecord As ObjectId
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position : Me.BlockTableRecord = blockTableRecord
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return CType(BlockTableRecord.Obj, BlockTableRecord).Name
            End Get
        End Property
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim b = CType(BlockTableRecord.Obj, BlockTableRecord)
                Return Matrix3d.Displacement(Point3d.Origin.GetVectorTo(Position)) *
                       Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) *
                       Matrix3d.Scaling(ScaleX, Point3d.Origin) * Matrix3d.Displacement(b.Origin.GetVectorTo(Point3d.Origin))
            End Get
        End Property
        ''' <summary>
        ''' Scale in the matrix is not applied to ScaleX in this stub. AutoCAD updates the
        ''' reference's scale factors as well as its position and rotation.
        ''' </summary>
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim dir = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(m)
            Position = Position.TransformBy(m)
            Rotation = New Vector2d(dir.X, dir.Y).Angle
        End Sub
        ''' <summary>The block's own entities placed by the reference (its insertion point when it has none).</summary>
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d) From {Position}
            Dim b = CType(BlockTableRecord.Obj, BlockTableRecord)
            Dim m = BlockTransform
            For Each id In b.Entities
                If Not id.IsErased Then pts.AddRange(CType(id.Obj, Entity).KeyPoints().Select(Function(p) p.TransformBy(m)))
            Next
            Return pts
        End Function
        Friend Overrides Function PlanDistance(p As Point3d) As Double
            Dim ext = GeometricExtents
            If p.X >= ext.MinPoint.X AndAlso p.X <= ext.MaxPoint.X AndAlso p.Y >= ext.MinPoint.Y AndAlso p.Y <= ext.MaxPoint.Y Then Return 0
            Return MyBase.PlanDistance(p)
        End Function
    End Class

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Outermost = 16
    End Enum

    Public Class Hatch
        Inherits Entity
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Elevation As Double
        Public Property PatternScale As Double = 1
        Public Property Associative As Boolean
        Public ReadOnly Property PatternName As String
        Friend Loops As New List(Of ObjectId)
        Public Sub SetHatchPattern(type As HatchPatternType, name As String)
            _PatternName = name
        End Sub
        ''' <summary>
        ''' The loop type is ignored in this stub, and the ids are kept as one flat list. AutoCAD
        ''' keeps each appended loop separately with its type.
        ''' </summary>
        Public Sub AppendLoop(type As HatchLoopTypes, ids As ObjectIdCollection)
            Loops.AddRange(ids)
        End Sub
        ''' <summary>
        ''' The body is empty in this stub. AutoCAD computes the hatch pattern lines here.
        ''' </summary>
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Dim pts = Loops.Where(Function(i) Not i.IsNull).SelectMany(Function(i) CType(i.Obj, Entity).KeyPoints()).ToList()
            Return If(pts.Count = 0, {Point3d.Origin}, pts)
        End Function
        Protected Friend Overrides Sub CopyLists()
            Loops = New List(Of ObjectId)(Loops)
        End Sub
    End Class

    Public Enum SweepOptionsAlignOption
        NoAlignment = 0
        AlignSweepEntityToPath = 1
        TranslateSweepEntityToPath = 2
        TranslatePathToSweepEntity = 3
    End Enum

    Public Class SweepOptions
        Friend Align As SweepOptionsAlignOption
        Friend BasePoint As Point3d
        Friend Bank As Boolean
    End Class

    Public Class SweepOptionsBuilder
        Public Property Align As SweepOptionsAlignOption
        Public Property BasePoint As Point3d
        Public Property Bank As Boolean
        Public Function ToSweepOptions() As SweepOptions
            Return New SweepOptions With {.Align = Align, .BasePoint = BasePoint, .Bank = Bank}
        End Function
    End Class

    Public Structure Solid3dMassProperties
        Public ReadOnly Centroid As Point3d
        Public ReadOnly Volume As Double
        Friend Sub New(c As Point3d, v As Double)
            Centroid = c : Volume = v
        End Sub
    End Structure

    ''' <summary>
    ''' A solid kept as a circular profile swept along a path (a polyline of sampled points): enough to
    ''' give the volume, the centroid and the extents of the pipes and bends that the plug-in makes.
    ''' </summary>
    Public Class Solid3d
        Inherits Entity
        Friend Path As New List(Of Point3d)
        Friend ProfileRadius As Double
        Public Sub New()
        End Sub
        Public Sub CreateSweptSolid(sweepEntity As Entity, pathEntity As Entity, options As SweepOptions)
            Dim c = TryCast(sweepEntity, Circle)
            ' Only a Circle profile is accepted in this stub. AutoCAD also sweeps other closed
            ' curves and regions.
            If c Is Nothing Then Throw New InvalidOperationException("eInvalidInput: profile")
            ProfileRadius = c.Radius
            If TypeOf pathEntity Is Line Then
                Path = New List(Of Point3d) From {CType(pathEntity, Line).StartPoint, CType(pathEntity, Line).EndPoint}
            ElseIf TypeOf pathEntity Is Arc Then
                Path = CType(pathEntity, Arc).Samples(32)
            ElseIf TypeOf pathEntity Is Polyline Then
                Path = CType(pathEntity, Polyline).KeyPoints().ToList()
            Else
                Throw New InvalidOperationException("eInvalidInput: path")
            End If
            ' Without alignment the profile keeps its place: the sweep starts at the profile's centre.
            If options.Align = SweepOptionsAlignOption.NoAlignment Then
                Dim d = Path(0).GetVectorTo(c.Center)
                Path = Path.Select(Function(p) p + d).ToList()
            End If
        End Sub
        Public ReadOnly Property MassProperties As Solid3dMassProperties
            Get
                Dim len = 0.0, sx = 0.0, sy = 0.0, sz = 0.0
                For i = 1 To Path.Count - 1
                    Dim l = Path(i - 1).DistanceTo(Path(i))
                    len += l
                    sx += l * (Path(i - 1).X + Path(i).X) / 2 : sy += l * (Path(i - 1).Y + Path(i).Y) / 2 : sz += l * (Path(i - 1).Z + Path(i).Z) / 2
                Next
                If len = 0 Then Return New Solid3dMassProperties(Path(0), 4 / 3 * Math.PI * ProfileRadius ^ 3)
                Return New Solid3dMassProperties(New Point3d(sx / len, sy / len, sz / len), Math.PI * ProfileRadius ^ 2 * len)
            End Get
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            Path = Path.Select(Function(p) p.TransformBy(m)).ToList()
        End Sub
        Friend Overrides Function KeyPoints() As IEnumerable(Of Point3d)
            Return Path.SelectMany(Function(p) {New Point3d(p.X - ProfileRadius, p.Y - ProfileRadius, p.Z - ProfileRadius),
                                                New Point3d(p.X + ProfileRadius, p.Y + ProfileRadius, p.Z + ProfileRadius)}).ToList()
        End Function
        Protected Friend Overrides Sub CopyLists()
            Path = New List(Of Point3d)(Path)
        End Sub
    End Class

    Public Structure SubentityId
        Public ReadOnly Index As Long
        Public Sub New(index As Long)
            Me.Index = index
        End Sub
    End Structure

    Public Structure FullSubentityPath
        Private ReadOnly ids As ObjectId()
        Public ReadOnly SubentId As SubentityId
        Public Sub New(ids As ObjectId(), subent As SubentityId)
            Me.ids = ids : SubentId = subent
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return ids
        End Function
    End Structure
End Namespace
