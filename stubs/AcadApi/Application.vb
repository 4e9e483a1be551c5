' Stand-in for the CAD host's API (Autodesk.AutoCAD.ApplicationServices, .Runtime, .Windows): the
' application with its documents, modal dialogs, system variables, palette sets and command registration.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports StandIn

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Class DocumentLock
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public Property Name As String
        Friend Sub New(db As Database, name As String)
            Database = db : Me.Name = name : Editor = New Editor(Me)
        End Sub
        ''' <summary>
        ''' The lock returned here locks nothing and its Dispose does nothing, unlike the host,
        ''' where LockDocument takes a lock on the document that disposing the lock releases.
        ''' </summary>
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Friend Sub New(d As Document)
            Document = d
        End Sub
    End Class
    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)

    Public Class DocumentCollection
        Implements IEnumerable
        Friend ReadOnly Docs As New List(Of Document)
        Private active As Document
        Public Event DocumentActivated As DocumentCollectionEventHandler

        ''' <summary>The active drawing; making another one active raises DocumentActivated.</summary>
        Public Property MdiActiveDocument As Document
            Get
                Return active
            End Get
            Set(value As Document)
                If value Is active Then Return
                If Not Docs.Contains(value) Then Docs.Add(value)
                active = value
                RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property
        ''' <summary>Adds a drawing (an empty one, or read from a DXF file) and makes it active.</summary>
        Public Function Open(fileName As String) As Document
            ' A Nothing name here gives a new empty drawing named DrawingN.dwg, whereas the host's
            ' Open needs the name of a drawing file to open.
            Dim db As New Database
            If fileName IsNot Nothing Then db.DxfIn(fileName, Nothing)
            Dim d As New Document(db, If(fileName, "Drawing" & (Docs.Count + 1) & ".dwg"))
            Docs.Add(d)
            MdiActiveDocument = d
            Return d
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.GetEnumerator()
        End Function
    End Class

    Public Class Window
        Public ReadOnly Property Handle As IntPtr
            Get
                Return HostIO.MainWindowHandle
            End Get
        End Property
    End Class

    Public Class Application
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Core.Application.DocumentManager
            End Get
        End Property
        Public Shared ReadOnly Property MainWindow As Window
            Get
                Return Core.Application.MainWindow
            End Get
        End Property
        Public Shared Function GetSystemVariable(name As String) As Object
            Return Core.Application.GetSystemVariable(name)
        End Function
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Core.Application.SetSystemVariable(name, value)
        End Sub
        ''' <summary>Shows the form as a modal window; the test or the typed input answers it.</summary>
        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return HostIO.ShowModal(formToShow)
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core
    Public Class Application
        Private Shared ReadOnly docs As New DocumentCollection
        Private Shared ReadOnly win As New Window
        ''' <summary>
        ''' Only these six system variables exist here, so any other name the host knows throws in
        ''' GetSystemVariable and SetSystemVariable in this stub.
        ''' </summary>
        Private Shared ReadOnly sysvars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"ACADVER", "24.1s (LMS Tech)"}, {"STARTMODE", 1}, {"STARTUP", 1}, {"FILEDIA", 1}, {"CMDECHO", 1}, {"OSMODE", 0}}
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return docs
            End Get
        End Property
        Public Shared ReadOnly Property MainWindow As Window
            Get
                Return win
            End Get
        End Property
        ''' <summary>An unknown name throws, as the host does.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            If Not sysvars.ContainsKey(name) Then Throw New ArgumentException("eInvalidInput: " & name)
            Return sysvars(name)
        End Function
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            If Not sysvars.ContainsKey(name) Then Throw New ArgumentException("eInvalidInput: " & name)
            sysvars(name) = value
        End Sub
        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return HostIO.ShowModal(formToShow)
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Runtime
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)>
    Public Class CommandClassAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class ExtensionApplicationAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface
End Namespace

Namespace Autodesk.AutoCAD.Windows
    Public Class Palette
        Public Property Name As String
    End Class

    ''' <summary>A palette set is a window holding the added control, sized to it.</summary>
    Public Class PaletteSet
        Friend ReadOnly Window As New System.Windows.Forms.Form
        Public Sub New(name As String)
            Window.Text = name
            Window.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            Window.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Window.AutoSize = True
            Window.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            AddHandler Window.FormClosing, Sub(s, e)
                                                e.Cancel = True
                                                Window.Hide()
                                            End Sub
        End Sub
        ''' <summary>
        ''' The control goes straight into the one window, so several added controls share it with
        ''' no tabs, unlike the host, which shows each added palette as its own tab.
        ''' </summary>
        Public Function Add(name As String, control As System.Windows.Forms.Control) As Palette
            Window.Controls.Add(control)
            Return New Palette With {.Name = name}
        End Function
        Public Property Visible As Boolean
            Get
                Return Window.Visible
            End Get
            Set(value As Boolean)
                If value Then Window.Show() Else Window.Hide()
            End Set
        End Property
    End Class
End Namespace
