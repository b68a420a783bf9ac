' 003_My hides the main window to the tray and brings it back.
Public Class TrayTests

    <Fact>
    Public Sub MainWindowHidesToTheTrayAndComesBack()
        Dim s As New Session
        s.Run("InitNotifyIcon")
        ' The icon is kept in a shared field of the type that declares InitNotifyIcon, and it is
        ' read by reflection.
        Dim code = Functions.Find("InitNotifyIcon").DeclaringType
        Dim icon = CType(code.GetField("NotifyIcon").GetValue(Nothing), NotifyIcon)
        Dim menu = icon.ContextMenuStrip
        Dim window = CType(Tables("客户信息").Grid.TopLevelControl, Form)
        Assert.Equal({"显示主窗体", "退出"}, menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        Assert.NotNull(icon.Icon)
        Assert.False(icon.Visible)
        ' Two ways back are tried in turn: the first menu item, and a double click raised through
        ' the protected OnDoubleClick.
        Dim back As Action() = {Sub() menu.Items(0).PerformClick(),
                                Sub() GetType(NotifyIcon).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(icon, {EventArgs.Empty})}
        For Each showAgain In back
            s.Run("HideForm")
            ' Hiding leaves the window hidden and off the taskbar, with only the tray icon shown;
            ' coming back reverses all three.
            Assert.Equal({False, False, True}, {window.Visible, window.ShowInTaskbar, icon.Visible})
            showAgain()
            Assert.Equal({True, True, False}, {window.Visible, window.ShowInTaskbar, icon.Visible})
        Next
        menu.Items(1).PerformClick()
        ' DoEvents processes pending messages before the window is checked.
        Application.DoEvents()
        Assert.False(window.Visible)
    End Sub

End Class
