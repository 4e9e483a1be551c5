' Stand-in for the CAD host's API (Autodesk.AutoCAD.EditorInput): the editor answers its prompts from
' typed input (StandIn.HostIO): points "x,y[,z]", Enter, "esc", entity picks and selections; jigs are run
' by feeding the typed points to Sampler and drawing each frame; the point monitor is raised for them.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports StandIn

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByUCSDetect = 1
        GovernedByOrthoMode = 2
        NullResponseAccepted = 8
        DontEchoCancelForCtrlC = 4
        NoNegativeResponseAccepted = 16
        NoZeroResponseAccepted = 32
        Accept3dCoordinates = 128
        AcceptMouseUpAsPoint = 256
        AnyBlankTerminatesInput = 512
        InitialBlankTerminatesInput = 1024
        AcceptOtherInputString = 2048
        NoDwgLimitsChecking = 4096
        UseBasePointElevation = 8192
        NoZDirectionOrtho = 16384
    End Enum

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    Public Class PromptResult
        Public Property Status As PromptStatus
    End Class
    Public Class PromptPointResult
        Inherits PromptResult
        Public Property Value As Point3d
    End Class
    Public Class PromptEntityResult
        Inherits PromptResult
        Public Property ObjectId As ObjectId
        Public Property PickedPoint As Point3d
    End Class
    Public Class PromptSelectionResult
        Inherits PromptResult
        Public Property Value As SelectionSet
    End Class

    Public Class SelectionSet
        Private ReadOnly ids As ObjectId()
        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return CType(ids.Clone(), ObjectId())
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return ids.Length
            End Get
        End Property
    End Class

    Public Class PromptOptions
        Public Property Message As String
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class
    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property UseBasePoint As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend RejectMessage As String = "Odabrani objekt nije dozvoljen."
        Friend Allowed As New List(Of Type)
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub
        ''' <summary>
        ''' exactMatch is ignored: GetEntity tests with IsInstanceOfType, so subclasses of an
        ''' allowed type are accepted even when exactMatch is True, unlike AutoCAD, which then
        ''' accepts only that exact class. There is also no order check here, while AutoCAD throws
        ''' if AddAllowedClass is called before SetRejectMessage.
        ''' </summary>
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            Allowed.Add(type)
        End Sub
    End Class

    ''' <summary>A selection filter, evaluated for real: entries are AND-ed; "&lt;OR" … "OR&gt;" (and
    ''' "&lt;AND", "&lt;NOT") group them. Codes: 0 entity type list, 8 layer, 1001 xdata application.</summary>
    Public Class SelectionFilter
        Private ReadOnly values As TypedValue()
        Public Sub New(value As TypedValue())
            values = value
        End Sub
        Friend Function Matches(e As Entity) As Boolean
            Dim i = 0
            Return EvalList(e, i, "AND", Nothing)
        End Function
        Private Function EvalList(e As Entity, ByRef i As Integer, op As String, closer As String) As Boolean
            Dim results As New List(Of Boolean)
            While i < values.Length
                Dim tv = values(i)
                i += 1
                If tv.TypeCode = -4 Then
                    Dim s = CStr(tv.Value).Trim().ToUpperInvariant()
                    If s.StartsWith("<") Then
                        Dim inner = s.Substring(1)
                        results.Add(EvalList(e, i, inner, inner & ">"))
                        Continue While
                    ElseIf s = closer Then
                        Exit While
                    End If
                    Continue While
                End If
                results.Add(Test(e, tv))
            End While
            Select Case op
                Case "OR" : Return results.Any(Function(r) r)
                Case "NOT" : Return Not results.All(Function(r) r)
                Case "XOR" : Return results.Where(Function(r) r).Count() = 1
                Case Else : Return results.All(Function(r) r)
            End Select
        End Function
        ''' <summary>
        ''' Only group codes 0, 8, 62 and 1001 are tested; an entry with any other code makes that
        ''' entry fail, whereas AutoCAD evaluates the other DXF codes against the entity's data.
        ''' </summary>
        Private Shared Function Test(e As Entity, tv As TypedValue) As Boolean
            Dim v = Convert.ToString(tv.Value, CultureInfo.InvariantCulture)
            Select Case tv.TypeCode
                Case 0 : Return WildMatch(StandIn.Dxf.TypeName(e), v)
                Case 8 : Return WildMatch(e.Layer, v)
                Case 1001 : Return e.XGroups.Any(Function(g) WildMatch(CStr(g(0).Value), v))
                Case 62 : Return e.ColorIndex = CInt(tv.Value)
                Case Else : Return False
            End Select
        End Function
        ''' <summary>Comma-separated patterns with * and ?, case-insensitive.</summary>
        Friend Shared Function WildMatch(name As String, patterns As String) As Boolean
            For Each p In patterns.Split(","c)
                If p = "" Then Continue For
                If name.ToUpperInvariant() Like p.Trim().ToUpperInvariant().Replace("[", "[[]") Then Return True
            Next
            Return False
        End Function
    End Class

    Public Class InputPointContext
        Friend Picked As FullSubentityPath()
        Public ReadOnly Property DrawContext As New ViewportDraw
        Public Function GetPickedEntities() As FullSubentityPath()
            Return Picked
        End Function
    End Class

    Public Class PointMonitorEventArgs
        Inherits EventArgs
        Public ReadOnly Property Context As InputPointContext
        Friend ToolTip As String
        Friend Sub New(c As InputPointContext)
            Context = c
        End Sub
        Public Sub AppendToolTipText(value As String)
            ToolTip &= value
        End Sub
    End Class
    Public Delegate Sub PointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)

    Public MustInherit Class Jig
    End Class

    Public MustInherit Class DrawJig
        Inherits Jig
        Protected Overridable Function Sampler(prompts As JigPrompts) As SamplerStatus
            Return SamplerStatus.OK
        End Function
        Protected Overridable Function WorldDraw(draw As WorldDraw) As Boolean
            Return True
        End Function
        Friend Function RunSampler(p As JigPrompts) As SamplerStatus
            Return Sampler(p)
        End Function
        Friend Function RunWorldDraw(d As WorldDraw) As Boolean
            Return WorldDraw(d)
        End Function
    End Class

    Public MustInherit Class EntityJig
        Inherits Jig
        Private ReadOnly ent As Entity
        Protected Sub New(entity As Entity)
            ent = entity
        End Sub
        Public ReadOnly Property Entity As Entity
            Get
                Return ent
            End Get
        End Property
        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        Protected MustOverride Function Update() As Boolean
        Friend Function RunSampler(p As JigPrompts) As SamplerStatus
            Return Sampler(p)
        End Function
        Friend Function RunUpdate() As Boolean
            Return Update()
        End Function
    End Class

    Public Class JigPromptOptions
        Public Property Message As String
        Public Property UserInputControls As UserInputControls
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class
    Public Class JigPromptPointOptions
        Inherits JigPromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class JigPrompts
        Friend Current As PromptPointResult
        ''' <summary>
        ''' The options are ignored, so their message is never shown and their input controls have
        ''' no effect, unlike AutoCAD, which shows the message at the cursor and applies the
        ''' controls; the point returned is whatever Drag stored in Current.
        ''' </summary>
        Public Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Return Current
        End Function
    End Class

    Public Class Editor
        Public ReadOnly Property Document As Document
        Public Event PointMonitor As PointMonitorEventHandler
        Friend Sub New(doc As Document)
            Document = doc
        End Sub

        ''' <summary>
        ''' Always the identity matrix, so a point is never transformed between a user coordinate
        ''' system and the world system, whereas AutoCAD returns the UCS that is current in the
        ''' editor.
        ''' </summary>
        Public ReadOnly Property CurrentUserCoordinateSystem As Matrix3d
            Get
                Return Matrix3d.Identity
            End Get
        End Property

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            Dim text = If(parameter Is Nothing OrElse parameter.Length = 0, message, String.Format(message, parameter))
            HostIO.Message(text)
        End Sub

        ''' <summary>Next answer; Nothing means cancel (typed "esc", or no more input).</summary>
        Private Function Answer(prompt As String) As String
            Do
                HostIO.Prompt(prompt)
                Dim line = HostIO.ReadAnswer()
                If line Is Nothing Then Return Nothing
                If HostIO.TryControlCommand(line) Then Continue Do
                If line.Trim().Equals("esc", StringComparison.OrdinalIgnoreCase) Then Return Nothing
                Return line.Trim()
            Loop
        End Function

        ''' <summary>Where the cursor is: at the last typed point (the origin before any).</summary>
        Private Shared cursor As Point3d

        ''' <summary>A typed point "x,y[,z]"; the cursor moves there.</summary>
        Friend Shared Function ParsePoint(s As String, ByRef p As Point3d) As Boolean
            Dim parts = s.Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i), NumberStyles.Float, CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            cursor = p
            Return True
        End Function

        Private Sub RaisePointMonitor(p As Point3d, draw As ViewportDraw)
            Dim ctx As New InputPointContext
            Dim ms = Document.Database.ModelSpaceRecord
            Dim near = ms.Entities.Where(Function(i) Not i.IsErased).
                Select(Function(i) New With {.Id = i, .D = CType(i.Obj, Entity).PlanDistance(p)}).
                Where(Function(x) x.D <= HostIO.PickDistance).OrderBy(Function(x) x.D).ToList()
            ctx.Picked = near.Select(Function(x, k) New FullSubentityPath({x.Id}, New SubentityId(k))).ToArray()
            RaiseEvent PointMonitor(Me, New PointMonitorEventArgs(ctx))
            HostIO.Preview(ctx.DrawContext.Geometry.Drawn)
        End Sub

        ''' <summary>
        ''' UseBasePoint has no effect here: no rubber-band line is drawn from a base point, as
        ''' AutoCAD does when it is set.
        ''' </summary>
        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim a = Answer(options.Message)
                If a Is Nothing Then Return New PromptPointResult With {.Status = PromptStatus.Cancel}
                If a = "" Then Return New PromptPointResult With {.Status = PromptStatus.None}
                Dim p As Point3d
                If ParsePoint(a, p) Then
                    RaisePointMonitor(p, Nothing)
                    Return New PromptPointResult With {.Status = PromptStatus.OK, .Value = p}
                End If
                HostIO.Message("Potrebna je točka (x,y[,z]).")
            Loop
        End Function

        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim a = Answer(options.Message)
                If a Is Nothing Then Return New PromptEntityResult With {.Status = PromptStatus.Cancel}
                If a = "" Then Return New PromptEntityResult With {.Status = PromptStatus.Error}
                Dim p As Point3d
                Dim found As Entity = Nothing
                If a.StartsWith("#") Then
                    found = HostIO.ByHandle(Document.Database, a)
                    If found IsNot Nothing Then p = found.GeometricExtents.MinPoint
                ElseIf ParsePoint(a, p) Then
                    found = Document.Database.ModelSpaceRecord.Entities.Where(Function(i) Not i.IsErased).
                        Select(Function(i) CType(i.Obj, Entity)).Where(Function(e) e.PlanDistance(p) <= HostIO.PickDistance).
                        OrderBy(Function(e) e.PlanDistance(p)).FirstOrDefault()
                Else
                    HostIO.Message("Potrebna je točka (x,y[,z]) ili #ručka.") : Continue Do
                End If
                If found Is Nothing Then HostIO.Message("Ništa nije odabrano.") : Continue Do
                If options.Allowed.Count > 0 AndAlso Not options.Allowed.Any(Function(t) t.IsInstanceOfType(found)) Then
                    HostIO.Message(options.RejectMessage) : Continue Do
                End If
                Return New PromptEntityResult With {.Status = PromptStatus.OK, .ObjectId = found.ObjectId, .PickedPoint = p}
            Loop
        End Function

        Private Function Matching(filter As SelectionFilter) As IEnumerable(Of Entity)
            Return Document.Database.ModelSpaceRecord.Entities.Where(Function(i) Not i.IsErased).
                Select(Function(i) CType(i.Obj, Entity)).Where(Function(e) filter Is Nothing OrElse filter.Matches(e))
        End Function
        Private Shared Function Result(ents As IEnumerable(Of Entity)) As PromptSelectionResult
            Dim ids = ents.Select(Function(e) e.ObjectId).ToArray()
            If ids.Length = 0 Then Return New PromptSelectionResult With {.Status = PromptStatus.Error}
            Return New PromptSelectionResult With {.Status = PromptStatus.OK, .Value = New SelectionSet(ids)}
        End Function

        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return Result(Matching(filter).ToList())
        End Function
        ''' <summary>Typed answer: "x1,y1 x2,y2" (window: entities fully inside), "all", or "#handle ...".</summary>
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Do
                Dim a = Answer("Odaberite objekte:")
                If a Is Nothing Then Return New PromptSelectionResult With {.Status = PromptStatus.Cancel}
                If a = "" Then Return New PromptSelectionResult With {.Status = PromptStatus.Error}
                Dim cands = Matching(filter).ToList()
                If a.Equals("all", StringComparison.OrdinalIgnoreCase) Then Return Result(cands)
                Dim parts = a.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                If parts.All(Function(s) s.StartsWith("#")) Then
                    Return Result(parts.Select(Function(h) HostIO.ByHandle(Document.Database, h)).Where(Function(e) e IsNot Nothing AndAlso cands.Contains(e)))
                End If
                Dim p1, p2 As Point3d
                If parts.Length = 2 AndAlso ParsePoint(parts(0), p1) AndAlso ParsePoint(parts(1), p2) Then
                    Dim x0 = Math.Min(p1.X, p2.X), x1 = Math.Max(p1.X, p2.X), y0 = Math.Min(p1.Y, p2.Y), y1 = Math.Max(p1.Y, p2.Y)
                    Return Result(cands.Where(Function(e)
                                                  Dim ext = e.GeometricExtents
                                                  Return ext.MinPoint.X >= x0 AndAlso ext.MaxPoint.X <= x1 AndAlso ext.MinPoint.Y >= y0 AndAlso ext.MaxPoint.Y <= y1
                                              End Function))
                End If
                HostIO.Message("Odabir: x1,y1 x2,y2 | all | #ručka ...")
            Loop
        End Function

        ''' <summary>Runs a jig: each typed point is a cursor position (Sampler, then WorldDraw or Update);
        ''' the last one is picked. Enter gives None, "esc" Cancel. The jig first samples where the cursor is.</summary>
        Public Function Drag(jig As Jig) As PromptPointResult
            Sample(jig, New JigPrompts With {.Current = New PromptPointResult With {.Status = PromptStatus.OK, .Value = cursor}})
            Do
                Dim a = Answer("(jig)")
                Dim prompts As New JigPrompts
                If a Is Nothing OrElse a = "" Then
                    prompts.Current = New PromptPointResult With {.Status = If(a Is Nothing, PromptStatus.Cancel, PromptStatus.None)}
                    Sample(jig, prompts)
                    Return prompts.Current
                End If
                Dim pts As New List(Of Point3d)
                For Each s In a.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim p As Point3d
                    If Not ParsePoint(s, p) Then pts.Clear() : Exit For
                    pts.Add(p)
                Next
                If pts.Count = 0 Then HostIO.Message("Potrebna je točka (x,y[,z]).") : Continue Do
                For Each p In pts
                    prompts.Current = New PromptPointResult With {.Status = PromptStatus.OK, .Value = p}
                    Dim st = Sample(jig, prompts)
                    If st = SamplerStatus.Cancel Then Return New PromptPointResult With {.Status = PromptStatus.Cancel}
                Next
                Return prompts.Current
            Loop
        End Function
        Private Function Sample(jig As Jig, prompts As JigPrompts) As SamplerStatus
            Dim st As SamplerStatus
            If prompts.Current.Status = PromptStatus.OK Then RaisePointMonitor(prompts.Current.Value, Nothing)
            If TypeOf jig Is DrawJig Then
                st = CType(jig, DrawJig).RunSampler(prompts)
                If st <> SamplerStatus.Cancel Then
                    Dim wd As New WorldDraw
                    CType(jig, DrawJig).RunWorldDraw(wd)
                    HostIO.Preview(wd.Geometry.Drawn)
                End If
            Else
                st = CType(jig, EntityJig).RunSampler(prompts)
                ' An EntityJig's entity is updated but never passed to HostIO.Preview, so it is
                ' not shown, while AutoCAD draws the jig's entity after every Update; only a
                ' DrawJig's WorldDraw output is previewed.
                If st <> SamplerStatus.Cancel Then CType(jig, EntityJig).RunUpdate()
            End If
            Return st
        End Function
    End Class
End Namespace
