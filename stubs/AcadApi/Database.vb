' Stand-in for the CAD host's API (Autodesk.AutoCAD.DatabaseServices): an in-memory drawing database with
' symbol tables, model space, block definitions, entities with xdata per regapp, and transactions that keep
' their changes on Commit and roll them back when disposed without it.
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Enum DxfCode
        Invalid = -9999
        [Operator] = -4
        Start = 0
        Text = 1
        LayerName = 8
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataAppId = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataReal = 1040
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Structure ObjectId
        Friend ReadOnly Obj As DBObject
        Friend Sub New(o As DBObject)
            Obj = o
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Obj Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.IsErased
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(If(Obj Is Nothing, 0, Obj.HandleValue))
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return If(Obj Is Nothing, Nothing, Obj.Database)
            End Get
        End Property
        ''' <summary>Opens the object in the top transaction of its database.</summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return Database.TransactionManager.TopTransaction.GetObject(Me, mode)
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj Is b.Obj
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj IsNot b.Obj
        End Operator
        Public Overrides Function Equals(o As Object) As Boolean
            Return TypeOf o Is ObjectId AndAlso CType(o, ObjectId) = Me
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Obj Is Nothing, 0, Obj.HandleValue.GetHashCode())
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Handle.ToString() & ")"
        End Function
    End Structure

    Public Structure Handle
        Public ReadOnly Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            MyBase.New(ids)
        End Sub
    End Class

    Public Structure TypedValue
        Public ReadOnly TypeCode As Short
        Public ReadOnly Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode) : Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode & "," & Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable, IDisposable
        Friend ReadOnly Items As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            Items.AddRange(values)
        End Sub
        Public Sub Add(v As TypedValue)
            Items.Add(v)
        End Sub
        Public Function AsArray() As TypedValue()
            Return Items.ToArray()
        End Function
        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(Items)
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ResultBufferEnumerator
        Implements IEnumerator
        Private ReadOnly list As List(Of TypedValue)
        Private i As Integer = -1
        Friend Sub New(l As List(Of TypedValue))
            list = l
        End Sub
        Public ReadOnly Property Current As TypedValue
            Get
                Return list(i)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            i += 1
            Return i < list.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            i = -1
        End Sub
    End Class

    Partial Public Class Database
        Implements IDisposable
        Friend ReadOnly Objects As New Dictionary(Of Long, DBObject)
        Friend NextHandle As Long = 1
        Public ReadOnly Property TransactionManager As TransactionManager
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Public Property Clayer As ObjectId

        Public Sub New()
            Me.New(True, True)
        End Sub
        ''' <summary>
        ''' Both arguments are ignored: every database here gets model space, paper space, layer 0
        ''' and the ACAD regapp, while the host builds that default content only when
        ''' buildDefaultDrawing is True and otherwise expects a drawing to be read in.
        ''' </summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            TransactionManager = New TransactionManager(Me)
            BlockTableId = AddObject(New BlockTable())
            LayerTableId = AddObject(New LayerTable())
            RegAppTableId = AddObject(New RegAppTable())
            Dim bt = CType(BlockTableId.Obj, BlockTable)
            bt.AddRecord(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
            bt.AddRecord(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace})
            Clayer = CType(LayerTableId.Obj, LayerTable).AddRecord(New LayerTableRecord With {.Name = "0"})
            CType(RegAppTableId.Obj, RegAppTable).AddRecord(New RegAppTableRecord With {.Name = "ACAD"})
        End Sub

        Friend Function AddObject(o As DBObject) As ObjectId
            If o.Database Is Me AndAlso Objects.ContainsKey(o.HandleValue) Then Return o.ObjectId
            If o.Database IsNot Nothing Then Throw New InvalidOperationException("eAlreadyInDb")
            o.Database = Me
            o.HandleValue = NextHandle
            NextHandle += 1
            Objects(o.HandleValue) = o
            Return o.ObjectId
        End Function

        ''' <summary>Finds an object by its hexadecimal handle (Nothing when there is none).</summary>
        Public Function TryGetObjectId(handle As Handle, ByRef id As ObjectId) As Boolean
            Dim o As DBObject = Nothing
            If Objects.TryGetValue(handle.Value, o) Then id = o.ObjectId : Return True
            Return False
        End Function

        Friend ReadOnly Property ModelSpaceRecord As BlockTableRecord
            Get
                Return CType(CType(BlockTableId.Obj, BlockTable).Record(BlockTableRecord.ModelSpace), BlockTableRecord)
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here, unlike the host, whose Dispose frees the database's unmanaged
        ''' resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Friend ReadOnly Db As Database
        Friend ReadOnly Stack As New List(Of Transaction)
        Friend Sub New(db As Database)
            Me.Db = db
        End Sub
        Public Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            Stack.Add(t)
            Return t
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Stack.Count = 0, Nothing, Stack(Stack.Count - 1))
            End Get
        End Property
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If TopTransaction IsNot Nothing Then TopTransaction.AddNewlyCreatedDBObject(obj, add)
        End Sub
    End Class

    ''' <summary>
    ''' A transaction snapshots the whole database when it starts; Dispose without Commit (or Abort) puts the
    ''' snapshot back, so every change made inside it, new objects included, is rolled back.
    ''' </summary>
    Public Class Transaction
        Implements IDisposable
        Private ReadOnly tm As TransactionManager
        Private snapshot As Dictionary(Of Long, DBObject)
        Private snapshotObjects As Dictionary(Of Long, DBObject)
        Private nextHandle As Long
        Private done As Boolean

        Friend Sub New(tm As TransactionManager)
            Me.tm = tm
            Dim db = tm.Db
            snapshotObjects = New Dictionary(Of Long, DBObject)(db.Objects)
            snapshot = New Dictionary(Of Long, DBObject)
            For Each kv In db.Objects
                snapshot(kv.Key) = kv.Value.CopyState()
            Next
            nextHandle = db.NextHandle
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return tm
            End Get
        End Property

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False)
        End Function
        ''' <summary>
        ''' The mode is ignored and the same object is returned for every mode, so an object opened
        ''' ForRead can be changed here, where the host throws eNotOpenForWrite.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If id.IsNull Then Throw New InvalidOperationException("eNullObjectId")
            If id.Obj.IsErased AndAlso Not openErased Then Throw New InvalidOperationException("eWasErased")
            Return id.Obj
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            ' The add argument is ignored, and an object not yet in a database is added to this
            ' one here, whereas the host only hands an object already in the database over to the
            ' transaction.
            If obj.Database Is Nothing Then tm.Db.AddObject(obj)
        End Sub

        Public Sub Commit()
            Finish(True)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not done Then Finish(False)
        End Sub

        Private Sub Finish(keep As Boolean)
            If done Then Return
            done = True
            ' Transactions inside this one end with it.
            Dim i = tm.Stack.IndexOf(Me)
            While tm.Stack.Count > i + 1
                tm.Stack(tm.Stack.Count - 1).Finish(keep)
            End While
            tm.Stack.Remove(Me)
            If keep Then Return
            Dim db = tm.Db
            For Each kv In db.Objects
                If Not snapshotObjects.ContainsKey(kv.Key) Then kv.Value.Database = Nothing : kv.Value.HandleValue = 0
            Next
            db.Objects.Clear()
            For Each kv In snapshotObjects
                db.Objects(kv.Key) = kv.Value
                kv.Value.RestoreState(snapshot(kv.Key))
            Next
            db.NextHandle = nextHandle
        End Sub
    End Class

    Public Class DBObject
        Inherits GraphicsInterface.Drawable
        Implements IDisposable
        Friend Database As Database
        Friend HandleValue As Long
        Friend OwnerIdValue As ObjectId
        Friend Erased As Boolean
        ''' <summary>Xdata groups: each starts with (1001, app name).</summary>
        Friend XGroups As New List(Of List(Of TypedValue))

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Database Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(HandleValue)
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Erased
            End Get
        End Property

        ''' <summary>All xdata groups in one buffer. Setting replaces only the groups of the apps it names;
        ''' a group with the app name alone removes that app's data.</summary>
        Public Property XData As ResultBuffer
            Get
                If XGroups.Count = 0 Then Return Nothing
                Return New ResultBuffer(XGroups.SelectMany(Function(g) g).ToArray())
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                Dim current As List(Of TypedValue) = Nothing
                Dim groups As New List(Of List(Of TypedValue))
                For Each tv In value.Items
                    If tv.TypeCode = 1001 Then
                        current = New List(Of TypedValue) From {tv}
                        groups.Add(current)
                    ElseIf current IsNot Nothing Then
                        current.Add(tv)
                    Else
                        Throw New InvalidOperationException("eBadDxfSequence")
                    End If
                Next
                For Each g In groups
                    Dim app = CStr(g(0).Value)
                    Dim db = If(Database, Nothing)
                    If db IsNot Nothing AndAlso Not CType(db.RegAppTableId.Obj, RegAppTable).Has(app) Then
                        Throw New InvalidOperationException("eRegappIdNotFound: " & app)
                    End If
                    Dim i = XGroups.FindIndex(Function(x) String.Equals(CStr(x(0).Value), app, StringComparison.OrdinalIgnoreCase))
                    If g.Count = 1 Then
                        If i >= 0 Then XGroups.RemoveAt(i)
                    ElseIf i >= 0 Then
                        XGroups(i) = g
                    Else
                        XGroups.Add(g)
                    End If
                Next
            End Set
        End Property

        Public Function GetXDataForApplication(app As String) As ResultBuffer
            Dim g = XGroups.FirstOrDefault(Function(x) String.Equals(CStr(x(0).Value), app, StringComparison.OrdinalIgnoreCase))
            Return If(g Is Nothing, Nothing, New ResultBuffer(g.ToArray()))
        End Function

        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Sub [Erase](erasing As Boolean)
            Erased = erasing
        End Sub
        ''' <summary>
        ''' Does nothing here, since this stub never opens objects read-only; in the host it turns a
        ''' read-open object into a write-open one.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>A copy not in any database, as the host's Clone gives.</summary>
        Public Overridable Function Clone() As Object
            Dim c = CopyState()
            c.Database = Nothing : c.HandleValue = 0 : c.OwnerIdValue = ObjectId.Null : c.Erased = False
            Return c
        End Function

        Friend Function CopyState() As DBObject
            Dim c = CType(MemberwiseClone(), DBObject)
            c.XGroups = XGroups.Select(Function(g) New List(Of TypedValue)(g)).ToList()
            c.CopyLists()
            Return c
        End Function
        ''' <summary>Gives a fresh copy of every list a subclass holds (after MemberwiseClone).</summary>
        Protected Friend Overridable Sub CopyLists()
        End Sub
        Friend Sub RestoreState(s As DBObject)
            Dim t = Me.GetType()
            While t IsNot GetType(Object)
                For Each f In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    f.SetValue(Me, f.GetValue(s))
                Next
                t = t.BaseType
            End While
            ' The snapshot's lists must stay untouched for a later restore of the same transaction.
            XGroups = s.XGroups.Select(Function(g) New List(Of TypedValue)(g)).ToList()
            CopyLists()
        End Sub
    End Class
End Namespace
