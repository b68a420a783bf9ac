' The start, in place of the host program: loads the four parts, opens the project in the working
' folder, shows the main window and runs the commands of standard input, one a line, on the
' window's thread (shared/host.md, README.md).
Public Module Host
    ''' <summary>
    ''' The main form. Start replaces it, and the reader thread marshals each command through
    ''' whichever form this field holds when the line arrives.
    ''' </summary>
    Public Window As Form

    Public Sub Main()
        Start()
        ' ReadLine blocks, so input is read on its own thread while Application.Run pumps
        ' messages. Invoke waits for each command, so commands run one at a time in input order.
        ' IsBackground lets the process end while a read is still pending.
        Dim reader As New Threading.Thread(
            Sub()
                Dim line = Console.ReadLine()
                Do While line IsNot Nothing
                    Window.Invoke(Sub() RunShown(line))
                    line = Console.ReadLine()
                Loop
                ' End of input, when ReadLine gives Nothing, ends the message loop, so Main goes
                ' on to save the project.
                Window.Invoke(Sub() Application.Exit())
            End Sub) With {.IsBackground = True}
        reader.Start()
        Application.Run(Window)
        CloseProject()
        ' What the parts' modules hold (003's tray icon) goes while the window system is there:
        ' Mono would otherwise finalize it after, and crash.
        For Each field In Functions.Modules.SelectMany(Function(m) m.GetFields())
            ' GetFields without binding flags yields public fields only. A value that is not
            ' IDisposable gives Nothing from TryCast and is skipped.
            TryCast(field.GetValue(Nothing), IDisposable)?.Dispose()
        Next
    End Sub

    ''' <summary>Closes the project, as the host program does: every data table's unsaved changes go into the data file.</summary>
    Public Sub CloseProject()
        For Each table In DataTables
            table.Save()
        Next
    End Sub

    ''' <summary>Opens the project in the working folder, as the host program does.</summary>
    Public Sub Start()
        ' The trailing separator lets callers append a file name directly, as with Project.xml
        ' below and Project.config.
        ProjectPath = Environment.CurrentDirectory & IO.Path.DirectorySeparatorChar
        ' The list order is the search order of Functions.Find: the first part with a public
        ' method of a given name wins. Clearing first keeps a repeated Start from searching stale
        ' modules.
        Functions.Modules.Clear()
        For Each part In {"Part001", "Part002", "My003", "Part004"}
            Functions.Modules.Add(Reflection.Assembly.Load(part).GetType("UserCode"))
        Next
        Tables = New NamedList(Of Table)
        DataTables = New NamedList(Of Foxtable.DataTable)
        Forms = New WinForm.FormCollection
        Users = New List(Of UserInfo)
        User = Nothing
        Dim project = XDocument.Load(ProjectPath & "Project.xml").Root
        For Each source In project.<DataSource>
            Dim e As New BeforeConnectOuterDataSourceEventArgs With {.Name = source.@Name, .ProjectPath = ProjectPath}
            ' The project's handler fills in the connection string. A project with no such handler
            ' leaves Find with Nothing, and Invoke then fails.
            Functions.Find("BeforeConnectOuterDataSource").Invoke(Nothing, {e})
            Dim file = Jet.FileOf(e.ConnectionString)
            For Each t As System.Data.DataTable In Jet.Open(file).Tables
                DataTables.Add(New Foxtable.DataTable(t, file))
                Tables.Add(New Table(t.TableName, DataTables(t.TableName)))
            Next
        Next
        ' A form table is one more view over the data table its Table attribute names. That table
        ' must come from a data source above; otherwise the lookup gives Nothing and the Table
        ' constructor fails.
        For Each formTable In project.<FormTable>
            Tables.Add(New Table(formTable.@Name, DataTables(formTable.@Table)))
        Next
        RibbonTabs = New NamedList(Of RibbonMenu.Tab)
        For Each ribbonTab In project.<Ribbon>.<Tab>
            RibbonTabs.Add(RibbonMenu.RibbonItem.Read(ribbonTab))
        Next
        If Window IsNot Nothing Then Window.Dispose()
        Grid = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Window = New Form With {.Text = project.@Name, .Width = 800, .Height = 600}
        Window.Controls.Add(Grid)
        ' Setting MainTable also sets CurrentTable and binds the grid. A project without this
        ' table gives Nothing here, and the setter throws.
        MainTable = Tables("客户信息")
        Window.Show()
    End Sub

    Private Sub RunShown(ByVal line As String)
        ' A failure prints one line and leaves the reader running. GetBaseException unwraps the
        ' exception that reflection wraps around a handler's own, so the handler's message shows.
        Try
            Run(line)
        Catch ex As Exception
            Console.WriteLine("error: " & ex.GetBaseException().Message)
        End Try
    End Sub

    ''' <summary>Does what one command line says, as a user would with the mouse.</summary>
    Public Sub Run(ByVal line As String)
        ' Words split on single spaces, so two spaces in a row make an empty word. rest(k) joins
        ' the words from k on: in "set T Name a b", rest(3) is "a b".
        Dim w() As String = line.Split(" "c)
        Dim rest = Function(k As Integer) String.Join(" ", w.Skip(k))
        Select Case w(0)
            Case "login"
                ' A known user keeps the group it was created with; w(2) counts only for a new
                ' user.
                User = Users.Find(Function(u) u.Name = w(1))
                If User Is Nothing Then
                    User = New UserInfo With {.Name = w(1), .Group = w(2), .Type = UserTypeEnum.User}
                    Users.Add(User)
                End If
                Functions.Execute("LoadUserSetting")
            Case "table"
                MainTable = Tables(w(1))
            Case "add"
                Tables(w(1)).AddNew()
            Case "row"
                CurrentTable = Tables(w(1))
                ' Position indexes the visible rows. Current later lowers a too-large value to the
                ' last row, so "row T 9" on three rows lands on index 2.
                CurrentTable.Position = CInt(w(2))
            Case "col"
                CurrentTable = Tables(w(1))
                CurrentTable.ColSel = CurrentTable.Cols.FindIndex(Function(c) c.Name = w(2))
            Case "set"
                ' An empty rest writes null, since the row's setter turns "" into DBNull. With no
                ' visible rows, Current is Nothing and this throws.
                Tables(w(1)).Current(w(2)) = rest(3)
            Case "check"
                Tables(w(1)).Check(CInt(w(2)))
            Case "value"
                Forms(w(1)).Controls(w(2)).Value = If(w.Length > 3, rest(3), Nothing)
            Case "show"
                Show(w(1))
            Case Else
                ' Any other first word is a handler name. The text from the fifth word on becomes
                ' NewText: in "h f c n new name", NewText is "new name".
                Raise(w, rest(4))
        End Select
    End Sub

    ''' <summary>Fires the event that the handler's name tells, then calls the handler with its args.</summary>
    Private Sub Raise(ByVal w() As String, ByVal text As String)
        Dim handler = Functions.Find(w(0))
        If handler Is Nothing Then Throw New ArgumentException("no such command or handler: " & w(0))
        If handler.GetParameters().Length = 0 Then
            handler.Invoke(Nothing, Nothing)
            Return
        End If
        ' The args object is built from the handler's first parameter type and then filled by late
        ' binding, since that type is known only at run time.
        Dim args As Object = Activator.CreateInstance(handler.GetParameters()(0).ParameterType)
        If TypeOf args Is RibbonMenuButtonEventArgs Then
            args.MenuButton = FindItem(w(1), RibbonTabs)
        ElseIf w.Length > 1 Then
            Dim form = Forms(w(1))
            Dim control As Object = If(w.Length > 2, form.Controls(w(2)), Nothing)
            Dim tree = TryCast(control, WinForm.TreeView)
            Dim node = If(tree IsNot Nothing AndAlso w.Length > 3, tree.AllNodes.Find(Function(n) n.Name = w(3)), Nothing)
            ' The part of the name before the first underscore picks the step a user would take
            ' first. For example, "AfterSelectNode_X f Tree1 n1" selects node n1 before the
            ' handler runs.
            Select Case w(0).Split("_"c)(0)
                Case "AfterLoad"
                    If Not form.Opened Then form.Open()
                Case "Enter"
                    control.Select()
                Case "Leave"
                    form.FocusedControl = Nothing
                Case "AfterSelectNode"
                    tree.SelectedNode = node
                Case "AfterCheckNode"
                    tree.Select()
                    node.Checked = Not node.Checked
            End Select
            Dim values As New Dictionary(Of String, Object) From {{"Form", form}, {"Sender", control}, {"Node", node}, {"NewText", text}}
            For Each field In args.GetType().GetFields()
                If values.ContainsKey(field.Name) Then field.SetValue(args, values(field.Name))
            Next
        End If
        handler.Invoke(Nothing, {args})
        If TypeOf args Is TreeNodeEditEventArgs AndAlso Not args.Cancel Then args.Node.Text = text
    End Sub

    ''' <summary>
    ''' Searches depth-first in item order. The first item with the name wins, and Nothing means no
    ''' item matched at any depth.
    ''' </summary>
    Private Function FindItem(ByVal name As String, ByVal items As IEnumerable(Of RibbonMenu.RibbonItem)) As RibbonMenu.RibbonItem
        For Each item In items
            Dim found = If(item.Name = name, item, FindItem(name, item.Items))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Prints a table's visible rows, a form's controls (an open form before a table), or a ribbon item with the items in it.</summary>
    Private Sub Show(ByVal name As String)
        Dim table = Tables(name)
        ' A table is shown unless a form of the same name is open.
        If table IsNot Nothing AndAlso Not (Forms.ContainsKey(name) AndAlso Forms(name).Opened) Then
            Console.WriteLine("table " & name & ": " & String.Join(" | ", table.Cols.Select(Function(c) c.Name)))
            Dim current = table.Current
            For i = 0 To table.Rows.Count(True) - 1
                Dim row = table.Rows(i, True)
                ' "=" marks a group row and ">" the current row. Rows are matched by Source
                ' because each Row object is new.
                Dim mark = If(row.IsGroup, "=", If(current IsNot Nothing AndAlso row.Source Is current.Source, ">", " "))
                Console.WriteLine(mark & " " & String.Join(" | ", table.Cols.Select(Function(c) c.Text(row(c.Name)))))
            Next
        ElseIf Forms.ContainsKey(name) Then
            Console.WriteLine("form " & name & If(Forms(name).Opened, " (open)", " (closed)"))
            For Each control In Forms(name).AllControls.Values
                Dim list = If(TypeOf control Is WinForm.ComboBox, " [" & CObj(control).ComboList & "]", "")
                Console.WriteLine("  " & control.Name & " = " & CStr(control.Value) & list)
                If TypeOf control Is WinForm.TreeView Then
                    For Each node In CType(control, WinForm.TreeView).AllNodes
                        Console.WriteLine(New String(" "c, 4 + 2 * node.Level) & If(node.Checked, "[x] ", "[ ] ") & node.Text)
                    Next
                End If
            Next
        Else
            ' A name that is no table, form or ribbon item reaches ShowItem as Nothing, which
            ' throws and prints as an error line.
            ShowItem(FindItem(name, RibbonTabs), "")
        End If
    End Sub

    Private Sub ShowItem(ByVal item As RibbonMenu.RibbonItem, ByVal indent As String)
        Dim button = TryCast(item, RibbonMenu.Button)
        Console.WriteLine(indent & item.Name & If(button Is Nothing, "", " """ & button.Text & """") & " visible=" & item.Visible & " enabled=" & item.Enabled)
        For Each child In item.Items
            ShowItem(child, indent & "  ")
        Next
    End Sub
End Module
