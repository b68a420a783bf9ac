' The ribbon and context commands of 002_part.
Public Class RibbonTests

    ''' <summary>Every 002 handler that only forwards to a built-in command, and that command.</summary>
    Private Shared ReadOnly Forwarded As String() = (
            "Click_5c3a3803 Project.Initialize();Click_a26554fc Filter.ShowSameValues();Click_010b142a Filter.HideSameValues();Click_37ef00a2 Filter.StartsWith();" &
            "Click_a95d3671 Filter.StartsWith();Click_6e8138f0 Filter.NotStartsWith();Click_01a6ec36 Filter.NotLike();Click_b584797a Filter.Contains();" &
            "Click_e8603896 Filter.Like();Click_66901734 Filter.Like();Click_ff431eb0 Filter.UnFilter();Click_c91e5415 Filter.EndsWith();" &
            "Click_427a832a Filter.NotEndsWith();Click_a5238bf2 Filter.Between();Click_4aa5324d Filter.NotBetween();Click_d7983e1f Filter.Equal(False);" &
            "Click_a2ba0e57 Filter.Equal(False);Click_07c7b8e4 Filter.Unequal(False);Click_24489f11 Filter.Unequal(False);Click_09131e31 Filter.LessThan(False);" &
            "Click_1c3f2f2d Filter.NotLessThan(False);Click_2e948a35 Filter.MoreThan(False);Click_855fa5bb Filter.NotMoreThan(False);Click_cd34a8b8 Sort.UnSort();" &
            "Click_9d207ae2 Edit.Cut();Click_22a62da2 Column.UnHide();Click_0689ca55 Column.Hide();Click_d6dfacb6 Column.Freeze();" &
            "Click_2b3f7882 Column.UnFreeze();Click_a11f0116 Edit.Copy();Click_a48d3f28 Edit.Paste();Click_c9a169c5 Sort.Descending();" &
            "Click_34e172a3 Sort.Ascending();Click_caea4b81 Sort.Descending();Click_f88c2682 Sort.Ascending();Click_5171ddda Filter.UnFilter();" &
            "Click_76115782 Filter.NotEndsWith();Click_9f6e0777 Column.Lock();Click_7892dc22 Filter.EndsWith();Click_3b3d8be6 Filter.Contains();" &
            "Click_e234cf98 Filter.NotContains();Click_3baa61db Filter.NotLike();Click_f857c897 Filter.NotStartsWith();Click_dadda9af Filter.Values();" &
            "Click_51e43c95 Filter.Equal(True);Click_43e586d7 Filter.FilterBoolean(False);Click_853ee81c Column.UnLock();Click_c45e1070 Filter.FilterBoolean(True);" &
            "Click_e54f8720 Filter.Null();Click_4b7e2923 Filter.NotNull();Click_5c6a6b17 Filter.Unequal(True);Click_8b1749ae Filter.Advanced();" &
            "Click_f2f22877 Filter.NotContains();Click_37d2b341 Filter.FilterByMonth(10);Click_95f9f636 Filter.FilterByMonth(11);Click_93f424e6 Filter.FilterByMonth(12);" &
            "Click_cda48e11 Filter.FilterByMonth(3);Click_3433fe25 Filter.FilterByMonth(6);Click_2811ec57 Filter.FilterByMonth(4);Click_33be67ee Filter.FilterByMonth(5);" &
            "Click_f46dc653 Filter.FilterByMonth(8);Click_da81726c Filter.FilterByMonth(7);Click_b90df5c4 Filter.FilterByMonth(9);Click_120b6baf Filter.FilterByQuarter(1);" &
            "Click_cb0351a6 Filter.FilterByQuarter(2);Click_5d45a2f4 Filter.FilterByQuarter(3);Click_1952161a Filter.FilterByQuarter(4);Click_2433c211 Filter.FilterByMonth(1);" &
            "Click_d5b12f6c Filter.FilterByMonth(2);Click_1cc7ca93 Filter.SameYear();Click_4f1e3d8b Filter.SameQuarter();Click_e99f90aa Filter.SameMinute();" &
            "Click_792eb32d Filter.SameMonth();Click_0dc70a77 Filter.SameHour();Click_f2d46821 Filter.SameWeek();Click_0a0a0b43 Filter.SameDay();" &
            "Click_db097d23 Table.QuickMerge();Click_27fdd858 Project.QuickExport();Click_0ca82a43 Project.SwitchUser();Click_421538fe Project.Users()").Split(";"c)

    <Fact>
    Public Sub EachForwardingHandlerReachesItsBuiltInCommand()
        Dim s As New Session
        ' Each entry is a handler name and a command without spaces, separated by one space. Some
        ' commands, such as Filter.Like(), are reached from two handlers.
        For Each pair In Forwarded
            Dim words = pair.Split(" "c)
            ' Running a forwarding handler is expected to print only the call it makes, prefixed
            ' with Syscmd. and ended by a line break.
            Assert.Equal("Syscmd." & words(1) & vbLf, s.Run(words(0)))
        Next
    End Sub

    <Fact>
    Public Sub StatisticsAreBuiltByMonth()
        Dim s As New Session
        ' Each sample goes into both source tables: 维修单管理 gets the date and time, and 合同信息 only
        ' the date, the first ten characters.
        For Each row In {"2026-11-03 09:00 | 300 | 100 | 200", "2026-11-20 15:30 | 200 | 200 | 0", "2026-12-01 08:00 | 50 | 0 | 50"}
            Dim cells = row.Split({" | "}, StringSplitOptions.None)
            s.AddRow("维修单管理", "用户报修时间 " & cells(0), "总金额 " & cells(1), "已收款 " & cells(2), "未收款 " & cells(3))
            s.AddRow("合同信息", "签约日期 " & cells(0).Substring(0, 10), "总金额 " & cells(1), "已收款 " & cells(2), "未收款 " & cells(3))
        Next
        ' Statistics hold one row per year and month. November sums 300 + 200 = 500 total, 100 +
        ' 200 = 300 received and 200 + 0 = 200 open; December has only 50, 0 and 50.
        s.Run("Click_d473aadf")
        Assert.Equal("维修统计", MainTable.Name)
        Assert.Equal({"> 2026 | 11 | 500 | 300 | 200", "  2026 | 12 | 50 | 0 | 50"}, s.Rows("维修统计"))
        ' The sales statistics come from 合同信息 and give the same sums, since both tables got the
        ' same samples.
        s.Run("Click_104ae84c")
        Assert.Equal("销售统计", MainTable.Name)
        Assert.Equal({"> 2026 | 11 | 500 | 300 | 200", "  2026 | 12 | 50 | 0 | 50"}, s.Rows("销售统计"))
    End Sub

    <Fact>
    Public Sub CurrentCustomerIsDeletedAfterYesFromTheCustomerTableOnly()
        Dim s As New Session
        s.AddCustomers("C1", "C2")
        ' Clicked while 合同信息 is the current table, the delete button asks nothing.
        s.Run("table 合同信息", "Click_037952a9", "table 客户信息", "row 客户信息 0")
        Assert.Empty(s.Messages)
        ' The No keeps both customers. The Yes then deletes the current C1, and C2 becomes
        ' current.
        s.Answer(DialogResult.No, DialogResult.Yes)
        s.Run("Click_037952a9")
        Assert.Equal(2, s.Rows("客户信息").Length)
        s.Run("Click_037952a9")
        Assert.Equal({"确定删除该客户吗?", "确定删除该客户吗?"}, s.Messages)
        Assert.Equal({"> C2 | "}, s.Rows("客户信息"))
    End Sub

    <Fact>
    Public Sub DataFileIsBackedUpToTheChosenFile()
        Dim s As New Session
        s.AddCustomers("C1")
        ' Without a chosen target file, exactly one message is expected.
        s.Run("Click_9d85e653")
        Assert.Equal(1, s.Messages.Count)
        Dim backup = IO.Path.Combine(s.Folder, "backup.mdb")
        s.SaveAs = backup
        ' With a target set, the success message ends with the backup path, and the backup's text
        ' equals the data file's.
        s.Run("Click_9d85e653")
        Assert.Equal("备份数据保存成功!" & backup, s.Messages.Last())
        Assert.Equal(IO.File.ReadAllText(IO.Path.Combine(s.Folder, "设备管理.mdb")), IO.File.ReadAllText(backup))
    End Sub

    <Fact>
    Public Sub ReloadDropsUnsavedEdits()
        Dim s As New Session
        s.AddCustomers("C1")
        ' The type set on C1 is not saved, so after Click_36e502ee the row shows it empty again.
        s.Run("set 客户信息 客户类型 企业", "Click_36e502ee")
        Assert.Equal({"> C1 | "}, s.Rows("客户信息"))
    End Sub

    <Fact>
    Public Sub FilterMenuFollowsTheSelectedColumnAndCell()
        Dim s As New Session
        s.AddRow("收款管理", "收款人 ABC", "收款日期 2026-12-01", "本次收款 500", "是否结账 True")
        s.AddRow("维修单管理", "用户报修时间 2026-12-01 10:00")
        ' Selects a column by table and name, runs the given MouseEnter handler on form Filter and
        ' returns the form's printed state, one entry per menu item with its text and visibility.
        Dim menu = Function(column As String, handler As String) s.Run("col " & column, handler & " Filter", "show Filter")
        ' Single quotes in an expected item stand for double quotes, so 'ABC' expects a text value
        ' shown in double quotes, while numbers and dates are shown bare.
        Dim expect = Sub(shown As String, items As String())
                         For Each item In items
                             Assert.Contains(item.Replace("'", """"), shown)
                         Next
                     End Sub
        ' A number column shows the current cell's value in the compare items and offers the
        ' number filter, hiding the text and True/False filters.
        expect(menu("收款管理 本次收款", "MouseEnter_5ae1363b"), {"Equal '等于 500' visible=True", "Less '小于 500' visible=True", "MoreOrEqual '不小于 500' visible=True",
               "ValueFilter '数值筛选' visible=True", "StringFilter '文本筛选' visible=False", "FilterTrue '筛选为True' visible=False"})
        ' A text column quotes the value, offers the text filter and the empty check, and hides
        ' number compares.
        expect(menu("收款管理 收款人", "MouseEnter_5ae1363b"), {"Equal '等于 'ABC'' visible=True", "Less '小于 500' visible=False", "StringFilter '文本筛选' visible=True", "Null '为空' visible=True"})
        ' A Boolean column hides the value and empty items and offers True and False; the Equal
        ' text is left from the previous column.
        expect(menu("收款管理 是否结账", "MouseEnter_5ae1363b"), {"Equal '等于 'ABC'' visible=False", "Null '为空' visible=False", "FilterTrue '筛选为True' visible=True", "FilterFalse '筛选为False' visible=True"})
        ' A date column words compares as earlier/not earlier, calls the filter a date filter and
        ' offers periods down to the day but not the hour.
        expect(menu("收款管理 收款日期", "MouseEnter_5ae1363b"), {"Less '早于 2026-12-01' visible=True", "ValueFilter '日期筛选' visible=True", "Period '时段' visible=True", "Day '同一天' visible=True", "Hour '同一小时' visible=False"})
        ' A column holding a time of day hides the period and day items and offers the same
        ' minute.
        expect(menu("维修单管理 用户报修时间", "MouseEnter_5ae1363b"), {"Equal '等于 2026-12-01 10:00' visible=True", "Period '时段' visible=False", "Day '同一天' visible=False", "Minute '同一分钟' visible=True"})
        ' With no current row, the second handler shows the compare items without a value, ending
        ' in '...'.
        s.Run("row 维修单管理 -1")
        expect(menu("维修单管理 用户报修时间", "MouseEnter_230415c0"), {"Less '早于...' visible=True", "MoreOrEqual '不早于...' visible=True"})
        ' On the number column with no current row, every listed item is hidden, the separator
        ' included, while item texts left by earlier calls remain.
        expect(menu("维修单管理 总金额", "MouseEnter_5ae1363b"), {"Equal '等于 2026-12-01 10:00' visible=False", "Less '早于...' visible=False", "SamePeriod '相同时段' visible=False", "Period '时段' visible=False", "Separator visible=False"})
        expect(menu("维修单管理 总金额", "MouseEnter_230415c0"), {"Less '小于...' visible=False"})
    End Sub

End Class
