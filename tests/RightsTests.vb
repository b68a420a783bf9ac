' Login and LoadUserSetting, the 授权 form, and registration (系统注册).
Public Class RightsTests

    Private Shared Function WithRights() As Session
        Dim s As New Session
        s.AddRow("授权", "模块 客户管理", "分组名 客户", "用户 王")
        s.AddRow("授权", "模块 客户管理", "分组名 客户", "子模块 删除客户", "用户 经理", "不可用 True")
        s.AddRow("授权", "模块 客户管理", "分组名 客户", "子模块 添加客户")
        s.AddRow("授权", "模块 客户管理", "分组名 收款", "子模块 收款查询", "用户 王,李", "不可用 True")
        s.AddRow("授权", "模块 数据", "分组名 筛选", "用户 李", "不可用 True")
        Return s
    End Function

    <Fact>
    Public Sub LoginAppliesTheRightsOfTheUserAndTheGroup()
        Dim s = WithRights()
        ' These settings are changed before login so that the later asserts can show login putting
        ' them back: the 系统 tab visible, 购买设备 enabled and column 1 of 客户信息 visible again.
        RibbonTabs("系统").Visible = False
        RibbonTabs("客户管理").Groups("客户").Items("购买设备").Enabled = False
        Tables("客户信息").Cols(1).Visible = False
        ' The second word is matched as well as the user: row 1 names only 经理, yet 删除客户 turns
        ' disabled for 王, while 收款查询 is disabled through the comma list 王,李.
        s.Run("login 王 经理")
        Assert.Equal("王", User.Name)
        Dim shown = s.Run("show 客户管理")
        Assert.StartsWith("客户管理 visible=True enabled=True" & vbLf & "  客户 visible=True enabled=True" & vbLf & "    添加客户 ""添加客户"" visible=True enabled=True", shown)
        For Each item In {"删除客户 ""删除客户"" visible=True enabled=False", "购买设备 ""购买设备"" visible=True enabled=True", "收款查询 ""收款查询"" visible=True enabled=False"}
            Assert.Contains(item, shown)
        Next
        Assert.Equal("数据 visible=True enabled=True" & vbLf & "系统 visible=True enabled=True", s.Run("show 数据").Split(vbLf)(0) & vbLf & s.Run("show 系统").Split(vbLf)(0))
        Assert.True(Tables("客户信息").Cols(1).Visible)
        ' Logging in as 李 picks up the 筛选 row, which leaves the 数据 tab itself disabled, as the
        ' first line of its display shows.
        s.Run("login 李 经理")
        Assert.Equal("数据 visible=True enabled=False", s.Run("show 数据").Split(vbLf)(0))
    End Sub

    ''' <summary>A tree of the open 授权 form, a node a line, with its check box, as the host shows it.</summary>
    Private Shared Function Nodes(ByVal s As Session, ByVal tree As String) As String()
        ' Finds the line "TREE =" and returns the lines after it, trimmed, stopping at the first
        ' one not indented by four spaces.
        Return s.Rows("授权").SkipWhile(Function(l) l.Trim() <> tree & " =").Skip(1).TakeWhile(Function(l) l.StartsWith("    ")).Select(Function(l) l.Trim()).ToArray()
    End Function

    <Fact>
    Public Sub RightsFormGrantsUsersAndRenamesGroups()
        Dim s = WithRights()
        s.Run("login 王 经理", "login 李 经理", "Click_cc943615", "AfterLoad_4f819148 授权", "AfterSelectNode_e9c07863 授权 TreeView1 收款查询")
        ' TreeView1 lists each group once, followed by its submodules in row order, so 客户 appears
        ' once although three rows carry it.
        Assert.Equal({"[ ] 客户", "[ ] 删除客户", "[ ] 添加客户", "[ ] 收款", "[ ] 收款查询", "[ ] 筛选"}, Nodes(s, "TreeView1"))
        Assert.Equal({"[x] 王", "[x] 王", "[x] 李", "[x] 李"}, Nodes(s, "TreeView2"))
        ' With 删除客户 selected, checking 李 writes that name into row 1's 用户 and replaces 经理;
        ' checking it a second time leaves the cell null.
        s.Run("AfterSelectNode_e9c07863 授权 TreeView1 删除客户", "AfterCheckNode_8881b161 授权 TreeView2 李")
        Assert.Equal("李", DataTables("授权").DataRows(1)("用户"))
        s.Run("AfterCheckNode_8881b161 授权 TreeView2 李")
        Assert.True(DataTables("授权").DataRows(1).IsNull("用户"))
        ' Trace: 收款 becomes 财务 and 删除客户 becomes 删除; renaming 添加客户 to 删除 is refused as an existing
        ' submodule, renaming 财务 to 客户 is refused as an existing module, and 筛选 with no new text
        ' changes nothing and prints no message.
        s.Run("AfterEditNode_e9c07863 授权 TreeView1 收款 财务", "AfterEditNode_e9c07863 授权 TreeView1 删除客户 删除", "AfterEditNode_e9c07863 授权 TreeView1 添加客户 删除",
              "AfterEditNode_e9c07863 授权 TreeView1 财务 客户", "AfterEditNode_e9c07863 授权 TreeView1 筛选")
        Assert.Equal({"此子模块已经存在!", "此模块已经存在!"}, s.Messages)
        Assert.Equal({"[ ] 客户", "[ ] 删除", "[ ] 添加客户", "[ ] 财务", "[ ] 收款查询", "[ ] 筛选"}, Nodes(s, "TreeView1"))
        Assert.Equal({"客户|", "客户|删除", "客户|添加客户", "财务|收款查询", "筛选|"}, DataTables("授权").DataRows.Select(Function(r) r("分组名") & "|" & r("子模块")))
        ' Leaving the tree marks the selected node with ←, and entering it removes the mark again.
        s.Run("Leave_e9c07863 授权 TreeView1")
        Assert.Contains("[ ] 删除←", Nodes(s, "TreeView1"))
        s.Run("Enter_e9c07863 授权 TreeView1", "NodeMouseDoubleClick_e9c07863 授权 TreeView2 王")
        Assert.Contains("[ ] 删除", Nodes(s, "TreeView1"))
        Assert.True(Forms("授权").Controls("TreeView2").Focused)
        Assert.Equal("closed 授权" & vbLf, s.Run("Click_c69539f9 授权"))
        ' This edit comes after the form is closed, and the reload below still shows 筛选, so it
        ' never reaches the saved rows.
        s.Run("AfterEditNode_e9c07863 授权 TreeView1 筛选 查询")
        Assert.Equal("closed 授权" & vbLf & "Syscmd.Project.Users()" & vbLf & "closed 授权" & vbLf, s.Run("Click_94c82da4 授权", "Click_3d8b51b6 授权"))
        ' A new session on the same folder reloads the saved data, which proves the accepted
        ' renames were written.
        s = New Session(s.Folder)
        Assert.Equal({"客户|", "客户|删除", "客户|添加客户", "财务|收款查询", "筛选|"}, DataTables("授权").DataRows.Select(Function(r) r("分组名") & "|" & r("子模块")))
    End Sub

    <Fact>
    Public Sub RegistrationCodeIsKeptForThisMachine()
        Dim s As New Session
        s.Run("Click_4e23418a", "AfterLoad_6773ebf7 系统注册")
        ' On load TextBox1 holds this machine's id and TextBox2 is empty; after ABC-123 is saved,
        ' a fresh session shows it again.
        Assert.Equal({"TextBox1 = " & ComputerId, "TextBox2 ="}, s.Rows("系统注册").Select(Function(l) l.Trim()))
        s.Run("value 系统注册 TextBox2 ABC-123", "Click_7b13c624 系统注册")
        s = New Session(s.Folder)
        s.Run("AfterLoad_6773ebf7 系统注册")
        Assert.Equal("TextBox2 = ABC-123", s.Rows("系统注册")(1).Trim())
    End Sub

End Class
