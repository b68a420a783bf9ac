' Contracts, sold devices and sales payments (form 购买设备 and the forms it opens).
Public Class SalesTests

    <Fact>
    Public Sub PurchaseFormOpensFromCustomersAndShowsTheCurrentCustomersContracts()
        Dim s As New Session
        s.AddCustomers("C1", "C2")
        s.AddContract(0, "H1", 1000)
        s.AddContract(1, "H2", 500)
        s.Run("table 合同信息")
        ' With 合同信息 as the current table the click prints nothing; the form opens only once 客户信息
        ' is current.
        Assert.Equal("", s.Run("Click_f7743a62"))
        s.Run("table 客户信息", "row 客户信息 1")
        Assert.Equal("opened 购买设备" & vbLf, s.Run("Click_f7743a62", "AfterLoad_093867d0 购买设备"))
        ' Row 1 is C2, so only H2 shows, with total 500, paid 0 and remaining 500; the leading >
        ' marks the current row.
        Assert.Equal({"> H2 | C2 |  | 500 | 0 | 500"}, s.Rows("购买设备_Table2"))
        ' With no current customer row, the contract grid is empty.
        s.Run("row 客户信息 -1", "AfterLoad_093867d0 购买设备")
        Assert.Empty(s.Rows("购买设备_Table2"))
        Assert.Equal("closed 购买设备" & vbLf, s.Run("Click_00ce994d 购买设备"))
    End Sub

    <Fact>
    Public Sub ContractsAreCheckedSavedUndoneAndDeleted()
        Dim s As New Session
        s.AddCustomers("C1")
        ' Each save reports one empty field: the first click reports 合同编号, the second (after H1 is
        ' set) reports 总金额, and once 1000 is set the form closes.
        s.Run("Click_3bea2163 购买设备", "Click_d00756ff 添加合同", "set 合同信息 合同编号 H1", "Click_d00756ff 添加合同")
        Assert.Equal({"合同编号不能为空!", "总金额不能为空!"}, s.Messages)
        Assert.Contains("closed 添加合同", s.Run("set 合同信息 总金额 1000", "Click_d00756ff 添加合同"))
        ' Typing C1 into TextBox2 here is reported as existing, and the reload holds only H1, so
        ' H9 is never saved.
        s.Run("Click_3bea2163 购买设备", "set 合同信息 合同编号 H9", "Click_733b6e07 添加合同")
        s.Run("value 添加合同 TextBox2 C1", "ValueChanged_41c43dba 添加合同 TextBox2")
        Assert.Equal("客户编号已经存在请重新输入!!", s.Messages.Last())
        s = New Session(s.Folder)
        Assert.Equal({"> H1 | C1 |  | 1000 | 0 | 1000"}, s.Rows("合同信息"))
        ' The first delete prompt is answered No and keeps the row; the second is answered Yes and
        ' removes it, so both prompts are recorded.
        s.Answer(DialogResult.No, DialogResult.Yes)
        s.Run("AfterLoad_093867d0 购买设备", "check 购买设备_Table2 0", "Click_fce40f82 购买设备")
        Assert.Single(s.Rows("合同信息"))
        s.Run("Click_fce40f82 购买设备")
        Assert.Equal({"确定删除选中合同吗?", "确定删除选中合同吗?"}, s.Messages)
        Assert.Empty(s.Rows("合同信息"))
    End Sub

    <Fact>
    Public Sub DevicesAreAddedUnderTheCurrentContract()
        Dim s As New Session
        s.AddCustomers("C1")
        s.Run("AfterLoad_093867d0 购买设备", "Click_57add307 购买设备")
        Assert.Equal({"确保合同信息选中个数为一个!!"}, s.Messages)
        s.AddContract(0, "H1", 1000)
        ' Each click in the loop reports the next empty field before it is filled, which gives the
        ' four messages in order; the final click closes the form.
        s.Run("AfterLoad_093867d0 购买设备", "Click_57add307 购买设备", "Click_8da9b8b8 添加设备", "value 添加设备 TextBox2 D1")
        For Each column In {"设备名称 泵", "规格型号 X1", "数量 2"}
            s.Run("Click_8da9b8b8 添加设备", "set 已售设备 " & column)
        Next
        Assert.Contains("closed 添加设备", s.Run("Click_8da9b8b8 添加设备"))
        Assert.Equal({"设备编号不能为空!", "设备名称不能为空!", "规格型号不能为空!", "数量不能为空!"}, s.Messages.Skip(1))
        ' Typing D1 a second time is reported as an existing 设备编号.
        s.Run("value 添加设备 TextBox2 D1", "ValueChanged_3adc44f1 添加设备 TextBox2", "Click_57add307 购买设备", "Click_8f334b44 添加设备")
        Assert.Equal("设备编号已经存在请重新输入!!", s.Messages.Last())
        ' Status and address are saved from 设备查询; clearing 设备名称 then blocks the save, so the
        ' reload still shows 泵.
        s.Run("row 已售设备 0", "set 已售设备 设备状态 在用", "set 已售设备 设备厂商地址 上海", "Click_d116db68 设备查询", "set 已售设备 设备名称", "Click_d116db68 设备查询", "Click_6419c814 设备查询")
        Assert.Equal("设备名称不能为空!", s.Messages.Last())
        s = New Session(s.Folder)
        Assert.Equal({"> H1 | C1 | D1 | 泵 | X1 | 2 | 在用 | 上海"}, s.Rows("已售设备"))
        ' Each Enter handler fills its combo box with the values saved in 已售设备, in both forms.
        For Each handler In {"Enter_1eaa9f60 添加设备 ComboBox3", "Enter_4229c8c1 添加设备 ComboBox4", "Enter_8fa8d6ec 添加设备 ComboBox1", "Enter_9c7276ef 添加设备 ComboBox6",
                             "Enter_e36b8df6 设备查询 ComboBox3", "Enter_7755529a 设备查询 ComboBox4", "Enter_90c4e203 设备查询 ComboBox1", "Enter_a7f0c59a 设备查询 ComboBox6"}
            s.Run(handler)
        Next
        For Each form In {"添加设备", "设备查询"}
            Assert.Equal({"ComboBox3=[泵]", "ComboBox4=[X1]", "ComboBox1=[在用]", "ComboBox6=[上海]"}, s.Rows(form).Select(Function(l) l.Replace(" ", "")))
        Next
        s.Answer(DialogResult.Yes)
        s.Run("check 已售设备 0", "Click_f86424c2 设备查询")
        Assert.Empty(s.Rows("已售设备"))
    End Sub

    <Fact>
    Public Sub SalesPaymentsArePostedToTheContract()
        Dim s As New Session
        s.AddCustomers("C1")
        s.AddContract(0, "H1", 1000)
        ' Validation trace: the date, then 本次收款, then 收款次数 are reported missing, and the fourth
        ' click saves 400 against 1000, which leaves 600.
        s.Run("AfterLoad_093867d0 购买设备", "Click_91c37800 购买设备", "Click_d2c883ac 添加收款", "set 收款管理 收款日期 2026-12-01", "Click_d2c883ac 添加收款")
        s.Run("set 收款管理 本次收款 400", "Click_d2c883ac 添加收款", "set 收款管理 收款次数 1", "set 收款管理 收款人 王", "Click_d2c883ac 添加收款")
        Assert.Equal({"收款日期不能为空!", "本次收款不能为空!", "收款次数不能为空!"}, s.Messages)
        Assert.Equal({"> H1 | C1 |  | 1000 | 400 | 600"}, s.Rows("购买设备_Table2"))
        Assert.Equal({"> H1 |  | C1 | 销售收款 | 王 | 2026-12-01 | 1000 | 400 | 600 | 400 | 1 | True"}, s.Rows("收款管理"))
        ' Once a payment marked True exists, this click answers 本条信息已经结账!!.
        s.Run("Click_8a6fe993 购买设备")
        Assert.Equal("本条信息已经结账!!", s.Messages.Last())
        ' Both save handlers add a payment of 100 with count 2, yet the contract stays at 400
        ' paid, and the new rows show False and no 收款人.
        For Each save In {"Click_d09a207c", "Click_0bfa6907"}
            s.Run("Click_91c37800 购买设备", "set 收款管理 收款日期 2026-12-02", "set 收款管理 本次收款 100", "set 收款管理 收款次数 2", save & " 添加收款")
        Next
        s.Run("Click_91c37800 购买设备", "Click_9ed6549f 添加收款")
        ' This sequence prints only open and close lines.
        Assert.Equal({"opened 添加收款", "closed 添加收款"}, s.Run("Click_91c37800 购买设备", "Click_8a6fe993 购买设备", "Click_ffb12e0b 添加收款").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Distinct())
        Assert.Equal({"> H1 | C1 |  | 1000 | 400 | 600"}, s.Rows("购买设备_Table2"))
        ' The first two characters, which hold the current-row marker, are blanked so that the
        ' identical payment rows collapse into one.
        Assert.Equal({"  H1 |  | C1 | 销售收款 |  | 2026-12-02 | 1000 | 400 | 600 | 100 | 2 | False"}, s.Rows("收款管理").Skip(1).Select(Function(l) "  " & l.Substring(2)).Distinct())
        s.Run("Enter_1b6d51e9 添加收款 ComboBox2", "Enter_56fa86d1 付款信息 ComboBox2", "Enter_98ec93d2 维修收款 ComboBox2")
        ' Splitting on the filled combo text counts how often it appears, and one appearance in
        ' each form gives 3.
        Assert.Equal(3, s.Run("show 添加收款", "show 付款信息", "show 维修收款").Split({"ComboBox2 =  [王]"}, StringSplitOptions.None).Length - 1)
        ' After the project is closed and reopened, the contract still shows 400 paid.
        Host.CloseProject()
        s = New Session(s.Folder)
        Assert.Equal({"> H1 | C1 |  | 1000 | 400 | 600"}, s.Rows("合同信息"))
    End Sub

End Class
