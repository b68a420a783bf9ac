Option Compare Text
Imports ad79c3ce.Public
Imports Foxtable
Imports Foxtable.Win32
Imports Foxtable.RibbonMenu
Module UserCode

    ''' <summary>
    ''' Every tab, group and button is first made visible and enabled, so the permission rows below
    ''' only ever disable entries, and a later matching row for the same target overwrites an
    ''' earlier one.
    ''' </summary>
    Public Sub LoadUserSetting()
        '   设置模块显示条件：

        ' 把模块，子模块，分组，按钮全部可见（一定要设置，不然有些权限没有的用户看不到 ***）
        Dim tab As Tab
        Dim grp As Group
        Dim btn As RibbonItem
        For Each tab In GlobalProperties.RibbonTabs
            tab.Visible = True
            tab.Enabled = True
            For Each grp In tab.Groups
                grp.Visible = True
                grp.Enabled = True

                For Each btn In grp.Items
                    btn.Visible = True
                    btn.Enabled = True
                Next
            Next
        Next

        '   设置授权
        Dim arr() As String

        Dim dr As DataRow
        Dim obj As String

        For Each dr In GlobalProperties.DataTables("授权").DataRows

            '判断哪些用户/分组可以使用这个功能/模块
            If Not dr.IsNull("用户") Then

                ' The 用户 field is a comma-separated list matched untrimmed, so "Sales,Alice"
                ' matches group Sales or user Alice, but " Alice" with a leading space matches
                ' neither.
                arr = dr("用户").Split(",")
                For Each obj In arr
                    ' Option Compare Text makes this comparison case-insensitive.
                    If obj = GlobalProperties.User.Group OrElse obj = GlobalProperties.User.Name Then

                        '设置模块可见性
                        If dr.IsNull("子模块") Then
                            'tab
                            GlobalProperties.RibbonTabs.Item(dr("模块")).Enabled = Not dr("不可用")
                        Else

                            'grp / items
                            GlobalProperties.RibbonTabs.Item(dr("模块")).Groups(dr("分组名")).Items(dr("子模块")).Enabled = Not dr("不可用")

                        End If

                    End If
                Next

            End If

        Next

        ' 把表，列全部可见（一定要设置，不然有些权限没有的用户无法读取数据 ***）
        Dim table As Table
        Dim col As Col
        ' This runs after the ribbon permissions, so it applies to every user regardless of the 授权
        ' rows.
        For Each table In GlobalProperties.Tables
            table.Visible = True
            table.AllowEdit = True
            For Each col In table.Cols
                col.Visible = True
                col.AllowEdit = True
            Next

        Next
    End Sub

    Public Sub BeforeConnectOuterDataSource(ByVal e As Foxtable.BeforeConnectOuterDataSourceEventArgs)

        ' Only the source named 设备管理 gets a connection string; other sources leave the event
        ' arguments unchanged.
        If e.Name = "设备管理" Then
            e.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & e.ProjectPath & "设备管理.mdb;Persist Security Info=False"

        End If

    End Sub
End Module
