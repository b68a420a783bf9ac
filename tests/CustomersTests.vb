' The project opens from the data file that 004's handler names; customers are added.
Public Class CustomersTests

    <Fact>
    Public Sub ProjectOpensTheDataFileThatTheConnectionStringNames()
        Dim s As New Session
        ' Expects the nine tables in exactly this order, the last being a second table over the
        ' data of 合同信息.
        Assert.Equal({"客户信息", "合同信息", "已售设备", "维修单管理", "维修设备管理", "已售配件", "收款管理", "授权", "购买设备_Table2"}, Tables.Select(Function(t) t.Name))
        Assert.Same(DataTables("合同信息"), Tables("购买设备_Table2").DataTable)
        Assert.Equal("table 收款管理: 合同编号 | 维修单号 | 客户编号 | 收款类型 | 收款人 | 收款日期 | 总金额 | 已收款 | 未收款 | 本次收款 | 收款次数 | 是否结账" & vbLf, s.Run("show 收款管理"))
        Assert.Equal("客户信息", MainTable.Name)
        s.Run("Click_b8a78cfd", "value 添加客户 TextBox1 C009", "Click_a343672b 添加客户")
        ' The data file in the session folder is read as plain text, so the saved customer is
        ' expected there as a tagged element.
        Assert.Contains("<客户编号>C009</客户编号>", IO.File.ReadAllText(IO.Path.Combine(s.Folder, "设备管理.mdb")))
    End Sub

    <Fact>
    Public Sub CustomersAreAddedCheckedAndKept()
        Dim s As New Session
        s.Run("Click_b8a78cfd", "set 客户信息 客户类型 企业", "value 添加客户 TextBox1 C001", "Click_a343672b 添加客户")
        ' The lower-case c001 must still count as a duplicate of C001. The check is expected to
        ' give the exists message and empty TextBox1, while ComboBox1 lists the type saved before.
        s.Run("Click_b8a78cfd", "Enter_1a4524f7 添加客户 ComboBox1", "value 添加客户 TextBox1 c001", "ValueChanged_2ec9da85 添加客户 TextBox1")
        Assert.Contains("ComboBox1 =  [企业]", s.Run("show 添加客户"))
        Assert.Equal({"客户编号已经存在请重新输入!!"}, s.Messages)
        Assert.Contains("TextBox1 = " & vbLf, s.Run("show 添加客户"))
        s.Run("Click_a343672b 添加客户")
        Assert.Equal("客户编号不能为空!", s.Messages.Last())
        s.Run("value 添加客户 TextBox1 C002", "Click_a343672b 添加客户", "Click_b8a78cfd", "Click_e7b1feba 添加客户")
        ' The '>' marks the current row, here the last one saved; a new session on the same folder
        ' keeps both rows and moves the mark to the first.
        Assert.Equal({"  C001 | 企业", "> C002 | "}, s.Rows("客户信息"))
        s = New Session(s.Folder)
        Assert.Equal({"> C001 | 企业", "  C002 | "}, s.Rows("客户信息"))
    End Sub

End Class
