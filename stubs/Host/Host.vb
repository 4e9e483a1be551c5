' Stand-in for the CAD host program (no part of SolvoZa): it loads a plug-in (its Initialize, then its
' commands), opens the drawing given on its command line (DXF) or an empty one, and runs what is typed on
' standard input, one line at a time:
'   a plug-in command (e.g. SOLVOZA)        list                 (the drawing's entities)
'   savedxf FILE                            open FILE | new      (another drawing, made active)
'   switch N                                (make the N-th open drawing active)
'   click NAME | set NAME VALUE | show NAME (a control of the palette or of an open dialog)
'   call TYPE.METHOD                        (a public Shared method of the plug-in: tries start
'                                            behind the licence gate, as tests do)
'   quit
' Prompts of a running command take the next lines (see StandIn.HostIO and the README).

Imports System.Windows.Forms
Imports Cad = Autodesk.AutoCAD.ApplicationServices.Application
Imports StandIn

Public Module Host
    Private ReadOnly reported As New HashSet(Of Form)
    Private ReadOnly shown As New HashSet(Of Form)
    Private plugin As Reflection.Assembly
    Private pending As Boolean

    <STAThread>
    Public Sub Main(args As String())
        If args.Length < 1 Then
            Console.WriteLine("Host PLUGIN.dll [DRAWING.dxf]")
            Environment.Exit(2)
        End If
        Dim main As New Form With {.Text = "CAD host (stand-in)", .Size = New Drawing.Size(400, 120)}
        HostIO.MainWindowHandle = main.Handle
        HostIO.Interactive = True
        Cad.DocumentManager.Open(If(args.Length > 1, IO.Path.GetFullPath(args(1)), Nothing))
        plugin = Reflection.Assembly.LoadFrom(IO.Path.GetFullPath(args(0)))
        HostIO.LoadPlugin(plugin)
        Dim reader As New Threading.Thread(Sub()
                                     Dim line = Console.ReadLine()
                                     While line IsNot Nothing
                                         HostIO.Answers.Add(line)
                                         line = Console.ReadLine()
                                     End While
                                     HostIO.Answers.CompleteAdding()
                                 End Sub) With {.IsBackground = True}
        reader.Start()
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        ' The tick also runs inside a modal dialog's loop, so typed lines reach an open dialog.
        AddHandler timer.Tick, Sub()
                                   WatchForms()
                                   Dim line As String = Nothing
                                   If pending Then Return
                                   If HostIO.Answers.TryTake(line) Then
                                       ' Run after the tick: Mono fires no tick while one is running,
                                       ' and a command's dialogs need the next lines.
                                       pending = True
                                       main.BeginInvoke(New Action(Sub()
                                                                       pending = False
                                                                       Run(line)
                                                                   End Sub))
                                   ElseIf HostIO.Answers.IsCompleted Then
                                       Quit()
                                   End If
                               End Sub
        timer.Start()
        main.Show()
        Console.WriteLine("Command:")
        Application.Run(main)
    End Sub

    ''' <summary>Notes every form on screen (Quit disposes them) and prints a message box's text once.</summary>
    Private Sub WatchForms()
        For Each f As Form In Application.OpenForms
            shown.Add(f)
            Dim text = HostIO.MessageBoxText(f)
            If text IsNot Nothing AndAlso reported.Add(f) Then Console.WriteLine("[" & f.Text & "] " & text & "   (click OK)")
        Next
    End Sub

    ''' <summary>Ends the host. The forms shown are disposed first: Mono would finalize them at exit, after GDI+ has shut down.</summary>
    Private Sub Quit()
        For Each f In shown
            f.Dispose()
        Next
        Environment.Exit(0)
    End Sub

    Private Sub Run(line As String)
        Dim words = line.Trim().Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
        If words.Length = 0 Then Return
        Console.WriteLine("Command: " & line.Trim())
        Dim arg = If(words.Length > 1, words(1), "")
        Dim docs = Cad.DocumentManager
        Try
            Select Case words(0).ToLowerInvariant()
                Case "quit", "exit"
                    Quit()
                Case "list"
                    HostIO.ListEntities(docs.MdiActiveDocument.Database).ForEach(AddressOf Console.WriteLine)
                Case "savedxf"
                    docs.MdiActiveDocument.Database.DxfOut(IO.Path.GetFullPath(arg), 16, False)
                    Console.WriteLine("Saved " & arg)
                Case "open"
                    docs.Open(IO.Path.GetFullPath(arg))
                Case "new"
                    docs.Open(Nothing)
                Case "call"
                    Dim dot = arg.LastIndexOf("."c)
                    plugin.GetType(arg.Substring(0, dot), True).GetMethod(arg.Substring(dot + 1)).Invoke(Nothing, Nothing)
                Case "switch"
                    docs.MdiActiveDocument = docs.Cast(Of Autodesk.AutoCAD.ApplicationServices.Document)().ElementAt(CInt(arg) - 1)
                    Console.WriteLine("Active: " & docs.MdiActiveDocument.Name)
                Case Else
                    If HostIO.TryControlCommand(line) Then Return
                    If Not HostIO.RunCommand(words(0)) Then Console.WriteLine("Unknown command """ & words(0).ToUpperInvariant() & """.")
            End Select
        Catch ex As Exception
            Dim e = ex
            While e.InnerException IsNot Nothing
                e = e.InnerException
            End While
            Console.WriteLine("Exception: " & e.GetType().Name & ": " & e.Message & vbLf & e.StackTrace)
        End Try
    End Sub
End Module
