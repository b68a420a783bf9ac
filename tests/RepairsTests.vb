' Repair orders, repaired devices, parts, repair payments and the printed repair sheet.
Public Class RepairsTests

    ''' <summary>An order of customer row N, with a repaired device, a part and a saved payment.</summary>
    Private Shared Sub AddRepair(ByVal s As Session, ByVal customerRow As Integer, ByVal n As Integer)
        ' Each step opens an entry form from 设备维修, fills the new row and saves: order W<n> with
        ' total 300, device D<n> 泵/X/待修, part P<n> 阀/Y, and a payment of 100 dated 2026-12-01. For
        ' example, n = 2 gives W2, D2 and P2.
        s.Run("row 客户信息 " & customerRow, "Click_ec487424 设备维修", "set 维修单管理 总金额 300", "value 添加维修单 TextBox2 W" & n, "Click_b20bae40 添加维修单",
              "Click_962ba26e 设备维修", "set 维修设备管理 设备编号 D" & n, "set 维修设备管理 设备名称 泵", "set 维修设备管理 规格型号 X", "set 维修设备管理 维修状态 待修", "Click_f6e33c6e 添加维修设备",
              "Click_06dc57e9 设备维修", "set 已售配件 配件名称 阀", "set 已售配件 规格型号 Y", "set 已售配件 新件编号 P" & n, "Click_73065652 添加配件",
              "Click_4afba166 设备维修", "set 收款管理 收款日期 2026-12-01", "set 收款管理 本次收款 100", "set 收款管理 收款次数 1", "Click_2e90f1a2 维修收款")
    End Sub

    <Fact>
    Public Sub RepairFormOpensFromCustomersAndFiltersEachTableByItsParent()
        Dim s As New Session
        s.AddCustomers("C1", "C2")
        AddRepair(s, 0, 1)
        AddRepair(s, 1, 2)
        s.Run("table 已售配件")
        ' With 已售配件 as the current table the button opens nothing and prints no text; it opens
        ' 设备维修 from 客户信息.
        Assert.Equal("", s.Run("Click_eba42b64"))
        s.Run("table 客户信息", "row 客户信息 1")
        Assert.Equal("opened 设备维修" & vbLf, s.Run("Click_eba42b64", "AfterLoad_c52dd238 设备维修"))
        ' Loading the form for customer row 1 (C2) leaves only the rows of order W2 in each of the
        ' four tables.
        Assert.Equal({"> W2 | C2 |  | 300 | 0 | 300"}, s.Rows("维修单管理"))
        Assert.Equal({"> W2 | C2 | D2 | 泵 | X | 待修 | "}, s.Rows("维修设备管理"))
        Assert.Equal({"> W2 | D2 | C2 | 阀 | Y | P2"}, s.Rows("已售配件"))
        ' Empty cells, the fixed date and the sums are stripped from the payment row to keep the
        ' expected text short. The 100 payment is saved but not posted, so the order still has 0
        ' received.
        Assert.Equal({">  | W2 | C2 | 维修收款 | 100 | 1 | False"}, s.Rows("收款管理").Select(Function(l) l.Replace("|  |", "|").Replace("2026-12-01 | 300 | 0 | 300 | ", "")))
        ' With no current customer (row -1), all four tables are expected empty.
        s.Run("row 客户信息 -1", "AfterLoad_c52dd238 设备维修")
        Assert.Empty({"维修单管理", "维修设备管理", "已售配件", "收款管理"}.SelectMany(Function(t) s.Rows(t)))
    End Sub

    <Fact>
    Public Sub OrdersAreCheckedSavedUndoneAndDeleted()
        Dim s As New Session
        s.AddCustomers("C1")
        ' The first save has no order number and the second no total; only the third is kept.
        s.Run("Click_ec487424 设备维修", "Click_b20bae40 添加维修单", "value 添加维修单 TextBox2 W1", "Click_b20bae40 添加维修单", "set 维修单管理 总金额 300", "Click_b20bae40 添加维修单")
        ' Lower-case w1 must still be found as an existing order number.
        s.Run("Click_ec487424 设备维修", "value 添加维修单 TextBox2 w1", "ValueChanged_6df6a7cb 添加维修单 TextBox2", "Click_bc93dace 添加维修单")
        Assert.Equal({"维修单号不能为空!", "总金额不能为空!", "维修单号已经存在请重新输入!!"}, s.Messages)
        ' Saving with an emptied total gives the message again. The 500 set after Click_4769de38
        ' is saved and survives the reload below.
        s.Run("row 维修单管理 0", "set 维修单管理 总金额", "Click_6d426eef 维修单查询", "Click_4769de38 维修单查询", "set 维修单管理 总金额 500", "Click_6d426eef 维修单查询")
        Assert.Equal("总金额不能为空!", s.Messages.Last())
        s = New Session(s.Folder)
        Assert.Equal({"> W1 | C1 |  | 500 | 0 | 500"}, s.Rows("维修单管理"))
        ' The No answer keeps the ticked order; the Yes on the second click deletes it.
        s.Answer(DialogResult.No, DialogResult.Yes)
        s.Run("check 维修单管理 0", "Click_306ba31b 设备维修")
        Assert.Single(s.Rows("维修单管理"))
        s.Run("Click_306ba31b 设备维修")
        Assert.Empty(s.Rows("维修单管理"))
    End Sub

    <Fact>
    Public Sub RepairedDevicesAndPartsAreCheckedSavedUndoneAndDeleted()
        Dim s As New Session
        s.AddCustomers("C1")
        s.Run("AfterLoad_c52dd238 设备维修", "Click_962ba26e 设备维修", "Click_06dc57e9 设备维修")
        ' Before any order exists, adding a device or a part each asks for exactly one selected
        ' parent row.
        Assert.Equal({"确保维修单选中个数为一个!!", "确保维修设备选中个数为一个!!"}, s.Messages)
        AddRepair(s, 0, 1)
        s.Run("Click_962ba26e 设备维修", "Click_f6e33c6e 添加维修设备", "Click_e15c8a5f 添加维修设备", "Click_06dc57e9 设备维修", "Click_73065652 添加配件", "Click_6d67fa2a 添加配件")
        ' The first two messages came from the earlier clicks; saving a blank device and a blank
        ' part gives one empty-field message each.
        Assert.Equal({"设备编号不能为空!", "配件名称不能为空!"}, s.Messages.Skip(2))
        s.Run("row 维修设备管理 0", "set 维修设备管理 现场维修人员 李", "Click_e7290c35 添加维修设备", "Click_f6e33c6e 添加维修设备")
        ' Entering each combo box fills its list from the values already saved, so 泵, X, 已完成 and 李
        ' appear as single items. Rows on a form is expected to print each control's list.
        s.Run("Enter_5f975c0a 添加维修设备 ComboBox1", "Enter_7062eeaa 添加维修设备 ComboBox2", "Enter_30268293 添加维修设备 ComboBox4", "Enter_a458cf0d 添加维修设备 CheckedComboBox1")
        Assert.Equal({"ComboBox1=[泵]", "ComboBox2=[X]", "ComboBox4=[已完成]", "CheckedComboBox1=[李]"}, s.Rows("添加维修设备").Select(Function(l) l.Replace(" ", "")))
        s.Run("TextChanged_0c7ec20e 添加配件 ComboBox1", "Enter_3135b472 添加配件 ComboBox2")
        Assert.Equal({"ComboBox1=[阀]", "ComboBox2=[Y]"}, s.Rows("添加配件").Select(Function(l) l.Replace(" ", "")))
        s = New Session(s.Folder)
        ' After the reload, the device row keeps the status 已完成 and the technician 李 set above.
        Assert.Equal({"> W1 | C1 | D1 | 泵 | X | 已完成 | 李"}, s.Rows("维修设备管理"))
        s.Answer(DialogResult.Yes, DialogResult.Yes)
        s.Run("check 维修设备管理 0", "Click_7c5de73d 设备维修", "check 已售配件 0", "Click_b9d4eed4 设备维修")
        ' Each delete asks once, and the two Yes answers remove both the device and the part.
        Assert.Equal({"确定删除选中合同吗?", "确定删除选中设备吗?"}, s.Messages)
        Assert.Empty(s.Rows("维修设备管理").Concat(s.Rows("已售配件")))
    End Sub

    <Fact>
    Public Sub RepairPaymentsArePostedToTheOrder()
        Dim s As New Session
        s.AddCustomers("C1")
        AddRepair(s, 0, 1)
        ' The first two clicks give no message; saving the new blank payment fails for want of a
        ' date.
        s.Run("Click_5ef8d39a 设备维修", "Click_5ca3ad21 维修收款", "Click_4afba166 设备维修", "Click_c1631c0d 维修收款")
        Assert.Equal({"收款日期不能为空!"}, s.Messages)
        s.Run("set 收款管理 收款日期 2026-12-02", "set 收款管理 本次收款 120", "set 收款管理 收款次数 2", "Click_c1631c0d 维修收款", "Click_5ef8d39a 设备维修")
        ' The saved and posted payment now counts as settled, so a second posting is refused.
        Assert.Equal("本条信息已经结账!!", s.Messages.Last())
        ' Only the posted 120 counts: the earlier 100 was saved but not posted, so 300 - 120
        ' leaves 180 open. The posted row also takes the order's sums.
        Assert.Equal({"> W1 | C1 |  | 300 | 120 | 180"}, s.Rows("维修单管理"))
        Assert.Equal({"   | W1 | C1 | 维修收款 |  | 2026-12-01 | 300 | 0 | 300 | 100 | 1 | False",
                      ">  | W1 | C1 | 维修收款 |  | 2026-12-02 | 300 | 120 | 180 | 120 | 2 | True"}, s.Rows("收款管理"))
        ' Raising the total to 400 and saving recomputes the open sum as 400 - 120 = 280.
        s.Run("set 维修单管理 总金额 400", "Click_6d426eef 维修单查询")
        Assert.Equal({"> W1 | C1 |  | 400 | 120 | 280"}, s.Rows("维修单管理"))
    End Sub

    <Fact>
    Public Sub RepairSheetIsSavedToReportsAndPreviewed()
        Dim s As New Session
        Dim sheet = IO.Path.Combine(s.Folder, "Reports", "维修单.xls")
        ' The expected path joins ProjectPath and Reports\ directly, so ProjectPath must end with
        ' a separator. The sheet is written under the session folder and then previewed.
        Assert.Equal("print preview: " & ProjectPath & "Reports\维修单.xls" & vbLf, s.Run("Click_72b4dd83 设备维修"))
        Assert.True(IO.File.Exists(sheet))
    End Sub

End Class
