' Lets the form hosting the "客户信息" grid hide to the system tray. HideForm hides the form, takes it
' off the taskbar and shows the tray icon with a balloon tip. Double-clicking the icon or choosing
' its first menu item restores the form, and the second item exits the project. InitNotifyIcon
' must run once before HideForm, since it sets up the shared icon and menu.
Imports System.Drawing
Imports System.Windows.Forms
Imports Foxtable


Public Module UserCode

    Public NotifyIcon As New System.Windows.Forms.NotifyIcon
    Public 菜单变量 As New ContextMenuStrip
    Public Sub InitNotifyIcon()
        Dim 显示主窗体 As New ToolStripMenuItem()   '菜单变量为全局变量, 菜单名称如果是代码生成, 需要手动加入
        Dim 退出 As New ToolStripMenuItem
        显示主窗体.Text = "显示主窗体"
        退出.Text = "退出"
        菜单变量.Items.Add(显示主窗体)
        菜单变量.Items.Add(退出)
        ' Running InitNotifyIcon twice would add duplicate menu items and register each handler
        ' twice.
        AddHandler 显示主窗体.Click, AddressOf 显示主窗体_Click
        AddHandler 退出.Click, AddressOf 退出_Click

        AddHandler NotifyIcon.DoubleClick, AddressOf NotifyIcon_DoubleClick
        NotifyIcon.BalloonTipText = "我在这里,双击打开主界面! " & vbCrLf & "Win7用户请注意,图标会自动隐藏.需要设置为""显示图标和通知"""
        NotifyIcon.BalloonTipTitle = "您好!"
        NotifyIcon.Text = "如果需要,这里还可以显示菜单.比如""停止"",""运行""等按钮"
        ' The path is relative to the working directory, and a missing file throws here.
        NotifyIcon.Icon = New Icon("Images\001.ico")
        ' The icon stays hidden until HideForm, so it shows only while the form is hidden.
        NotifyIcon.Visible = False
        NotifyIcon.ContextMenuStrip = 菜单变量
    End Sub

    Private Sub 显示主窗体_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim f As Form = CType(Tables("客户信息").Grid.TopLevelControl, Form)
        f.ShowInTaskbar = True
        NotifyIcon.Visible = False
        f.Show()
    End Sub

    Private Sub 退出_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Syscmd.Project.Exit()
    End Sub

    Private Sub NotifyIcon_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The form is looked up again through the grid's top-level control on each call.
        Dim f As Form = CType(Tables("客户信息").Grid.TopLevelControl, Form)
        f.ShowInTaskbar = True
        NotifyIcon.Visible = False
        f.Show()
    End Sub

    Public Sub HideForm()
        Dim f As Form = CType(Tables("客户信息").Grid.TopLevelControl, Form)
        f.ShowInTaskbar = False
        f.Hide()
        NotifyIcon.Visible = True
        ' This comes after Visible is set to True, because a balloon tip needs a visible icon.
        NotifyIcon.ShowBalloonTip(150)
    End Sub

End Module
