' Event handlers and one helper for a Foxtable project that tracks customers, contracts, sold
' equipment and parts, repair orders, repair devices and payments, plus a permission editor over
' the 授权 table. Add buttons create a child row prefilled with keys from the current parent row and
' open an entry form. That form's save button checks the required fields, saves and closes, while
' its cancel button rejects the row. Payment save buttons mark the payment settled and move 本次收款
' from the parent's 未收款 into its 已收款. Option Compare Text makes the = and > string comparisons in
' this module case-insensitive.
Option Compare Text

Imports Foxtable
Imports Foxtable.GlobalProperties

Public Module UserCode

    ''' <summary>
    ''' A project function: True when the running framework is .NET 2.0 SP1 (2.0.50727.1433) or later.
    ''' </summary>
    Public Function net20sp1() As Boolean
        ' System.Version compares component by component, starting with the major number, so
        ' 2.0.50727.42 gives False and 4.0.30319.0 gives True.
        Return Environment.Version >= New Version(2, 0, 50727, 1433)
    End Function

    Public Sub Click_00ce994d(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Starts a 已售配件 row for the current 维修设备管理 row and copies its order, device and customer keys,
    ''' so the part belongs to that device; the 添加配件 form's buttons later save or reject the new
    ''' row.
    ''' </summary>
    Public Sub Click_06dc57e9(ByVal e As Foxtable.ControlEventArgs)
        Dim vRow As Foxtable.Row
        vRow = Tables("维修设备管理").Current
        If vRow IsNot Nothing Then
            Dim sRow As Foxtable.Row
            sRow = Tables("已售配件").AddNew()
            sRow("维修单号") = vRow("维修单号")
            sRow("设备编号") = vRow("设备编号")
            sRow("客户编号") = vRow("客户编号")
            Forms("添加配件").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("确保维修设备选中个数为一个!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Limits 购买设备_Table2 to the current customer's rows; the filter "False" matches no row, so the
    ''' grid is empty when no customer is current.
    ''' </summary>
    Public Sub AfterLoad_093867d0(ByVal e As Foxtable.FormEventArgs)
        Dim CTable, PTable As Foxtable.Table
        CTable = Tables("购买设备_Table2")
        PTable = Tables("客户信息")
        If PTable.Current Is Nothing Then
            CTable.Filter = "False"
        Else
            CTable.Filter = "[客户编号] = '" & PTable.Current("客户编号") & "'"
        End If
    End Sub

    ''' <summary>
    ''' Required payment fields are checked in a fixed order and only the first empty one is
    ''' reported; the form stays open until all four are filled, then the row is saved and 添加收款
    ''' closes.
    ''' </summary>
    Public Sub Click_0bfa6907(ByVal e As Foxtable.ControlEventArgs)
        If Tables("收款管理").Current.IsNull("收款类型") Then
            MessageBox.Show("收款类型不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款日期") Then
            MessageBox.Show("收款日期不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("本次收款") Then
            MessageBox.Show("本次收款不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款次数") Then
            MessageBox.Show("收款次数不能为空!")
        Else
            Tables("收款管理").Current.Save()
            Forms("添加收款").Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the 配件名称 values already in 已售配件 on every text change, so names saved
    ''' since the form opened are offered.
    ''' </summary>
    Public Sub TextChanged_0c7ec20e(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox1"), WinForm.ComboBox).ComboList = DataTables("已售配件").GetComboListString("配件名称")
    End Sub

    ''' <summary>
    ''' Like the other combo Enter handlers here, this rebuilds the list from the column's existing
    ''' values when the control gets focus.
    ''' </summary>
    Public Sub Enter_1a4524f7(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox1"), WinForm.ComboBox).ComboList = DataTables("客户信息").GetComboListString("客户类型")
    End Sub

    Public Sub Enter_1b6d51e9(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox2"), WinForm.ComboBox).ComboList = DataTables("收款管理").GetComboListString("收款人")
    End Sub

    Public Sub Enter_1eaa9f60(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox3"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("设备名称")
    End Sub

    ''' <summary>
    ''' Same checks as Click_0bfa6907, but closes 维修收款.
    ''' </summary>
    Public Sub Click_2e90f1a2(ByVal e As Foxtable.ControlEventArgs)
        If Tables("收款管理").Current.IsNull("收款类型") Then
            MessageBox.Show("收款类型不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款日期") Then
            MessageBox.Show("收款日期不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("本次收款") Then
            MessageBox.Show("本次收款不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款次数") Then
            MessageBox.Show("收款次数不能为空!")
        Else
            Tables("收款管理").Current.Save()
            Forms("维修收款").Close()
        End If
    End Sub

    ''' <summary>
    ''' Rejects a 客户编号 already in 客户信息: on a match the box is cleared and refocused and a message is
    ''' shown. Under Option Compare Text the match ignores case, so "c01" collides with "C01".
    ''' </summary>
    Public Sub ValueChanged_2ec9da85(ByVal e As Foxtable.ControlEventArgs)

        Dim value As String
        value = e.Form.Controls("TextBox1").value
        Dim val As List(Of String)
        val = DataTables("客户信息").GetUniqueValues("", "客户编号")
        For Each s As String In val
            If value = s Then
                e.Form.Controls("TextBox1").value = Nothing
                e.Form.Controls("textbox1").Select()
                MessageBox.Show("客户编号已经存在请重新输入!!")
            End If
        Next
    End Sub

    Public Sub Enter_30268293(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox4"), WinForm.ComboBox).ComboList = DataTables("维修设备管理").GetComboListString("维修状态")
    End Sub

    ''' <summary>
    ''' Deletes each ticked row of 维修单管理 after a Yes answer; No, or no ticked rows, leaves the table
    ''' unchanged.
    ''' </summary>
    Public Sub Click_306ba31b(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中合同吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim rows As List(Of Foxtable.Row)
            rows = Tables("维修单管理").GetCheckedRows()
            For Each row As Foxtable.Row In rows
                row.Delete()
            Next
        End If
    End Sub

    Public Sub Enter_3135b472(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox2"), WinForm.ComboBox).ComboList = DataTables("已售配件").GetComboListString("规格型号")
    End Sub

    ''' <summary>
    ''' Posts the current payment to its contract when 合同编号 finds a 合同信息 row, otherwise to the
    ''' repair order found by 维修单号; if neither is found, only a message is shown.
    ''' </summary>
    Public Sub Click_33dc1cfa(ByVal e As Foxtable.ControlEventArgs)
        Dim Frow As Foxtable.Row
        Frow = Tables("收款管理").Current
        Dim contractRow As Foxtable.DataRow
        contractRow = DataTables("合同信息").Find("[合同编号] = '" & Frow("合同编号") & "'")
        If contractRow IsNot Nothing Then
            If Tables("收款管理").Current.IsNull("收款类型") Then
                MessageBox.Show("收款类型不能为空!")

            ElseIf Tables("收款管理").Current.IsNull("收款日期") Then
                MessageBox.Show("收款日期不能为空!")

            ElseIf Tables("收款管理").Current.IsNull("本次收款") Then
                MessageBox.Show("本次收款不能为空!")

            ElseIf Tables("收款管理").Current.IsNull("收款次数") Then
                MessageBox.Show("收款次数不能为空!")
            Else
                Tables("收款管理").Current.Save()
                ' Setting 是否结账 marks the payment settled, which makes Click_df30e7f0 refuse to
                ' reopen it.
                Frow("是否结账") = True
                ' Example: contract 已收款 300 and 未收款 700 with 本次收款 200 become 500 and 500, and both
                ' new values are copied back onto the payment row.
                contractRow("已收款") = Frow("本次收款") + contractRow("已收款")
                contractRow("未收款") = contractRow("未收款") - Frow("本次收款")
                Frow("已收款") = contractRow("已收款")
                Frow("未收款") = contractRow("未收款")
                Forms("付款信息").Close()

            End If
        Else

            Dim orderRow As Foxtable.DataRow
            ' Without a contract, the payment is posted to the repair order of its 维修单号.
            orderRow = DataTables("维修单管理").Find("[维修单号] = '" & Frow("维修单号") & "'")
            If orderRow IsNot Nothing Then
                If Tables("收款管理").Current.IsNull("收款类型") Then
                    MessageBox.Show("收款类型不能为空!")

                ElseIf Tables("收款管理").Current.IsNull("收款日期") Then
                    MessageBox.Show("收款日期不能为空!")

                ElseIf Tables("收款管理").Current.IsNull("本次收款") Then
                    MessageBox.Show("本次收款不能为空!")

                ElseIf Tables("收款管理").Current.IsNull("收款次数") Then
                    MessageBox.Show("收款次数不能为空!")
                Else
                    Tables("收款管理").Current.Save()
                    Frow("是否结账") = True
                    ' The same arithmetic as the contract case, applied to the repair order's
                    ' balances.
                    orderRow("已收款") = Frow("本次收款") + orderRow("已收款")
                    orderRow("未收款") = orderRow("未收款") - Frow("本次收款")
                    Frow("已收款") = orderRow("已收款")
                    Frow("未收款") = orderRow("未收款")
                    Forms("付款信息").Close()
                End If
            Else
                MessageBox.Show("没有此维修记录,情查询维修单和销售单!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same duplicate check as for 客户编号, here against the 设备编号 values in 已售设备.
    ''' </summary>
    Public Sub ValueChanged_3adc44f1(ByVal e As Foxtable.ControlEventArgs)
        Dim value As String
        value = e.Form.Controls("TextBox2").value
        Dim val As List(Of String)
        val = DataTables("已售设备").GetUniqueValues("", "设备编号")
        For Each s As String In val
            If value = s Then
                e.Form.Controls("TextBox2").value = Nothing
                e.Form.Controls("textbox2").Select()
                MessageBox.Show("设备编号已经存在请重新输入!!")
            End If
        Next
    End Sub

    Public Sub Click_3bea2163(ByVal e As Foxtable.ControlEventArgs)
        ' A new row needs a current customer to belong to.
        If Tables("客户信息").Current Is Nothing Then
            MessageBox.Show("确保客户信息选中个数为一个!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim sRow As Foxtable.Row
        sRow = Tables("合同信息").AddNew()
        Dim vRow As Foxtable.Row
        vRow = Tables("客户信息").Current
        sRow("客户编号") = vRow("客户编号")
        ' 已收款 starts at 0, which matches the 未收款 = 总金额 that Click_d00756ff sets when the contract
        ' is saved.
        sRow("已收款") = 0
        Forms("添加合同").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Click_3d8b51b6(ByVal e As Foxtable.ControlEventArgs)
        Foxtable.Syscmd.Project.Users()
        Forms("授权").Close()
    End Sub

    ''' <summary>
    ''' Checks the entered value against the 客户编号 values in 合同信息, not in 客户信息.
    ''' </summary>
    Public Sub ValueChanged_41c43dba(ByVal e As Foxtable.ControlEventArgs)

        Dim value As String
        value = e.Form.Controls("TextBox2").value
        Dim val As List(Of String)
        val = DataTables("合同信息").GetUniqueValues("", "客户编号")
        For Each s As String In val
            If value = s Then
                e.Form.Controls("TextBox2").value = Nothing
                e.Form.Controls("textbox2").Select()
                MessageBox.Show("客户编号已经存在请重新输入!!")
            End If
        Next
    End Sub

    Public Sub Enter_4229c8c1(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox4"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("规格型号")
    End Sub

    ''' <summary>
    ''' Reject undoes the current row's unsaved edits before the form closes; the other cancel
    ''' buttons follow the same pattern for their own tables.
    ''' </summary>
    Public Sub Click_4769de38(ByVal e As Foxtable.ControlEventArgs)
        Tables("维修单管理").Current.Reject()
        Forms("维修单查询").Close()
    End Sub

    ''' <summary>
    ''' Opens a 维修收款 payment prefilled from the current repair order (its number, amount and
    ''' balances), with the current customer's 客户编号 and 收款类型 fixed to 维修收款. Click_c1631c0d later
    ''' updates the balances copied here.
    ''' </summary>
    Public Sub Click_4afba166(ByVal e As Foxtable.ControlEventArgs)
        Dim vRow, cRow As Foxtable.Row
        vRow = Tables("维修单管理").Current
        cRow = Tables("客户信息").Current
        If vRow IsNot Nothing Then
            Dim sRow As Foxtable.Row
            sRow = Tables("收款管理").AddNew()
            sRow("维修单号") = vRow("维修单号")
            sRow("客户编号") = cRow("客户编号")
            sRow("总金额") = vRow("总金额")
            sRow("未收款") = vRow("未收款")
            sRow("已收款") = vRow("已收款")
            sRow("收款类型") = "维修收款"
            Forms("维修收款").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("确保维修单选中个数为一个!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Shows in 收款查询's TextBox2 how many unsettled payments fall due within five days. Past dates
    ''' also count, because only an upper bound is applied. Example: if today is the 10th, unsettled
    ''' rows dated up to the 15th are counted. When nothing matches, the box is left as it was.
    ''' </summary>
    Public Sub AfterLoad_4ea68ea1(ByVal e As Foxtable.FormEventArgs)
        Tables("收款管理").Filter = ""
        Dim i As Integer
        For Each row As Foxtable.DataRow In DataTables("收款管理").DataRows
            If row("是否结账") = False And row("收款日期") <= Date.Today.AddDays(5) Then
                i += 1
                Forms("收款查询").Controls("TextBox2").value = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the permission form: TreeView1 gets group and submodule levels from 授权, and TreeView2
    ''' gets one node per User-type account.
    ''' </summary>
    Public Sub AfterLoad_4f819148(ByVal e As Foxtable.FormEventArgs)
        Dim tvGroup As WinForm.TreeView
        tvGroup = CType(e.Form.Controls("TreeView1"), WinForm.TreeView)
        Dim tvUser As WinForm.TreeView
        tvUser = CType(e.Form.Controls("TreeView2"), WinForm.TreeView)
        tvGroup.BuildTree("授权", "分组名|子模块")
        For Each user As Foxtable.UserInfo In GlobalProperties.Users
            If user.Type = Foxtable.UserTypeEnum.User Then
                If tvUser.Nodes.Contains(user.Name) = False Then
                    tvUser.Nodes.Add(user.Name)
                End If
                ' Each user is also added as a child of its own top node, so AllNodes yields two
                ' nodes with that name; the Contains check keeps a single top node when a name
                ' repeats.
                tvUser.Nodes(user.Name).Nodes.Add(user.Name)
            End If
        Next
        tvGroup.Nodes(0).Expand()
        tvUser.ExpandAll()
    End Sub

    Public Sub Enter_56fa86d1(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox2"), WinForm.ComboBox).ComboList = DataTables("收款管理").GetComboListString("收款人")
    End Sub

    ''' <summary>
    ''' Starts a 已售设备 row under the current 购买设备_Table2 contract row and copies its contract and
    ''' customer keys.
    ''' </summary>
    Public Sub Click_57add307(ByVal e As Foxtable.ControlEventArgs)
        Dim vRow As Foxtable.Row
        vRow = Tables("购买设备_Table2").Current
        If vRow IsNot Nothing Then
            Dim sRow As Foxtable.Row
            sRow = Tables("已售设备").AddNew()
            sRow("合同编号") = vRow("合同编号")
            sRow("客户编号") = vRow("客户编号")
            Forms("添加设备").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("确保合同信息选中个数为一个!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Public Sub Click_5ca3ad21(ByVal e As Foxtable.ControlEventArgs)
        Tables("收款管理").Current.Reject()
        Forms("维修收款").Close()
    End Sub

    ''' <summary>
    ''' Only unsettled payments may be reopened in 维修收款; a settled one gets a warning instead.
    ''' </summary>
    Public Sub Click_5ef8d39a(ByVal e As Foxtable.ControlEventArgs)
        Dim Irow As Foxtable.Row
        Irow = Tables("收款管理").Current
        If Irow("是否结账") = False Then
            Forms("维修收款").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("本条信息已经结账!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Public Sub Enter_5f975c0a(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox1"), WinForm.ComboBox).ComboList = DataTables("维修设备管理").GetComboListString("设备名称")
    End Sub

    Public Sub Click_6419c814(ByVal e As Foxtable.ControlEventArgs)
        Tables("已售设备").Current.Reject()
        Forms("设备查询").Close()
    End Sub

    ''' <summary>
    ''' Shows this machine's ComputerId and its stored registration value. The key is "Register"
    ''' plus ComputerId, and a missing key shows as empty. Click_7b13c624 writes the same key.
    ''' </summary>
    Public Sub AfterLoad_6773ebf7(ByVal e As Foxtable.FormEventArgs)
        e.Form.Controls("TextBox1").Value = ComputerId
        e.Form.Controls("TextBox2").Value = ProjectConfig.GetConfigValue("Register" & ComputerId, "")
    End Sub

    ''' <summary>
    ''' Saves an edited repair order once 维修单号 and 总金额 are present, recomputing 未收款 first. Example:
    ''' 总金额 1000 with 已收款 400 gives 未收款 600.
    ''' </summary>
    Public Sub Click_6d426eef(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("维修单管理").Current
        If Tables("维修单管理").Current.IsNull("维修单号") Then
            MessageBox.Show("维修单号不能为空!")
        ElseIf Tables("维修单管理").Current.IsNull("总金额") Then
            MessageBox.Show("总金额不能为空!")
        Else
            ' Payments already posted to the order stay counted.
            row("未收款") = row("总金额") - row("已收款")
            Tables("维修单管理").Current.Save()
            Forms("维修单查询").Close()
        End If
    End Sub

    Public Sub Click_6d67fa2a(ByVal e As Foxtable.ControlEventArgs)
        Tables("已售配件").Current.Reject()
        Forms("添加配件").Close()
    End Sub

    ''' <summary>
    ''' Duplicate check for 维修单号 against the existing repair orders.
    ''' </summary>
    Public Sub ValueChanged_6df6a7cb(ByVal e As Foxtable.ControlEventArgs)
        Dim value As String
        value = e.Form.Controls("TextBox2").value
        Dim val As List(Of String)
        val = DataTables("维修单管理").GetUniqueValues("", "维修单号")
        For Each s As String In val
            If value = s Then
                e.Form.Controls("TextBox2").value = Nothing
                e.Form.Controls("textbox2").Select()
                MessageBox.Show("维修单号已经存在请重新输入!!")
            End If
        Next
    End Sub

    Public Sub Enter_7062eeaa(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox2"), WinForm.ComboBox).ComboList = DataTables("维修设备管理").GetComboListString("规格型号")
    End Sub

    ''' <summary>
    ''' Exits unless the project function net20sp1 returns True. It fills the 维修单 template from
    ''' Attachments with Build and saves the result under Reports. It then opens that copy in Excel
    ''' through COM interop for a print preview and quits Excel afterwards.
    ''' </summary>
    Public Sub Click_72b4dd83(ByVal e As Foxtable.ControlEventArgs)
        If Functions.Execute("net20sp1") = False Then
            Exit Sub
        End If
        Dim xlsBook As New Foxtable.XLS.Book(GlobalProperties.ProjectPath & "Attachments\维修单.xls")
        Dim xlsPath As String = GlobalProperties.ProjectPath & "Reports\维修单.xls"

        xlsBook.Build()
        xlsBook.Save(xlsPath)

        Dim xlsApp As New Microsoft.Office.Interop.Excel.Application()
        Dim xlsWorkBook As Microsoft.Office.Interop.Excel.Workbook = xlsApp.Workbooks.Open(xlsPath)
        Dim xlsSheet As Microsoft.Office.Interop.Excel.Worksheet = xlsWorkBook.Worksheets(1)

        xlsApp.Visible = True

        xlsSheet.PrintPreview()
        xlsApp.Quit()

    End Sub

    ''' <summary>
    ''' A part is saved only once 配件名称, 规格型号 and 新件编号 are all filled.
    ''' </summary>
    Public Sub Click_73065652(ByVal e As Foxtable.ControlEventArgs)
        If Tables("已售配件").Current.IsNull("配件名称") Then
            MessageBox.Show("配件名称不能为空!")

        ElseIf Tables("已售配件").Current.IsNull("规格型号") Then
            MessageBox.Show("规格型号不能为空!")

        ElseIf Tables("已售配件").Current.IsNull("新件编号") Then
            MessageBox.Show("新件编号不能为空!")

        Else
            Tables("已售配件").Current.Save()
            Forms("添加配件").Close()
        End If
    End Sub

    Public Sub Click_733b6e07(ByVal e As Foxtable.ControlEventArgs)
        Tables("合同信息").Current.Reject()
        Forms("添加合同").Close()
    End Sub

    Public Sub Enter_7755529a(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox4"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("规格型号")
    End Sub

    ''' <summary>
    ''' Stores TextBox2 under "Register" &amp; ComputerId, the same key AfterLoad_6773ebf7 reads
    ''' back.
    ''' </summary>
    Public Sub Click_7b13c624(ByVal e As Foxtable.ControlEventArgs)
        ProjectConfig.SaveConfigValue("Register" & ComputerId, e.Form.Controls("TextBox2").Value)
        e.Form.Close()
    End Sub

    Public Sub Click_7c5de73d(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中合同吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim rows As List(Of Foxtable.Row)
            rows = Tables("维修设备管理").GetCheckedRows()
            For Each row As Foxtable.Row In rows
                row.Delete()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the ticked users of TreeView2 into the 用户 column of the 授权 row for the node selected
    ''' in TreeView1. It acts only while TreeView2 has focus, so the Checked changes made by
    ''' AfterSelectNode_e9c07863 are not written back.
    ''' </summary>
    Public Sub AfterCheckNode_8881b161(ByVal e As Foxtable.TreeViewEventArgs)
        Dim tvGroup As WinForm.TreeView
        tvGroup = CType(e.Form.Controls("TreeView1"), WinForm.TreeView)
        Dim tvUser As WinForm.TreeView
        tvUser = CType(e.Form.Controls("TreeView2"), WinForm.TreeView)
        Dim nd As WinForm.TreeNode
        nd = tvGroup.SelectedNode
        If tvUser.Focused AndAlso nd IsNot Nothing Then
            Dim row As Foxtable.DataRow
            If nd.Level = 0 Then
                ' A level 0 node is a group and matches the row whose 子模块 is null; a level 1 node
                ' is matched by its parent's name together with its own.
                row = DataTables("授权").Find("分组名 = '" & nd.Name & "' And 子模块 Is Null")
            Else
                row = DataTables("授权").Find("分组名 = '" & nd.ParentNode.Name & "' And 子模块 = '" & nd.Name & "'")
            End If
            If row IsNot Nothing Then
                Dim users As String
                For Each tn As WinForm.TreeNode In tvUser.AllNodes
                    If tn.Checked Then
                        ' Each name gets a leading comma and the ends are trimmed: ticking a and b
                        ' builds ",a,b" and stores "a,b", while no ticks stores Nothing.
                        users &= "," & tn.Name
                    End If
                Next
                If users > "" Then
                    row("用户") = users.Trim(",")
                Else
                    row("用户") = Nothing
                End If
            End If
        End If
    End Sub

    Public Sub Click_8a6fe993(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("收款管理").Current
        If row("是否结账") = False Then
            Forms("添加收款").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("本条信息已经结账!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' TextBox2 is copied into 设备编号 before the checks run, so an empty box fails the first check.
    ''' </summary>
    Public Sub Click_8da9b8b8(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("已售设备").Current
        Dim Txt As String
        Txt = e.Form.Controls("TextBox2").value
        row("设备编号") = Txt
        If Tables("已售设备").Current.IsNull("设备编号") Then
            MessageBox.Show("设备编号不能为空!")
        ElseIf Tables("已售设备").Current.IsNull("设备名称") Then
            MessageBox.Show("设备名称不能为空!")
        ElseIf Tables("已售设备").Current.IsNull("规格型号") Then
            MessageBox.Show("规格型号不能为空!")
        ElseIf Tables("已售设备").Current.IsNull("数量") Then
            MessageBox.Show("数量不能为空!")
        Else
            Tables("已售设备").Current.Save()
            Forms("添加设备").Close()
        End If
    End Sub

    Public Sub Click_8f334b44(ByVal e As Foxtable.ControlEventArgs)
        Tables("已售设备").Current.Reject()
        Forms("添加设备").Close()
    End Sub

    Public Sub Enter_8fa8d6ec(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox1"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("设备状态")
    End Sub

    Public Sub Enter_90c4e203(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox1"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("设备状态")
    End Sub

    ''' <summary>
    ''' Opens a 销售收款 payment prefilled from the current contract row and the current customer;
    ''' Click_d2c883ac later posts it back to that contract.
    ''' </summary>
    Public Sub Click_91c37800(ByVal e As Foxtable.ControlEventArgs)
        Dim vRow, cRow As Foxtable.Row
        vRow = Tables("购买设备_Table2").Current
        cRow = Tables("客户信息").Current
        If vRow IsNot Nothing Then
            Dim sRow As Foxtable.Row
            sRow = Tables("收款管理").AddNew()
            sRow("合同编号") = vRow("合同编号")
            sRow("客户编号") = cRow("客户编号")
            sRow("总金额") = vRow("总金额")
            sRow("未收款") = vRow("未收款")
            sRow("已收款") = vRow("已收款")
            sRow("收款类型") = "销售收款"
            Forms("添加收款").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("确保合同信息选中个数为一个!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Discards every unsaved 授权 change, including node renames and user lists, before closing.
    ''' </summary>
    Public Sub Click_94c82da4(ByVal e As Foxtable.ControlEventArgs)
        DataTables("授权").RejectChanges()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' Starts a 维修设备管理 row under the current repair order and copies its order and customer keys.
    ''' </summary>
    Public Sub Click_962ba26e(ByVal e As Foxtable.ControlEventArgs)
        Dim vRow As Foxtable.Row
        vRow = Tables("维修单管理").Current
        If vRow IsNot Nothing Then
            Dim sRow As Foxtable.Row
            sRow = Tables("维修设备管理").AddNew()
            sRow("维修单号") = vRow("维修单号")
            sRow("客户编号") = vRow("客户编号")
            Forms("添加维修设备").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("确保维修单选中个数为一个!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Public Sub Enter_98ec93d2(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox2"), WinForm.ComboBox).ComboList = DataTables("收款管理").GetComboListString("收款人")
    End Sub

    Public Sub Enter_9c7276ef(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox6"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("设备厂商地址")
    End Sub

    Public Sub Click_9ed6549f(ByVal e As Foxtable.ControlEventArgs)
        Tables("收款管理").Current.Reject()
        Forms("添加收款").Close()
    End Sub

    ''' <summary>
    ''' TextBox1 is copied into 客户编号 first, so an empty box is reported as a missing number.
    ''' </summary>
    Public Sub Click_a343672b(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("客户信息").Current
        Dim Txt As String
        Txt = e.Form.Controls("TextBox1").value
        row("客户编号") = Txt
        If Tables("客户信息").Current.IsNull("客户编号") Then
            MessageBox.Show("客户编号不能为空!")

        Else
            Tables("客户信息").Current.Save()
            Forms("添加客户").Close()
        End If
    End Sub

    Public Sub Enter_a458cf0d(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("CheckedComboBox1"), WinForm.CheckedComboBox).ComboList = DataTables("维修设备管理").GetComboListString("现场维修人员")
    End Sub

    Public Sub Enter_a7f0c59a(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox6"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("设备厂商地址")
    End Sub

    ''' <summary>
    ''' A new repair order starts with 已收款 0, so 未收款 is simply 总金额 here; the edit form subtracts 已收款
    ''' instead.
    ''' </summary>
    Public Sub Click_b20bae40(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("维修单管理").Current
        Dim Txt As String
        Txt = e.Form.Controls("TextBox2").value
        row("维修单号") = Txt
        If Tables("维修单管理").Current.IsNull("维修单号") Then
            MessageBox.Show("维修单号不能为空!")
        ElseIf Tables("维修单管理").Current.IsNull("总金额") Then
            MessageBox.Show("总金额不能为空!")
        Else
            row("未收款") = row("总金额")
            Tables("维修单管理").Current.Save()
            Forms("添加维修单").Close()
        End If
    End Sub

    ''' <summary>
    ''' Makes 收款管理 the main table and filters it to unsettled payments dated today or earlier by
    ''' collecting their _Identify values. Example: matches 12 and 15 build ",12,15", which becomes
    ''' "[_Identify] In (12,15)". With no match, the filter is left unchanged.
    ''' </summary>
    Public Sub Click_b8c2ba01(ByVal e As Foxtable.ControlEventArgs)
        GlobalProperties.MainTable = Tables("收款管理")
        Dim s As String
        Dim i As Integer
        For Each Frow As Foxtable.DataRow In DataTables("收款管理").DataRows
            If Frow("是否结账") = False And Frow("收款日期") <= Date.Today Then
                i += 1
                s = s & "," & Frow("_Identify")
            End If
        Next
        If i > 0 Then
            Tables("收款管理").Filter = "[_Identify] In (" & s.Trim(",") & ")"
        End If
    End Sub

    Public Sub Click_b9d4eed4(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中设备吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim rows As List(Of Foxtable.Row)
            rows = Tables("已售配件").GetCheckedRows()
            For Each row As Foxtable.Row In rows
                row.Delete()
            Next
        End If
    End Sub

    Public Sub Click_bc93dace(ByVal e As Foxtable.ControlEventArgs)
        Tables("维修单管理").Current.Reject()
        Forms("添加维修单").Close()
    End Sub

    ''' <summary>
    ''' Posts a repair payment to the current 维修单管理 row, which is where Click_4afba166 copied the
    ''' balances from.
    ''' </summary>
    Public Sub Click_c1631c0d(ByVal e As Foxtable.ControlEventArgs)
        Dim row, orderRow As Foxtable.Row
        row = Tables("收款管理").Current
        orderRow = Tables("维修单管理").Current
        If Tables("收款管理").Current.IsNull("收款类型") Then
            MessageBox.Show("收款类型不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款日期") Then
            MessageBox.Show("收款日期不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("本次收款") Then
            MessageBox.Show("本次收款不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款次数") Then
            MessageBox.Show("收款次数不能为空!")
        Else
            Tables("收款管理").Current.Save()
            row("是否结账") = True
            orderRow("已收款") = row("本次收款") + orderRow("已收款")
            orderRow("未收款") = orderRow("未收款") - row("本次收款")
            row("已收款") = orderRow("已收款")
            row("未收款") = orderRow("未收款")
            Forms("维修收款").Close()
        End If
    End Sub

    ''' <summary>
    ''' Cascades filters down three levels: the current customer to its repair orders, the current
    ''' repair order to its devices and payments, and the current device to its parts. A child shows
    ''' no rows, through the filter "False", when its parent has no current row.
    ''' </summary>
    Public Sub AfterLoad_c52dd238(ByVal e As Foxtable.FormEventArgs)
        Dim CTable1, CTable2, CTable3, PTable1, PTable2 As Foxtable.Table
        CTable1 = Tables("维修单管理")
        PTable1 = Tables("客户信息")
        If PTable1.Current Is Nothing Then
            CTable1.Filter = "False"
        Else
            CTable1.Filter = "[客户编号] = '" & PTable1.Current("客户编号") & "'"
        End If

        CTable2 = Tables("维修设备管理")
        CTable3 = Tables("收款管理")
        PTable2 = Tables("维修单管理")
        If PTable2.Current Is Nothing Then
            CTable2.Filter = "False"
            CTable3.Filter = "False"
        Else
            CTable2.Filter = "[维修单号] = '" & PTable2.Current("维修单号") & "'"
            CTable3.Filter = "[维修单号] = '" & PTable2.Current("维修单号") & "'"
        End If

        Dim CTable4, PTable3 As Foxtable.Table
        CTable4 = Tables("已售配件")
        PTable3 = Tables("维修设备管理")
        If PTable3.Current Is Nothing Then
            CTable4.Filter = "False"
        Else
            CTable4.Filter = "[设备编号] = '" & PTable3.Current("设备编号") & "'"
        End If
    End Sub

    Public Sub Click_c68a4fb4(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中收款纪录吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim rows As List(Of Foxtable.Row)
            rows = Tables("收款管理").GetCheckedRows()
            For Each row As Foxtable.Row In rows
                row.Delete()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Saves all pending 授权 changes; Click_94c82da4 is the discarding counterpart.
    ''' </summary>
    Public Sub Click_c69539f9(ByVal e As Foxtable.ControlEventArgs)
        DataTables("授权").Save()
        e.Form.Close()
    End Sub

    ''' <summary>
    ''' 未收款 is initialised from 总金额, which fits the 已收款 of 0 set when the contract was added.
    ''' </summary>
    Public Sub Click_d00756ff(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("合同信息").Current
        If Tables("合同信息").Current.IsNull("合同编号") Then
            MessageBox.Show("合同编号不能为空!")
        ElseIf Tables("合同信息").Current.IsNull("总金额") Then
            MessageBox.Show("总金额不能为空!")
        Else
            row("未收款") = row("总金额")
            Tables("合同信息").Current.Save()
            Forms("添加合同").Close()
        End If
    End Sub

    Public Sub Click_d09a207c(ByVal e As Foxtable.ControlEventArgs)
        If Tables("收款管理").Current.IsNull("收款类型") Then
            MessageBox.Show("收款类型不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款日期") Then
            MessageBox.Show("收款日期不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("本次收款") Then
            MessageBox.Show("本次收款不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款次数") Then
            MessageBox.Show("收款次数不能为空!")
        Else
            Tables("收款管理").Current.Save()
            Forms("添加收款").Close()
        End If
    End Sub

    Public Sub Click_d116db68(ByVal e As Foxtable.ControlEventArgs)
        If Tables("已售设备").Current.IsNull("设备编号") Then
            MessageBox.Show("设备编号不能为空!")
        ElseIf Tables("已售设备").Current.IsNull("设备名称") Then
            MessageBox.Show("设备名称不能为空!")
        ElseIf Tables("已售设备").Current.IsNull("规格型号") Then
            MessageBox.Show("规格型号不能为空!")
        ElseIf Tables("已售设备").Current.IsNull("数量") Then
            MessageBox.Show("数量不能为空!")
        Else
            Tables("已售设备").Current.Save()
            Forms("设备查询").Close()
        End If
    End Sub

    ''' <summary>
    ''' Posts a sales payment to the current 购买设备_Table2 row: 是否结账 is set, 本次收款 moves from 未收款 to
    ''' 已收款, and the new balances are copied onto the payment.
    ''' </summary>
    Public Sub Click_d2c883ac(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("收款管理").Current
        Dim CRow As Foxtable.Row
        CRow = Tables("购买设备_Table2").Current
        If Tables("收款管理").Current.IsNull("收款类型") Then
            MessageBox.Show("收款类型不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款日期") Then
            MessageBox.Show("收款日期不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("本次收款") Then
            MessageBox.Show("本次收款不能为空!")

        ElseIf Tables("收款管理").Current.IsNull("收款次数") Then
            MessageBox.Show("收款次数不能为空!")
        Else
            Tables("收款管理").Current.Save()
            row("是否结账") = True
            CRow("已收款") = row("本次收款") + CRow("已收款")
            CRow("未收款") = CRow("未收款") - row("本次收款")
            row("已收款") = CRow("已收款")
            row("未收款") = CRow("未收款")
            Forms("添加收款").Close()
        End If
    End Sub

    ''' <summary>
    ''' Filters 收款管理 so that the column picked in ComboBox1 equals TextBox1. An empty box turns
    ''' ApplyFilter off and leaves Filter as Nothing, which the final &gt; "" test treats as empty,
    ''' so no filter is set. A column that is not listed does nothing.
    ''' </summary>
    Public Sub Click_d5fee63c(ByVal e As Foxtable.ControlEventArgs)
        Dim Filter As String
        Dim FieldName As String
        FieldName = e.Form.Controls("ComboBox1").value
        Select Case FieldName

            Case "客户编号"
                If e.Form.Controls("TextBox1").Value IsNot Nothing Then
                    Filter = "客户编号 = '" & e.Form.Controls("TextBox1").Value & "'"
                Else
                    Tables("收款管理").ApplyFilter = False
                End If

            Case "合同编号"
                If e.Form.Controls("TextBox1").Value IsNot Nothing Then
                    Filter = "合同编号 = '" & e.Form.Controls("TextBox1").Value & "'"
                Else
                    Tables("收款管理").ApplyFilter = False
                End If

            Case "维修单号"
                If e.Form.Controls("TextBox1").Value IsNot Nothing Then
                    Filter = "维修单号 = '" & e.Form.Controls("TextBox1").Value & "'"
                Else
                    Tables("收款管理").ApplyFilter = False
                End If

            Case "收款类型"
                If e.Form.Controls("TextBox1").Value IsNot Nothing Then
                    Filter = "收款类型 = '" & e.Form.Controls("TextBox1").Value & "'"
                Else
                    Tables("收款管理").ApplyFilter = False
                End If

            Case "收款人"
                If e.Form.Controls("TextBox1").Value IsNot Nothing Then
                    Filter = "收款人 = '" & e.Form.Controls("TextBox1").Value & "'"
                Else
                    Tables("收款管理").ApplyFilter = False
                End If

        End Select
        '应用筛选

        If Filter > "" Then
            Tables("收款管理").Filter = Filter
        End If
    End Sub

    Public Sub Click_de7780c1(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中收款纪录吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim rows As List(Of Foxtable.Row)
            rows = Tables("收款管理").GetCheckedRows()
            For Each row As Foxtable.Row In rows
                row.Delete()
            Next
        End If
    End Sub

    Public Sub Click_df30e7f0(ByVal e As Foxtable.ControlEventArgs)
        Dim Irow As Foxtable.Row
        Irow = Tables("收款管理").Current
        If Irow("是否结账") = False Then
            Forms("付款信息").Open(Int32.MaxValue, Int32.MaxValue)
        Else
            MessageBox.Show("本条信息已经结账!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Public Sub Click_e15c8a5f(ByVal e As Foxtable.ControlEventArgs)
        Tables("维修设备管理").Current.Reject()
        Forms("添加维修设备").Close()
    End Sub

    Public Sub Enter_e36b8df6(ByVal e As Foxtable.ControlEventArgs)
        CType(e.Form.Controls("ComboBox3"), WinForm.ComboBox).ComboList = DataTables("已售设备").GetComboListString("设备名称")
    End Sub

    ''' <summary>
    ''' Marks the current repair device 已完成 without saving it.
    ''' </summary>
    Public Sub Click_e7290c35(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Foxtable.Row
        row = Tables("维修设备管理").Current
        row("维修状态") = "已完成"
    End Sub

    Public Sub Click_e7b1feba(ByVal e As Foxtable.ControlEventArgs)
        Tables("客户信息").Current.Reject()
        Forms("添加客户").Close()
    End Sub

    ''' <summary>
    ''' Ticks each TreeView2 node whose Name appears in the comma-separated 用户 value of the 授权 row
    ''' for the selected node; a missing row or a null 用户 clears all ticks.
    ''' </summary>
    Public Sub AfterSelectNode_e9c07863(ByVal e As Foxtable.TreeViewEventArgs)
        Dim tvGroup As WinForm.TreeView
        tvGroup = CType(e.Form.Controls("TreeView1"), WinForm.TreeView)
        Dim tvUser As WinForm.TreeView
        tvUser = CType(e.Form.Controls("TreeView2"), WinForm.TreeView)
        Dim row As Foxtable.DataRow
        If e.Node.Level = 0 Then
            row = DataTables("授权").Find("分组名 = '" & e.Node.Name & "' And 子模块 Is Null")
        Else
            row = DataTables("授权").Find("分组名 = '" & e.Node.ParentNode.Name & "' And 子模块 = '" & e.Node.Name & "'")
        End If
        Dim users As New List(Of String)
        If row IsNot Nothing AndAlso row.IsNull("用户") = False Then
            users.AddRange(row("用户").Split(","))
        End If
        For Each nd As WinForm.TreeNode In tvUser.AllNodes
            nd.Checked = users.Contains(nd.Name)
        Next
    End Sub

    ''' <summary>
    ''' Renames groups and submodules, refusing empty text or a name already in use; setting
    ''' e.Cancel keeps the old text.
    ''' </summary>
    Public Sub AfterEditNode_e9c07863(ByVal e As Foxtable.TreeNodeEditEventArgs)
        If e.NewText = "" Then
            e.Cancel = True '文本不能为空
        ElseIf e.Node.Level = 0 Then '编辑的是分组节点
            Dim DataTable As Foxtable.DataTable
            DataTable = DataTables("授权")
            Dim row As Foxtable.DataRow
            row = DataTable.Find("分组名 = '" & e.NewText & "' And 子模块 Is Null")
            If row IsNot Nothing Then '更改后的名称已经存在了
                MessageBox.Show("此模块已经存在!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            Else '更改行数据
                ' After a group rename, every row of that group and the node's Name are updated
                ' together, so later Name-based lookups still find the rows.
                For Each row In DataTable.Select("分组名 = '" & e.Node.Name & "'")
                    row("分组名") = e.NewText
                Next
                e.Node.Name = e.NewText
            End If
        ElseIf e.Node.Level = 1 Then '编辑的是子模块节点
            Dim DataTable As Foxtable.DataTable
            DataTable = GlobalProperties.DataTables("授权")
            Dim GroupName As String
            GroupName = e.Node.ParentNode.Name
            Dim row As Foxtable.DataRow
            ' The duplicate check looks only inside the same group, so two groups may use the same
            ' submodule name.
            row = DataTable.Find("分组名 = '" & GroupName & "' And 子模块 = '" & e.NewText & "'")
            If row IsNot Nothing Then '更改后的名称已经存在了
                MessageBox.Show("此子模块已经存在!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            Else '更改行数据
                ' The row is found by the node's old Name, then both the row and the node take the
                ' new text.
                row = DataTable.Find("分组名 = '" & GroupName & "' And 子模块  = '" & e.Node.Name & "'")
                row("子模块") = e.NewText
                e.Node.Name = e.NewText
            End If
        End If

    End Sub

    Public Sub NodeMouseDoubleClick_e9c07863(ByVal e As Foxtable.TreeViewEventArgs)
        Dim tv As WinForm.TreeView
        tv = CType(e.Sender, WinForm.TreeView)
        tv.Select()
    End Sub

    ''' <summary>
    ''' Enter strips the "←" marker that Leave appends to the selected node's Text, so the selection
    ''' stays visible while focus is elsewhere. Lookups use Name, so the marker never reaches 授权.
    ''' </summary>
    Public Sub Enter_e9c07863(ByVal e As Foxtable.ControlEventArgs)
        Dim tv As WinForm.TreeView = e.Sender
        Dim tn As WinForm.TreeNode
        tn = tv.SelectedNode
        If tn IsNot Nothing Then
            tn.Text = tn.Text.Trim("←")
        End If
    End Sub

    Public Sub Leave_e9c07863(ByVal e As Foxtable.ControlEventArgs)
        Dim tv As WinForm.TreeView = e.Sender
        Dim tn As WinForm.TreeNode
        tn = tv.SelectedNode
        If tn IsNot Nothing Then
            tn.Text = tn.Text & "←"
        End If
    End Sub

    ''' <summary>
    ''' Groups 收款管理 by 收款类型 with Sum subtotals, then rewrites each group row's caption with sums of
    ''' 本次收款 split by 是否结账. StopRedraw and ResumeRedraw bracket the work so the grid repaints once.
    ''' </summary>
    Public Sub Click_e9fee5e1(ByVal e As Foxtable.ControlEventArgs)
        Dim table As Foxtable.Table
        table = Tables("收款管理")
        table.StopRedraw()
        table.SubtotalGroups.Clear() '清除之前的分组
        table.GroupAboveData = False
        table.TreeVisible = False
        '生成一个分组
        Dim sg As New Foxtable.SubtotalGroup()
        sg.Aggregate = Foxtable.AggregateEnum.Sum
        sg.GroupOn = "收款类型"
        sg.Caption = "{0}"
        table.SubtotalGroups.Add(sg)
        '执行分组
        table.Subtotal(False)
        Dim row As Foxtable.Row
        ' Count(True) and Rows(i, True) include the group rows that Subtotal inserted.
        For i As Integer = 0 To table.Rows.Count(True) - 1
            row = table.Rows(i, True)
            If row.IsGroup Then
                Dim whe, s As String
                ' The type is read for the filter before the caption overwrites it. Example: 维修收款
                ' with 500 settled and 200 unsettled gets a caption ending in 已收款总金额:500
                ' 未收款总金额:200 总金额:700.
                whe = "收款类型 = '" & row("收款类型") & "'"
                s = "  已收款总金额:" & table.Compute("Sum(本次收款)", whe & " And 是否结账 = True")
                s &= "  未收款总金额:" & table.Compute("Sum(本次收款)", whe & " And 是否结账 = False")
                s &= "  总金额:" & table.Compute("Sum(本次收款)", whe)
                row("收款类型") = "收款类型:" & row("收款类型") & s
            End If
        Next
        table.ResumeRedraw()
        table.ShowCell(table.Rows.Count(True) - 1, 0) '滚动到最后一行
    End Sub

    ''' <summary>
    ''' Filters 收款管理 on 是否结账 equal to the check box; the Boolean becomes True or False in the text,
    ''' so the filter is never empty.
    ''' </summary>
    Public Sub CheckedChanged_ebc050db(ByVal e As Foxtable.ControlEventArgs)
        Dim Filter As String
        Dim CheckBox As Boolean

        CheckBox = e.Form.Controls("CheckBox1").Checked
        Filter = Filter & "是否结账 = " & CheckBox
        '应用筛选
        If Filter > "" Then
            Tables("收款管理").Filter = Filter
        End If
    End Sub

    Public Sub Click_ec487424(ByVal e As Foxtable.ControlEventArgs)
        ' A new row needs a current customer to belong to.
        If Tables("客户信息").Current Is Nothing Then
            MessageBox.Show("确保客户信息选中个数为一个!!", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim sRow As Foxtable.Row
        sRow = Tables("维修单管理").AddNew()
        Dim vRow As Foxtable.Row
        vRow = Tables("客户信息").Current
        sRow("客户编号") = vRow("客户编号")
        ' 已收款 starts at 0 so that Click_b20bae40 can set 未收款 straight from 总金额.
        sRow("已收款") = 0
        Forms("添加维修单").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Click_ed2cc785(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中收款纪录吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim Rows As List(Of Foxtable.Row)
            Rows = Tables("收款管理").GetCheckedRows()
            For Each row As Foxtable.Row In Rows
                row.Delete()
            Next
        End If
    End Sub

    ''' <summary>
    ''' A repair device is saved only once 设备编号, 设备名称, 规格型号 and 维修状态 are all filled.
    ''' </summary>
    Public Sub Click_f6e33c6e(ByVal e As Foxtable.ControlEventArgs)
        '验证信息是否完整
        If Tables("维修设备管理").Current.IsNull("设备编号") Then
            MessageBox.Show("设备编号不能为空!")
        ElseIf Tables("维修设备管理").Current.IsNull("设备名称") Then
            MessageBox.Show("设备名称不能为空!")
        ElseIf Tables("维修设备管理").Current.IsNull("规格型号") Then
            MessageBox.Show("规格型号不能为空!")
        ElseIf Tables("维修设备管理").Current.IsNull("维修状态") Then
            MessageBox.Show("维修状态不能为空!")
        Else
            Tables("维修设备管理").Current.Save()
            Forms("添加维修设备").Close()
        End If
    End Sub

    Public Sub Click_f86424c2(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中设备吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim rows As List(Of Foxtable.Row)
            rows = Tables("已售设备").GetCheckedRows()
            For Each row As Foxtable.Row In rows
                row.Delete()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Deletes the ticked contract rows of 购买设备_Table2 after a Yes answer.
    ''' </summary>
    Public Sub Click_fce40f82(ByVal e As Foxtable.ControlEventArgs)
        Dim result As DialogResult
        result = MessageBox.Show("确定删除选中合同吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim rows As List(Of Foxtable.Row)
            rows = Tables("购买设备_Table2").GetCheckedRows()
            For Each row As Foxtable.Row In rows
                row.Delete()
            Next
        End If
    End Sub

    Public Sub Click_ffb12e0b(ByVal e As Foxtable.ControlEventArgs)
        Tables("收款管理").Current.Reject()
        Forms("添加收款").Close()
    End Sub

End Module 'UserCode
