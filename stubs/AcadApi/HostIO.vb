' Stand-in for the CAD host program's own side (no part of the host's API): typed input for the editor's
' prompts, messages, modal dialogs, palette and dialog controls driven by typed commands, the listing of a
' drawing, and loading a plug-in with its commands. The host program (stubs/Host) and the tests use it.
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace StandIn
    Public NotInheritable Class HostIO
        ''' <summary>Typed answers for prompts and jigs, in order.</summary>
        Public Shared ReadOnly Answers As New BlockingCollection(Of String)
        ''' <summary>True: a prompt waits for the next typed line. False (tests): no queued answer means Esc.</summary>
        Public Shared Interactive As Boolean
        ''' <summary>Prompts, answers and messages are printed on standard output.</summary>
        Public Shared Echo As Boolean = True
        ''' <summary>What each jig frame or point monitor draws is printed too.</summary>
        Public Shared EchoPreview As Boolean
        Public Shared ReadOnly Messages As New List(Of String)
        Public Shared PickDistance As Double = 3
        Public Shared MainWindowHandle As IntPtr
        ''' <summary>Raised when a modal dialog has been shown (tests answer it here).</summary>
        Public Shared Event DialogShown(form As Form)
        Private Shared ReadOnly commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly instances As New Dictionary(Of Type, Object)

        Private Sub New()
        End Sub

        Private Shared Sub Out(text As String)
            If Echo Then Console.WriteLine(text) : Console.Out.Flush()
        End Sub
        Friend Shared Sub Prompt(text As String)
            Out(text)
        End Sub
        Friend Shared Function ReadAnswer() As String
            Dim line As String = Nothing
            If Interactive Then
                If Not Answers.TryTake(line, -1) Then Return Nothing
            ElseIf Not Answers.TryTake(line) Then
                line = Nothing
            End If
            Out("> " & If(line, "esc"))
            Return line
        End Function
        Public Shared Sub Message(text As String)
            Messages.Add(text)
            Out(text.Trim(ChrW(10), ChrW(13)))
        End Sub
        Friend Shared Sub Preview(drawn As List(Of String))
            If EchoPreview Then drawn.ForEach(Sub(d) Out("  ~ " & d))
        End Sub

        Friend Shared Function ByHandle(db As Database, text As String) As Entity
            Dim h As Long
            If Not Long.TryParse(text.TrimStart("#"c), NumberStyles.HexNumber, CultureInfo.InvariantCulture, h) Then Return Nothing
            Dim id As ObjectId
            If Not db.TryGetObjectId(New Handle(h), id) OrElse id.IsErased Then Return Nothing
            Return TryCast(id.Obj, Entity)
        End Function

        Friend Shared Function ShowModal(form As Form) As DialogResult
            ' Raised from the dialog's own loop once it shows (Shown comes only the first time).
            Dim raise As MethodInvoker = Nothing
            raise = Sub()
                        If Not (form.Visible AndAlso form.Modal) Then form.BeginInvoke(raise) : Return
                        form.Enabled = True
                        RaiseEvent DialogShown(form)
                    End Sub
            If form.Visible Then form.Hide()
            ' A dialog made new for this call has no window yet to queue the call on.
            Dim h As IntPtr = form.Handle
            form.BeginInvoke(raise)
            Dim r = form.ShowDialog()
            ' A dialog that ends by hiding itself leaves the other windows disabled under Mono.
            For Each f As Form In Application.OpenForms
                f.Enabled = True
            Next
            Return r
        End Function

        ''' <summary>The text of an open message box (Nothing for any other window).</summary>
        Public Shared Function MessageBoxText(f As Form) As String
            Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            Return If(fi Is Nothing, Nothing, CStr(fi.GetValue(f)))
        End Function

        ''' <summary>The open windows, the newest first.</summary>
        Private Shared Function Windows() As List(Of Form)
            Dim l As New List(Of Form)
            For Each f As Form In Application.OpenForms
                If f.Visible Then l.Insert(0, f)
            Next
            Return l
        End Function
        ''' <summary>A control by name (or, failing that, by its text) in the open windows.</summary>
        Public Shared Function FindControl(name As String) As Control
            For Each f In Windows()
                Dim c = f.Controls.Find(name, True)
                If c.Length > 0 Then Return c(0)
            Next
            For Each f In Windows()
                Dim c = All(f).FirstOrDefault(Function(x) x.Text.Replace("&", "") = name AndAlso TypeOf x Is ButtonBase)
                If c IsNot Nothing Then Return c
            Next
            Return Nothing
        End Function
        Private Shared Function All(c As Control) As IEnumerable(Of Control)
            Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(All(x)))
        End Function

        ''' <summary>"click NAME", "set NAME VALUE" (ListView: row index; DataGridView: "row,col VALUE")
        ''' and "show NAME" act on the palette or an open dialog, as a mouse and keyboard would.</summary>
        Public Shared Function TryControlCommand(line As String) As Boolean
            Dim parts = line.Trim().Split({" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < 2 Then Return False
            Dim verb = parts(0).ToLowerInvariant()
            If verb <> "click" AndAlso verb <> "set" AndAlso verb <> "show" Then Return False
            Dim c = FindControl(parts(1))
            If c Is Nothing Then Message("Nema kontrole " & parts(1) & ".") : Return True
            Dim value = If(parts.Length > 2, parts(2), "")
            Select Case verb
                Case "click"
                    If TypeOf c Is ButtonBase AndAlso Not c.Enabled Then Message(c.Name & " je isključen.") : Return True
                    If TypeOf c Is Button Then
                        CType(c, Button).PerformClick()
                    ElseIf TypeOf c Is RadioButton Then
                        CType(c, RadioButton).Checked = True
                    ElseIf TypeOf c Is CheckBox Then
                        CType(c, CheckBox).Checked = Not CType(c, CheckBox).Checked
                    End If
                Case "set"
                    SetValue(c, value)
                Case "show"
                    For Each l In Describe(c)
                        Out(l)
                    Next
            End Select
            Return True
        End Function

        Private Shared Sub SetValue(c As Control, value As String)
            If TypeOf c Is NumericUpDown Then
                CType(c, NumericUpDown).Value = Decimal.Parse(value.Replace(",", "."), CultureInfo.InvariantCulture)
            ElseIf TypeOf c Is CheckBox Then
                CType(c, CheckBox).Checked = value = "1" OrElse value.Equals("true", StringComparison.OrdinalIgnoreCase)
            ElseIf TypeOf c Is RadioButton Then
                CType(c, RadioButton).Checked = value = "1" OrElse value.Equals("true", StringComparison.OrdinalIgnoreCase)
            ElseIf TypeOf c Is ListView Then
                Dim lv = CType(c, ListView)
                For Each it As ListViewItem In lv.Items
                    it.Selected = it.Index = CInt(value)
                Next
            ElseIf TypeOf c Is DataGridView Then
                Dim g = CType(c, DataGridView), p = value.Split({" "c}, 2)
                Dim rc = p(0).Split(","c)
                Dim cell = g.Rows(CInt(rc(0))).Cells(CInt(rc(1)))
                cell.Value = If(TypeOf cell Is DataGridViewCheckBoxCell, CObj(p(1) = "1" OrElse p(1).ToLowerInvariant() = "true"), p(1))
            ElseIf TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList Then
                CType(c, ComboBox).SelectedItem = CType(c, ComboBox).Items.Cast(Of Object)().FirstOrDefault(Function(o) o.ToString() = value)
            Else
                c.Text = value
            End If
        End Sub

        Public Shared Function Describe(c As Control) As List(Of String)
            Dim l As New List(Of String)
            If TypeOf c Is ListView Then
                For Each it As ListViewItem In CType(c, ListView).Items
                    l.Add(If(it.Selected, "* ", "  ") & String.Join(" | ", it.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text)))
                Next
            ElseIf TypeOf c Is DataGridView Then
                For Each r As DataGridViewRow In CType(c, DataGridView).Rows
                    If Not r.IsNewRow Then l.Add(String.Join(" | ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(x) Convert.ToString(x.Value))))
                Next
            ElseIf TypeOf c Is NumericUpDown Then
                l.Add(CType(c, NumericUpDown).Value.ToString(CultureInfo.InvariantCulture))
            ElseIf TypeOf c Is CheckBox Then
                l.Add(CType(c, CheckBox).Checked.ToString())
            ElseIf TypeOf c Is RadioButton Then
                l.Add(CType(c, RadioButton).Checked.ToString())
            Else
                l.Add(c.Text)
            End If
            Return l
        End Function

        ''' <summary>One line per entity of model space: handle, type, layer, colour, geometry, xdata.</summary>
        Public Shared Function ListEntities(db As Database) As List(Of String)
            Dim l As New List(Of String)
            For Each id In db.ModelSpaceRecord.Entities
                If Not id.IsErased Then l.Add(Dxf.Describe(CType(id.Obj, Entity)))
            Next
            Return l
        End Function

        ''' <summary>Loads a plug-in as the host does: its IExtensionApplication.Initialize, then its commands.</summary>
        Public Shared Sub LoadPlugin(asm As Assembly)
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each t In types
                If GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso Not t.IsInterface Then
                    CType(Activator.CreateInstance(t), IExtensionApplication).Initialize()
                End If
                For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static)
                    For Each a In m.GetCustomAttributes(GetType(CommandMethodAttribute), False).Cast(Of CommandMethodAttribute)()
                        commands(a.GlobalName) = m
                    Next
                Next
            Next
        End Sub

        ''' <summary>Runs a registered command; False when there is none of that name.</summary>
        Public Shared Function RunCommand(name As String) As Boolean
            Dim m As MethodInfo = Nothing
            If Not commands.TryGetValue(name, m) Then Return False
            Dim target As Object = Nothing
            If Not m.IsStatic AndAlso Not instances.TryGetValue(m.DeclaringType, target) Then
                target = Activator.CreateInstance(m.DeclaringType)
                instances(m.DeclaringType) = target
            End If
            m.Invoke(target, Nothing)
            Return True
        End Function
    End Class
End Namespace
