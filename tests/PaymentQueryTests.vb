' The payment query form 收款查询 and the form 付款信息.
Public Class PaymentQueryTests

    ''' <summary>
    ''' Date relative to today as yyyy-MM-dd, e.g. -1 gives yesterday, so the rows below are due or
    ''' not yet due whatever day the tests run.
    ''' </summary>
    Private Shared Function Day(ByVal offset As Integer) As String
        Return Date.Today.AddDays(offset).ToString("yyyy-MM-dd")
    End Function

    ''' <summary>Settled 300 and unsettled 200 of sales, unsettled 50 due today and 70 later of repairs.</summary>
    Private Shared Function WithPayments() As Session
        Dim s As New Session
        s.AddRow("收款管理", "合同编号 H1", "客户编号 C1", "收款类型 销售收款", "收款日期 " & Day(-1), "本次收款 300", "是否结账 True")
        s.AddRow("收款管理", "合同编号 H1", "客户编号 C1", "收款类型 销售收款", "收款日期 " & Day(3), "本次收款 200", "收款次数 2")
        s.AddRow("收款管理", "维修单号 W1", "客户编号 C2", "收款类型 维修收款", "收款日期 " & Day(0), "本次收款 50", "收款次数 1")
        s.AddRow("收款管理", "维修单号 W1", "客户编号 C2", "收款类型 维修收款", "收款日期 " & Day(10), "本次收款 70")
        Return s
    End Function

    ''' <summary>
    ''' Rows print as a two-character mark such as '&gt; ' followed by cells joined by ' | '. The
    ''' mark is cut off and the cell at index is taken, where 3 is 收款类型, 9 is 本次收款 and 11 is 是否结账 in
    ''' the order that 'show 收款管理' prints.
    ''' </summary>
    Private Shared Function Column(ByVal s As Session, ByVal table As String, ByVal index As Integer) As String()
        Return s.Rows(table).Select(Function(l) l.Substring(2).Split({" | "}, StringSplitOptions.None)(index)).ToArray()
    End Function

    <Fact>
    Public Sub DuePaymentsAreCountedAndShown()
        Dim s = WithPayments()
        ' After loading, TextBox2 is expected to show 2 while all four rows are still listed;
        ' Click_b8c2ba01 then makes 收款管理 the main table and leaves only the 50 due today.
        s.Run("AfterLoad_c52dd238 设备维修", "Click_dfe4ebdc", "AfterLoad_4ea68ea1 收款查询")
        Assert.Contains("TextBox2 = 2", s.Run("show 收款查询"))
        Assert.Equal(4, s.Rows("收款管理").Length)
        s.Run("Click_b8c2ba01 收款查询")
        Assert.Equal("收款管理", MainTable.Name)
        Assert.Equal({"50"}, Column(s, "收款管理", 9))
        ' With the 销售收款 type filter applied first, the same button is expected to show both sales
        ' rows, 300 and 200.
        s.Run("row 收款管理 0", "set 收款管理 是否结账 True", "value 收款查询 ComboBox1 收款类型", "value 收款查询 TextBox1 销售收款", "Click_d5fee63c 收款查询", "Click_b8c2ba01 收款查询")
        Assert.Equal({"300", "200"}, Column(s, "收款管理", 9))
    End Sub

    <Fact>
    Public Sub PaymentsAreFilteredByColumnAndBySettlement()
        Dim s = WithPayments()
        For Each field In {"客户编号 C2", "合同编号 H1", "维修单号 W1", "收款人 王", "收款类型 维修收款"}
            ' Before each filter the first shown row gets 收款人 王, so the 收款人 filter has a match.
            ' Each field holds a column name and a value split at the space.
            s.Run("row 收款管理 0", "set 收款管理 收款人 王", "value 收款查询 ComboBox1 " & field.Split(" "c)(0), "value 收款查询 TextBox1 " & field.Split(" "c)(1), "Click_d5fee63c 收款查询")
            ' A trailing space is added to the row so the value is matched as a whole cell even
            ' when it is the last cell.
            Assert.All(s.Rows("收款管理"), Sub(l) Assert.Contains(" " & field.Split(" "c)(1) & " ", l & " "))
        Next
        ' Only the two 维修收款 rows pass the last filter of the loop.
        Assert.Equal(2, s.Rows("收款管理").Length)
        ' An empty TextBox1 lifts the filter and all four rows come back.
        s.Run("value 收款查询 TextBox1", "Click_d5fee63c 收款查询")
        Assert.Equal(4, s.Rows("收款管理").Length)
        ' Ticking CheckBox1 shows only the settled 300; clearing it shows only the unsettled 200,
        ' 50 and 70.
        s.Run("value 收款查询 CheckBox1 True", "CheckedChanged_ebc050db 收款查询 CheckBox1")
        Assert.Equal({"300"}, Column(s, "收款管理", 9))
        s.Run("value 收款查询 CheckBox1 False", "CheckedChanged_ebc050db 收款查询 CheckBox1")
        Assert.Equal({"200", "50", "70"}, Column(s, "收款管理", 9))
    End Sub

    <Fact>
    Public Sub PaymentTotalsAreGroupedByType()
        Dim s = WithPayments()
        ' Grouping puts each type's rows before a summary row whose 收款类型 cell holds the sums and
        ' whose 本次收款 holds the total. Sales give 300 settled plus 200 unsettled, 500 in all;
        ' repairs have no settled sum and 50 + 70 = 120.
        s.Run("Click_e9fee5e1 收款查询")
        Assert.Equal({"销售收款", "销售收款", "收款类型:销售收款  已收款总金额:300  未收款总金额:200  总金额:500", "维修收款", "维修收款", "收款类型:维修收款  已收款总金额:  未收款总金额:120  总金额:120"}, Column(s, "收款管理", 3))
        Assert.Equal({"300", "200", "500", "50", "70", "120"}, Column(s, "收款管理", 9))
        ' Summary rows print with a '=' mark, one per type.
        Assert.Equal(2, s.Rows("收款管理").Count(Function(l) l.StartsWith("=")))
    End Sub

    <Fact>
    Public Sub PaymentIsPostedToItsContractOrRepairOrder()
        Dim s = WithPayments()
        s.AddRow("合同信息", "合同编号 H1", "客户编号 C1", "总金额 1000", "已收款 200", "未收款 800")
        ' Row 0 is already settled, so posting it only gives the message; row 1 is then given a
        ' payment of 300.
        s.Run("row 收款管理 0", "Click_df30e7f0 收款查询", "row 收款管理 1", "set 收款管理 本次收款 300")
        Assert.Equal({"本条信息已经结账!!"}, s.Messages)
        Assert.Equal("opened 付款信息" & vbLf & "closed 付款信息" & vbLf, s.Run("Click_df30e7f0 收款查询", "Click_33dc1cfa 付款信息"))
        ' The contract had 200 received of 1000. Posting 300 makes 500 received and 1000 - 500 =
        ' 500 open, and the payment row takes those sums, keeps 收款次数 2 and becomes settled.
        Assert.Equal({"> H1 | C1 |  | 1000 | 500 | 500"}, s.Rows("合同信息"))
        Assert.EndsWith("| 500 | 500 | 300 | 2 | True", s.Rows("收款管理")(1))
        s.Run("row 收款管理 2", "Click_33dc1cfa 付款信息")
        ' Without a repair order W1 the payment cannot be posted, and the contract stays as it
        ' was.
        Assert.Equal("没有此维修记录,情查询维修单和销售单!", s.Messages.Last())
        Assert.Equal({"> H1 | C1 |  | 1000 | 500 | 500"}, s.Rows("合同信息"))
        s.AddRow("维修单管理", "维修单号 W1", "总金额 300", "已收款 0", "未收款 300")
        s.Run("row 收款管理 2", "Click_33dc1cfa 付款信息")
        ' Once order W1 with total 300 exists, the 50 payment gives 50 received and 250 open.
        Assert.Equal({"> W1 |  |  | 300 | 50 | 250"}, s.Rows("维修单管理"))
        ' Only the 70 row is still unsettled.
        Assert.Equal({"True", "True", "True", "False"}, Column(s, "收款管理", 11))
    End Sub

    <Fact>
    Public Sub TickedPaymentsAreDeletedAfterYes()
        Dim s = WithPayments()
        s.Run("Click_e9fee5e1 收款查询")
        ' Answers are used in order, one per confirmation. The first No keeps the ticked row, and
        ' each following Yes deletes one.
        s.Answer(DialogResult.No, DialogResult.Yes, DialogResult.Yes, DialogResult.Yes)
        For Each handler In {"Click_c68a4fb4", "Click_c68a4fb4", "Click_de7780c1", "Click_ed2cc785"}
            s.Run("check 收款管理 0", handler & " 收款查询")
        Next
        Assert.Equal(4, s.Messages.Where(Function(m) m = "确定删除选中收款纪录吗?").Count())
        ' Three payment rows (300, 200 and 50) are gone, while the 70 and both summary rows stay.
        Assert.Equal({"500", "70", "120"}, Column(s, "收款管理", 9))
    End Sub

End Class
