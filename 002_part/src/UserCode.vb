' Handles ribbon button, context menu and menu hover events for a Foxtable project. Most handlers
' forward straight to a built-in Syscmd command for filtering, sorting, column state, editing or
' project actions. A few do more: they back up the project's Access file, build monthly group
' statistics tables, add or delete customer rows behind a form, and reload the current table. Two
' MouseEnter handlers relabel and show or hide filter menu items before the menu opens, based on
' the selected column's type and the current cell's value. Option Compare Text makes every =
' string comparison here case-insensitive, including the main table name checks.
Option Compare Text
Imports Foxtable

''' <summary>
''' Each handler takes the event args Foxtable passes for its control type. Only the two MouseEnter
''' handlers read e; every Click handler ignores it.
''' </summary>
Public Module UserCode
    Public Sub Click_cc943615(ByVal e As Foxtable.RibbonButtonEventArgs)
        '注册加密
        GlobalProperties.Forms("授权").Open()
    End Sub
    Public Sub Click_5c3a3803(ByVal e As Foxtable.RibbonButtonEventArgs)
        '初始化窗体
        Syscmd.Project.Initialize()
    End Sub
    Public Sub Click_a26554fc(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.ShowSameValues()
    End Sub

    Public Sub Click_010b142a(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.HideSameValues()
    End Sub

    ''' <summary>
    ''' Several commands have both a ribbon handler (RibbonButtonEventArgs) and a context menu
    ''' handler (ContextCommandEventArgs) that make the same call, such as StartsWith here and at
    ''' the next handler. Changing one entry point leaves its twin unchanged.
    ''' </summary>
    Public Sub Click_37ef00a2(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_开头是
        Syscmd.Filter.StartsWith()
    End Sub

    Public Sub Click_a95d3671(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Filter.StartsWith()
    End Sub

    Public Sub Click_6e8138f0(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotStartsWith()
    End Sub

    Public Sub Click_01a6ec36(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_不类似
        Syscmd.Filter.NotLike()
    End Sub

    Public Sub Click_b584797a(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_包含
        Syscmd.Filter.Contains()
    End Sub

    Public Sub Click_e8603896(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_类似
        Syscmd.Filter.Like()
    End Sub

    Public Sub Click_66901734(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Like()
    End Sub

    Public Sub Click_ff431eb0(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_撤销永久筛选
        Syscmd.Filter.UnFilter()
    End Sub

    Public Sub Click_c91e5415(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.EndsWith()
    End Sub

    Public Sub Click_427a832a(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotEndsWith()
    End Sub

    Public Sub Click_a5238bf2(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_介于
        Syscmd.Filter.Between()
    End Sub

    Public Sub Click_4aa5324d(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_不介于
        Syscmd.Filter.NotBetween()
    End Sub

    ''' <summary>
    ''' This handler and the next one make the identical Equal(False) call from two ribbon buttons.
    ''' </summary>
    Public Sub Click_d7983e1f(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub Click_a2ba0e57(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_等于..
        Syscmd.Filter.Equal(False)
    End Sub

    Public Sub Click_07c7b8e4(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub Click_24489f11(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.Unequal(False)
    End Sub

    Public Sub Click_09131e31(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.LessThan(False)
    End Sub

    Public Sub Click_1c3f2f2d(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotLessThan(False)
    End Sub

    Public Sub Click_2e948a35(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.MoreThan(False)
    End Sub

    Public Sub Click_855fa5bb(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.NotMoreThan(False)
    End Sub

    Public Sub Click_cd34a8b8(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.UnSort()
    End Sub

    Public Sub Click_9d207ae2(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Edit.Cut()
    End Sub

    Public Sub Click_22a62da2(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.UnHide()
    End Sub

    Public Sub Click_0689ca55(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Hide()
    End Sub

    Public Sub Click_d6dfacb6(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Freeze()
    End Sub

    Public Sub Click_2b3f7882(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.UnFreeze()
    End Sub

    Public Sub Click_a11f0116(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Edit.Copy()
    End Sub

    Public Sub Click_a48d3f28(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Edit.Paste()
    End Sub

    ''' <summary>
    ''' Descending and Ascending are each bound to two context commands: this pair and the pair that
    ''' follows.
    ''' </summary>
    Public Sub Click_c9a169c5(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Descending()
    End Sub

    Public Sub Click_34e172a3(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Ascending()
    End Sub
    Public Sub Click_caea4b81(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Descending()
    End Sub
    Public Sub Click_f88c2682(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Sort.Ascending()
    End Sub

    Public Sub Click_5171ddda(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_取消筛选
        Syscmd.Filter.UnFilter()
    End Sub

    Public Sub Click_76115782(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_不以..结尾
        Syscmd.Filter.NotEndsWith()
    End Sub

    Public Sub Click_9f6e0777(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.Lock()
    End Sub

    Public Sub Click_7892dc22(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_以..结尾
        Syscmd.Filter.EndsWith()
    End Sub

    Public Sub Click_3b3d8be6(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_包含
        Syscmd.Filter.Contains()
    End Sub
    Public Sub Click_e234cf98(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_不包含
        Syscmd.Filter.NotContains()
    End Sub
    Public Sub Click_3baa61db(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_不类似
        Syscmd.Filter.NotLike()
    End Sub

    Public Sub Click_f857c897(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_不以..开头
        Syscmd.Filter.NotStartsWith()
    End Sub

    Public Sub Click_dadda9af(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_选择性筛选
        Syscmd.Filter.Values()
    End Sub

    ''' <summary>
    ''' The context menu "only filter" entries pass True to Equal and Unequal, while the ribbon
    ''' equal and unequal buttons above pass False.
    ''' </summary>
    Public Sub Click_51e43c95(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_只筛选=..
        Syscmd.Filter.Equal(True)
    End Sub

    Public Sub Click_43e586d7(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_只筛选FALSE
        Syscmd.Filter.FilterBoolean(False)
    End Sub

    Public Sub Click_853ee81c(ByVal e As Foxtable.ContextCommandEventArgs)
        Syscmd.Column.UnLock()
    End Sub

    Public Sub Click_c45e1070(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_只筛选TRUE
        Syscmd.Filter.FilterBoolean(True)
    End Sub

    Public Sub Click_e54f8720(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_只筛选空白项
        Syscmd.Filter.Null()
    End Sub

    Public Sub Click_4b7e2923(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_只筛选非空白项
        Syscmd.Filter.NotNull()
    End Sub

    Public Sub Click_5c6a6b17(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_只筛选不等于
        Syscmd.Filter.Unequal(True)
    End Sub

    Public Sub Click_8b1749ae(ByVal e As Foxtable.ContextCommandEventArgs)
        '永久筛选_自定义筛选
        Syscmd.Filter.Advanced()
    End Sub
    Public Sub Click_9d85e653(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Builds the suggested backup file name from today's date and the current time. For
        ' example, 2014-03-08 at 10:04:49 gives "20140308" and "100449".
        Dim saveDate As Date = Date.Today
        Dim dateText As String = Format(saveDate, "yyyyMMdd")
        Dim saveDate_Time As Date = Date.Now
        Dim stringTime As String = Format(saveDate_Time, "HHmmss")

        Dim fs As New SaveFileDialog()
        fs.Filter = ("Access文件|*.mdb")
        ' The backup source is always 设备管理.mdb in the project folder; the copy fails if that file
        ' is not there.
        Dim fileName As String = GlobalProperties.ProjectPath & "设备管理.mdb"

        'Windows通用路径分隔符-”\“、文件保存的时间、采用时间加数字命名.mdb 
        Dim DataPath As String = "\" & dateText & "-" & stringTime & ".mdb"
        ' The suggested name is the two stamps joined by "-" with a leading "\", so the dialog
        ' starts with "\20140308-100449.mdb". The user may change the name or folder before
        ' saving.
        fs.FileName = DataPath 'A:\20140308-100449.mdb
        If fs.ShowDialog() = DialogResult.OK Then '显示对话框,提示  
            ' The third argument True overwrites an existing file at the chosen path. If the
            ' dialog is cancelled, nothing is copied and no message appears.
            GlobalProperties.FileSys.CopyFile(fileName, fs.FileName, True)
            MessageBox.Show("备份数据保存成功!" & fs.FileName)
        End If
    End Sub

    Public Sub Click_f2f22877(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_不包含
        Syscmd.Filter.NotContains()
    End Sub

    ''' <summary>
    ''' Each month handler passes a fixed month number 1–12 and each quarter handler a number 1–4.
    ''' The handlers do not appear in calendar order, so check the number passed rather than the
    ''' position.
    ''' </summary>
    Public Sub Click_37d2b341(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_10月份
        Syscmd.Filter.FilterByMonth(10)
    End Sub

    Public Sub Click_95f9f636(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_11月份
        Syscmd.Filter.FilterByMonth(11)
    End Sub

    Public Sub Click_93f424e6(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_12月份
        Syscmd.Filter.FilterByMonth(12)
    End Sub

    Public Sub Click_cda48e11(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_3月份
        Syscmd.Filter.FilterByMonth(3)
    End Sub

    Public Sub Click_3433fe25(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_6月份
        Syscmd.Filter.FilterByMonth(6)
    End Sub

    Public Sub Click_2811ec57(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_4月份
        Syscmd.Filter.FilterByMonth(4)
    End Sub

    Public Sub Click_33be67ee(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_5月份
        Syscmd.Filter.FilterByMonth(5)
    End Sub

    Public Sub Click_f46dc653(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_8月份
        Syscmd.Filter.FilterByMonth(8)
    End Sub

    Public Sub Click_da81726c(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_7月份
        Syscmd.Filter.FilterByMonth(7)
    End Sub

    Public Sub Click_b90df5c4(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_9月份
        Syscmd.Filter.FilterByMonth(9)
    End Sub

    Public Sub Click_120b6baf(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_第一季度
        Syscmd.Filter.FilterByQuarter(1)
    End Sub

    Public Sub Click_cb0351a6(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_第二季度
        Syscmd.Filter.FilterByQuarter(2)
    End Sub

    Public Sub Click_5d45a2f4(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_第三季度
        Syscmd.Filter.FilterByQuarter(3)
    End Sub

    Public Sub Click_1952161a(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_第四季度
        Syscmd.Filter.FilterByQuarter(4)
    End Sub

    Public Sub Click_2433c211(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_第一月份
        Syscmd.Filter.FilterByMonth(1)
    End Sub

    Public Sub Click_d5b12f6c(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_第二月份
        Syscmd.Filter.FilterByMonth(2)
    End Sub

    Public Sub Click_1cc7ca93(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_同一年
        Syscmd.Filter.SameYear()
    End Sub
    Public Sub Click_4f1e3d8b(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.SameQuarter()
    End Sub
    Public Sub Click_e99f90aa(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.SameMinute()

    End Sub

    Public Sub Click_792eb32d(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_同一月
        Syscmd.Filter.SameMonth()
    End Sub
    Public Sub Click_0dc70a77(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Filter.SameHour()

    End Sub

    Public Sub Click_f2d46821(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_同一周
        Syscmd.Filter.SameWeek()
    End Sub

    Public Sub Click_0a0a0b43(ByVal e As Foxtable.RibbonButtonEventArgs)
        '永久筛选_同一天
        Syscmd.Filter.SameDay()
    End Sub
    Public Sub Click_db097d23(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Table.QuickMerge()
    End Sub

    Public Sub Click_27fdd858(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.QuickExport()
    End Sub
    Public Sub Click_0ca82a43(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.SwitchUser()
    End Sub
    Public Sub Click_421538fe(ByVal e As Foxtable.RibbonButtonEventArgs)
        Syscmd.Project.Users()
    End Sub

    ''' <summary>
    ''' The builder reads rows from 维修单管理 and names its output 维修统计. The same name is used below to
    ''' fetch the built table as the main table, so the two strings must stay equal.
    ''' </summary>
    Public Sub Click_d473aadf(ByVal e As Foxtable.RibbonButtonEventArgs)
        '代码内容
        '创建一个分组表生成器，自动生成分组结构
        Dim tableBuilder As New GroupTableBuilder("维修统计", GlobalProperties.DataTables("维修单管理"))
        '按照年月分组，汇总总的金额、已收款和未收款
        tableBuilder.Groups.AddDef("用户报修时间", "月")

        ' The three total columns must be columns of the source table. The same three columns are
        ' totalled in the sales statistics handler below.
        tableBuilder.Totals.AddDef("总金额")
        tableBuilder.Totals.AddDef("已收款")
        tableBuilder.Totals.AddDef("未收款")
        '创建分组表
        tableBuilder.Build()
        '如果需要在表格界面显示，请设置主表
        GlobalProperties.MainTable = GlobalProperties.Tables("维修统计")
    End Sub
    ''' <summary>
    ''' This is the same pattern as the repair statistics, but it groups 合同信息 by 签约日期 per month and
    ''' names the result 销售统计, which again must match the later Tables lookup.
    ''' </summary>
    Public Sub Click_104ae84c(ByVal e As Foxtable.RibbonButtonEventArgs)
        '代码内容
        '创建一个分组表生成器，自动生成分组结构
        Dim tableBuilder As New GroupTableBuilder("销售统计", GlobalProperties.DataTables("合同信息"))
        '按照年月分组，汇总总的金额、已收款和未收款
        tableBuilder.Groups.AddDef("签约日期", "月")

        tableBuilder.Totals.AddDef("总金额")
        tableBuilder.Totals.AddDef("已收款")
        tableBuilder.Totals.AddDef("未收款")
        '创建分组表
        tableBuilder.Build()
        '如果需要在表格界面显示，请设置主表
        GlobalProperties.MainTable = GlobalProperties.Tables("销售统计")
    End Sub
    ''' <summary>
    ''' A new row is added to 客户信息 before the form opens, so each click adds a row even if the form
    ''' is then closed without entering data.
    ''' </summary>
    Public Sub Click_b8a78cfd(ByVal e As Foxtable.RibbonButtonEventArgs)
        '创建添加客户窗体
        GlobalProperties.Tables("客户信息").AddNew()
        ' Opens the customer entry form after the row exists.
        GlobalProperties.Forms("添加客户").Open()
    End Sub
    Public Sub Click_dfe4ebdc(ByVal e As Foxtable.RibbonButtonEventArgs)
        '打开收款查询
        GlobalProperties.Forms("收款查询").Open()
    End Sub

    Public Sub Click_4e23418a(ByVal e As Foxtable.RibbonButtonEventArgs)
        GlobalProperties.Forms("系统注册").Open()
    End Sub
    ''' <summary>
    ''' 删除当前数据
    ''' </summary>
    Public Sub Click_037952a9(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Deletion is offered only while the main table is 客户信息; for any other main table the
        ' click does nothing and no prompt is shown.
        If GlobalProperties.MainTable.Name = "客户信息" Then
            Dim result = MessageBox.Show("确定删除该客户吗?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' AndAlso checks Yes first and then that a current row exists. Answering Yes with no
            ' current row deletes nothing.
            If result = DialogResult.Yes AndAlso GlobalProperties.Tables("客户信息").Current IsNot Nothing Then
                GlobalProperties.Tables("客户信息").Current.Delete()
            End If
        End If
    End Sub


    ''' <summary>
    ''' 添加设备
    ''' </summary>
    Public Sub Click_f7743a62(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The device purchase form opens only when 客户信息 is the main table; otherwise the click is
        ' silently ignored.
        If GlobalProperties.MainTable.Name = "客户信息" Then

            GlobalProperties.Forms("购买设备").Open()
        End If
    End Sub
    Public Sub Click_eba42b64(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' Applies the same main table check as the purchase handler before opening the repair
        ' form.
        If GlobalProperties.MainTable.Name = "客户信息" Then
            '报修
            GlobalProperties.Forms("设备维修").Open()

        End If
    End Sub

    Public Sub Click_36e502ee(ByVal e As Foxtable.ContextCommandEventArgs)
        ' Reloads the data of the table the user is working in, but only when it is not a relation
        ' table; for relation tables the click has no effect.
        Dim curTable As Table = GlobalProperties.CurrentTable
        If Not curTable.IsRelation Then
            curTable.DataTable.Load(True)
        End If
    End Sub

    ''' <summary>
    ''' Process.Start with a protocol URI hands the string to whichever program is registered for
    ''' that scheme on the machine.
    ''' </summary>
    Public Sub Click_c25007be(ByVal e As Foxtable.RibbonButtonEventArgs)
        '打开聊天对话窗口
        System.Diagnostics.Process.Start("tencent://Message/?Uin=123456789 websiteName=q-zone.qq.com&Menu=yes")

    End Sub
    ''' <summary>
    ''' Runs when the pointer enters the comparison filter menu. It rewrites the four comparison
    ''' captions to suit the selected column's type.
    ''' </summary>
    Public Sub MouseEnter_230415c0(ByVal e As RibbonMenuButtonEventArgs)
        Dim curTable As Table = GlobalProperties.CurrentTable

        Dim menu = e.MenuButton

        ' The column is the one at the table's selected column index, ColSel.
        Dim col = curTable.Cols(curTable.ColSel)
        '调整按钮的文字
        Dim buttonLess = DirectCast(menu.Items("Less"), RibbonMenu.Button) '永久筛选_小于..
        Dim buttonLessOrEqual = DirectCast(menu.Items("LessOrEqual"), RibbonMenu.Button) '永久筛选_小于或等于..
        Dim buttonMore = DirectCast(menu.Items("More"), RibbonMenu.Button) '永久筛选_大于..
        Dim buttonMoreOrEqual = DirectCast(menu.Items("MoreOrEqual"), RibbonMenu.Button) '永久筛选_大于或等于..

        ' Date columns get earlier/later wording and numeric columns get less/more wording. Other
        ' column types keep whatever caption the buttons last had, because these texts persist
        ' between openings.
        If col.IsDate Then

            buttonLess.Text = "早于..."
            buttonMore.Text = "晚于..."
            buttonLessOrEqual.Text = "不晚于..."
            buttonMoreOrEqual.Text = "不早于..."

        ElseIf col.IsNumeric Then
            buttonLess.Text = "小于..."
            buttonMore.Text = "大于..."
            buttonLessOrEqual.Text = "不大于..."
            buttonMoreOrEqual.Text = "不小于..."
        End If
    End Sub
    ''' <summary>
    ''' Runs when the pointer enters the main filter menu. It shows only the entries that apply to
    ''' the selected column's type and the current cell, and puts the cell's displayed value into
    ''' the comparison captions.
    ''' </summary>
    Public Sub MouseEnter_5ae1363b(ByVal e As Foxtable.RibbonMenuButtonEventArgs)
        Dim curTable As Table = GlobalProperties.CurrentTable
        Dim menu = e.MenuButton
        ' The menu items below are looked up by fixed names; each name must exist in the menu with
        ' the matching item type, or the DirectCast fails.
        Dim col = curTable.Cols(curTable.ColSel)

        Dim buttonLess = DirectCast(menu.Items("Less"), Foxtable.RibbonMenu.Button) '永久筛选_小于..
        Dim buttonLessOrEqual = DirectCast(menu.Items("LessOrEqual"), Foxtable.RibbonMenu.Button) '永久筛选_小于或等于..
        Dim buttonMore = DirectCast(menu.Items("More"), Foxtable.RibbonMenu.Button) '永久筛选_大于..
        Dim buttonMoreOrEqual = DirectCast(menu.Items("MoreOrEqual"), Foxtable.RibbonMenu.Button) '永久筛选_大于或等于..
        '永久筛选_等于
        Dim buttonEqual = DirectCast(menu.Items("Equal"), Foxtable.RibbonMenu.Button)
        '永久筛选_不等于
        Dim buttonNotEqual = DirectCast(menu.Items("NotEqual"), Foxtable.RibbonMenu.Button)
        '永久筛选_相同时段
        Dim menuButtonSamePeriod = DirectCast(menu.Items("SamePeriod"), Foxtable.RibbonMenu.MenuButton)
        '永久筛选_时段
        Dim menuButtonPeriod = DirectCast(menu.Items("Period"), Foxtable.RibbonMenu.MenuButton)

        '永久筛选_分隔符
        Dim Separator = DirectCast(menu.Items("Separator"), Foxtable.RibbonMenu.Separator)
        '永久筛选_文本筛选
        Dim menuButtonStringFilter = DirectCast(menu.Items("StringFilter"), Foxtable.RibbonMenu.MenuButton)
        '永久筛选_数值筛选
        Dim menuButtonValueFilter = DirectCast(menu.Items("ValueFilter"), Foxtable.RibbonMenu.MenuButton)
        '永久筛选_筛选为True
        Dim buttonFilterTrue = DirectCast(menu.Items("FilterTrue"), Foxtable.RibbonMenu.Button)
        '永久筛选_筛选为False
        Dim buttonFilterFalse = DirectCast(menu.Items("FilterFalse"), Foxtable.RibbonMenu.Button)

        '永久筛选_为空
        Dim buttonNull = DirectCast(menu.Items("Null"), Foxtable.RibbonMenu.Button)
        '永久筛选_不为空
        Dim buttonNotNull = DirectCast(menu.Items("NotNull"), Foxtable.RibbonMenu.Button)
        ' The value filter caption is set before visibility is decided, so it is updated even when
        ' the item ends up hidden. Other types keep the previous caption.
        If col.IsDate Then
            menuButtonValueFilter.Text = "日期筛选"
        ElseIf col.IsNumeric Then
            menuButtonValueFilter.Text = "数值筛选"
        End If

        '行数小于0
        If curTable.Position < 0 Then
            ' With no current row (Position below 0), every entry that needs a cell value is
            ' hidden. The string filter, value filter, null and not-null entries keep the
            ' visibility they had from the last hover.
            buttonFilterTrue.Visible = False
            buttonFilterFalse.Visible = False
            buttonLess.Visible = False
            buttonLessOrEqual.Visible = False
            buttonMore.Visible = False
            buttonMoreOrEqual.Visible = False
            buttonEqual.Visible = False
            buttonNotEqual.Visible = False
            menuButtonSamePeriod.Visible = False
            Separator.Visible = False

            ' The period menu does not depend on a cell value, so it stays available for any date
            ' column even without a current row.
            menuButtonPeriod.Visible = col.IsDate
        Else
            ' With a current row, the period menu appears only for date-only columns
            ' (DateTimeFormat Date). The same-period menu appears for any date column.
            menuButtonPeriod.Visible = col.IsDate AndAlso col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date
            menuButtonSamePeriod.Visible = col.IsDate

            ' The separator shows only when at least one typed submenu, for text, date or number,
            ' can appear beside it.
            Separator.Visible = col.IsDate Or col.IsString Or col.IsNumeric
            ' The text filter submenu is shown only for string columns.
            menuButtonStringFilter.Visible = col.IsString


            ' The value filter submenu is shown only for date or numeric columns.
            menuButtonValueFilter.Visible = col.IsDate Or col.IsNumeric
            If col.IsDate Then
                ''设置显示对应的月份
                menuButtonSamePeriod.Items("Year").Visible = (col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date)
                ' Year through Day are shown only for date-only columns, while Hour and Minute are
                ' shown only for date columns with a time part. Exactly one of the two groups is
                ' visible for any date column.
                menuButtonSamePeriod.Items("Quarter").Visible = (col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date)
                menuButtonSamePeriod.Items("Month").Visible = (col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date)
                menuButtonSamePeriod.Items("Week").Visible = (col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date)
                menuButtonSamePeriod.Items("Day").Visible = (col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date)
                menuButtonSamePeriod.Items("Hour").Visible = Not (col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date)
                menuButtonSamePeriod.Items("Minute").Visible = Not (col.DataCol.DateTimeFormat = Foxtable.DateTimeFormatEnum.Date)

            End If

            ' Boolean columns offer only the True and False filters. Equality, comparison and null
            ' entries are all hidden for them.
            If col.IsBoolean Then
                buttonFilterTrue.Visible = True
                buttonFilterFalse.Visible = True
                buttonEqual.Visible = False
                buttonNotEqual.Visible = False
                buttonLess.Visible = False
                buttonMore.Visible = False
                buttonLessOrEqual.Visible = False
                buttonMoreOrEqual.Visible = False
                buttonNull.Visible = False
                buttonNotNull.Visible = False
            Else
                buttonFilterTrue.Visible = False
                buttonFilterFalse.Visible = False
                buttonEqual.Visible = True
                buttonNotEqual.Visible = True
                buttonNull.Visible = True
                buttonNotNull.Visible = True
                ' Comparison entries need a non-null, non-string value. For example, a numeric
                ' cell holding 120 shows them, while an empty cell or any text cell hides them.
                If curTable.Current.IsNull(curTable.ColSel) OrElse col.IsString Then
                    buttonLess.Visible = False
                    buttonMore.Visible = False
                    buttonLessOrEqual.Visible = False
                    buttonMoreOrEqual.Visible = False
                Else
                    buttonLess.Visible = True
                    buttonMore.Visible = True
                    buttonLessOrEqual.Visible = True
                    buttonMoreOrEqual.Visible = True
                End If
            End If


            ' This check runs after the type rules and overrides them. An empty current cell also
            ' hides Equal, NotEqual and the whole same-period submenu, even for date columns.
            If curTable.Current.IsNull(curTable.ColSel) Then
                buttonEqual.Visible = False
                buttonNotEqual.Visible = False
                ' This is the same item as menuButtonSamePeriod. It is looked up again by name.
                menu.Items("SamePeriod").Visible = False
            Else
                ' Captions use curTable.Text, the cell as displayed. Text values are quoted, so
                ' abc becomes 等于 "abc", while numbers stay bare, as in 大于 120.
                If col.IsString Then
                    buttonEqual.Text = "等于 """ & curTable.Text & """"
                    buttonNotEqual.Text = "不等于 """ & curTable.Text & """"
                ElseIf col.IsNumeric Then
                    ' Numeric captions use the less/more wording, matching the hover handler for
                    ' the comparison menu.
                    buttonEqual.Text = "等于 " & curTable.Text
                    buttonNotEqual.Text = "不等于 " & curTable.Text
                    buttonLess.Text = "小于 " & curTable.Text
                    buttonLessOrEqual.Text = "不大于 " & curTable.Text
                    buttonMore.Text = "大于 " & curTable.Text
                    buttonMoreOrEqual.Text = "不小于 " & curTable.Text
                ElseIf col.IsDate Then
                    ' Date captions use earlier/later wording with the displayed date. Boolean
                    ' columns fall through every branch here, and their hidden buttons keep their
                    ' previous text.
                    buttonEqual.Text = "等于 " & curTable.Text
                    buttonNotEqual.Text = "不等于 " & curTable.Text
                    buttonLess.Text = "早于 " & curTable.Text
                    buttonMore.Text = "晚于 " & curTable.Text
                    buttonLessOrEqual.Text = "不晚于 " & curTable.Text
                    buttonMoreOrEqual.Text = "不早于 " & curTable.Text

                End If

            End If

        End If
    End Sub

End Module
