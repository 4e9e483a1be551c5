' Test helpers: every test runs the plug-in on one UI thread, as the host does; prompts are answered from
' queued typed input, modal dialogs by the test's handler, message boxes are recorded and closed.
Imports System.Threading
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports StandIn
Imports Cad = Autodesk.AutoCAD.ApplicationServices.Application

<CollectionDefinition("CAD", DisableParallelization:=True)>
Public Class CadCollection
End Class

Public Module Harness
    Private ui As Form
    Private ReadOnly started As New ManualResetEventSlim
    Private uiError As Exception
    Private stuck As String
    Public ReadOnly MsgBoxes As New List(Of String)
    Private dialogHandler As Action(Of Form)
    Public ReadOnly Data As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    Private Sub EnsureUi()
        If ui IsNot Nothing Then Return
        ' The plug-in's own registry settings, new for each run.
        Dim reg = IO.Path.Combine(IO.Path.GetTempPath(), "solvoza-registry-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", reg)
        Dim t As New Thread(Sub()
                                Try
                                    ui = New Form With {.ShowInTaskbar = False}
                                    Dim h = ui.Handle
                                Catch ex As Exception
                                    ' No display (an X server resetting after its last client left, say): every test
                                    ' fails with this, none waits for a UI thread that is gone.
                                    ui = Nothing
                                    uiError = ex
                                    started.Set()
                                    Return
                                End Try
                                Dim timer As New Windows.Forms.Timer With {.Interval = 50}
                                AddHandler timer.Tick, Sub()
                                                           For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                               Dim text = HostIO.MessageBoxText(f)
                                                               If text IsNot Nothing AndAlso f.Visible Then MsgBoxes.Add(text) : f.Controls.OfType(Of Button)().First().PerformClick()
                                                           Next
                                                       End Sub
                                timer.Start()
                                AddHandler HostIO.DialogShown, Sub(f)
                                                                   Dim a = dialogHandler
                                                                   dialogHandler = Nothing
                                                                   If a IsNot Nothing Then a(f) Else f.Close()
                                                               End Sub
                                started.Set()
                                Application.Run()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        started.Wait()
        started.Reset()
        If ui Is Nothing Then Throw New InvalidOperationException("the UI thread could not start", uiError)
        HostIO.Interactive = False
        HostIO.Echo = False
        Run(Sub() HostIO.LoadPlugin(GetType(SolvoZa.SolvoZa_Start).Assembly))
    End Sub

    ''' <summary>Runs the action on the UI thread; its exception fails the test.</summary>
    Public Sub Run(action As Action)
        EnsureUi()
        ' A UI thread that one test left blocked fails the rest at once, not each after a minute.
        If stuck IsNot Nothing Then Throw New TimeoutException(stuck)
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim
        ui.BeginInvoke(New MethodInvoker(Sub()
                                        ' The program's users work in Croatian: decimal commas.
                                        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("hr-HR")
                                        Try
                                            action()
                                        Catch ex As Exception
                                            err = ex
                                        End Try
                                        done.Set()
                                    End Sub))
        If Not done.Wait(TimeSpan.FromSeconds(60)) Then
            stuck = "the UI thread did not finish in 60 s; windows: " &
                String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name & If(f.Visible, "+", "-") & HostIO.MessageBoxText(f)))
            Throw New TimeoutException(stuck)
        End If
        If err IsNot Nothing Then Throw New Exception("on the UI thread: " & err.ToString(), err)
    End Sub

    ''' <summary>A new active drawing (empty, or read from tests/data), with the palette opened behind the licence gate.</summary>
    Public Sub Start(Optional drawing As String = Nothing)
        EnsureUi()
        MsgBoxes.Clear()
        HostIO.Messages.Clear()
        dialogHandler = Nothing
        While HostIO.Answers.Count > 0
            HostIO.Answers.Take()
        End While
        Run(Sub()
                Cad.DocumentManager.Open(If(drawing Is Nothing, Nothing, IO.Path.Combine(Data, drawing)))
                SolvoZa.SolvoZa_Start.OtvoriPaletu()
            End Sub)
    End Sub

    ''' <summary>Typed answers for the next prompts.</summary>
    Public Sub Type(ParamArray lines As String())
        For Each l In lines
            HostIO.Answers.Add(l)
        Next
    End Sub

    ''' <summary>The next modal dialog is handed to this action (which must close it).</summary>
    Public Sub OnDialog(action As Action(Of Form))
        dialogHandler = action
    End Sub

    ''' <summary>Clicks a control of the palette, on the UI thread, as a user would.</summary>
    Public Sub Click(button As Func(Of SolvoZa.Control1_Nivo, Button))
        Run(Sub() button(SolvoZa.Module1_WD.mypalleteWD).PerformClick())
    End Sub

    Public ReadOnly Property Db As Database
        Get
            Return Cad.DocumentManager.MdiActiveDocument.Database
        End Get
    End Property

    ''' <summary>Model space's entities of a type (and layer, when given).</summary>
    Public Function Ents(Of T As Entity)(Optional layer As String = Nothing) As List(Of T)
        Dim l As New List(Of T)
        Using tr = Db.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In ms
                Dim e = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                If e IsNot Nothing AndAlso (layer Is Nothing OrElse e.Layer = layer) Then l.Add(e)
            Next
        End Using
        Return l
    End Function

    ''' <summary>An entity's xdata strings for one application (Nothing when it has none).</summary>
    Public Function XD(e As Entity, app As String) As String()
        Dim rb = e.GetXDataForApplication(app)
        If rb Is Nothing Then Return Nothing
        Return rb.AsArray().Skip(1).Select(Function(v) Convert.ToString(v.Value)).ToArray()
    End Function

    Public Function Listing() As List(Of String)
        Return HostIO.ListEntities(Db)
    End Function

    ''' <summary>The palette's floor list as shown ("* " marks the selected row).</summary>
    Public Function Rows() As List(Of String)
        Dim r As List(Of String) = Nothing
        Run(Sub() r = HostIO.Describe(SolvoZa.Module1_WD.mypalleteWD.ListView1))
        Return r
    End Function
End Module
