''' <summary>
''' Tests the tray menu, the saved settings, the language menu and starting with Windows. The tray
''' menu is read from Form1's private field and holds ten slot items, a separator, then the settings
''' and exit items. Settings are checked by reading the INI after the scenario thread ends and by
''' starting the program again in a new scenario, which gets a fresh default Form1.
''' </summary>
Public Class TrayAndSettingsTests
    <Fact>
    Public Sub TrayMenuListsSlotsShowsTheWindowSwitchesAndExits()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                Dim menu As ContextMenuStrip = TrayMenu(main)
                Assert.Equal(Enumerable.Range(1, 10).Select(Function(i) $"Desktop{i} (empty)"), menu.Items.Cast(Of ToolStripItem)().Take(10).Select(Function(item) item.Text))
                ' Slot items stay disabled while their slot is empty.
                Assert.All(menu.Items.Cast(Of ToolStripItem)().Take(10), Sub(item) Assert.False(item.Enabled))
                Assert.IsType(Of ToolStripSeparator)(menu.Items(10))
                Assert.Equal({"設定画面", "終了"}, {menu.Items(11).Text, menu.Items(12).Text})

                PutOnDesktop("a.txt")
                main.ComboBox1.SelectedIndex = 2
                main.RegisterButton.PerformClick()
                ' Index 2 is slot 3, so registering it enables the third item.
                Assert.True(menu.Items(2).Enabled)
                PutOnDesktop("b.txt")
                ' Switching from the tray replaces the desktop's b.txt with slot 3's a.txt.
                menu.Items(2).PerformClick()
                Assert.Equal({"a.txt"}, FileNames(DesktopFolder))

                main.Hide()
                menu.Items(11).PerformClick()
                Assert.True(main.Visible)
                ' Exit in the tray menu disposes the form, while 終了 on the form only hides it, as
                ' the next test shows.
                menu.Items(12).PerformClick()
                Assert.True(main.IsDisposed)
            End Sub)
        Assert.Contains("デスクトップ切替完了！！", Messages)
    End Sub

    <Fact>
    Public Sub ClosingHidesTheWindowAndTheNextStartRestoresTheSettings()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                PutOnDesktop("a.txt")
                main.ComboBox1.SelectedIndex = 2
                main.RegisterButton.PerformClick()
                main.EnglishToolStripMenuItem.PerformClick()
                main.終了ToolStripMenuItem.PerformClick()
                Assert.False(main.Visible)
                Assert.False(main.IsDisposed)
            End Sub)
        Dim ini As New _iconChanger.ClsIni(IniPath)
        ' SelectedDesktop is one-based, so index 2 is saved as "3"; RegKey is stored as an empty
        ' value rather than left missing.
        Assert.Equal({"3", "English", "0", ""}, {"SelectedDesktop", "Language", "AutoStart", "RegKey"}.Select(Function(key) ini.GetProfileString("Settings", key, "missing")))
        Assert.Equal({"empty", "empty", "registered"}, {1, 2, 3}.Select(Function(slot) ini.GetProfileString("DesktopStates", $"Desktop{slot}", "missing")))
        Assert.NotEqual("missing", ini.GetProfileString("WindowPosition", "Left", "missing"))
        ' The next start keeps a saved position only inside the screen that GetSystemMetrics reports.
        ini.WriteProfileString("WindowPosition", "Left", "100")
        ' Left 100 lies inside the screen and is kept; Top 100000 lies outside it and becomes 0.
        ini.WriteProfileString("WindowPosition", "Top", "100000")
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                Assert.Equal(2, main.ComboBox1.SelectedIndex)
                Assert.Equal("Desktop3 (registered)", main.ComboBox1.Items(2).ToString())
                ' The saved English language is applied at start.
                Assert.Equal("Register", main.RegisterButton.Text)
                Assert.Equal({100, 0}, {main.Left, main.Top})
            End Sub)
    End Sub

    <Fact>
    Public Sub LanguageMenuSwitchesCaptionsMessagesAndTrayMenu()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                ' Form2's default instance is created here without being shown, and its captions
                ' still follow the language menu.
                Dim licence As _iconChanger.Form2 = _iconChanger.My.MyProject.Forms.Form2
                PutOnDesktop("a.txt")
                main.RegisterButton.PerformClick()
                main.EnglishToolStripMenuItem.PerformClick()
                Assert.Equal({"DesktopChanger", "Register", "Change", "Delete", "This application is resident when Windows starts up.", "Regist", "Back"},
                             {main.Text, main.RegisterButton.Text, main.ChangeButton.Text, main.DeleteButton.Text, main.CheckBox1.Text, licence.btnRegist.Text, licence.btnBack.Text})
                Dim menu As ContextMenuStrip = TrayMenu(main)
                Assert.Equal({"SetupScreen", "Exit"}, {menu.Items(11).Text, menu.Items(12).Text})
                Assert.True(menu.Items(11).Enabled AndAlso menu.Items(12).Enabled)
                ' The rebuilt tray menu still switches to a registered slot.
                Answer = "No"
                PutOnDesktop("b.txt")
                ' Item 0 is slot 1, registered above with a.txt.
                menu.Items(0).PerformClick()
                Assert.Equal({"a.txt"}, FileNames(DesktopFolder))
                Assert.Contains("Desktop switchover complete!", Messages)

                main.JapaneseToolStripMenuItem.PerformClick()
                Assert.Equal({"デスクトップチェンジャー", "登録", "切替", "削除", "Windows起動時に本アプリを常駐させる。", "登録", "戻る"},
                             {main.Text, main.RegisterButton.Text, main.ChangeButton.Text, main.DeleteButton.Text, main.CheckBox1.Text, licence.btnRegist.Text, licence.btnBack.Text})
                Assert.Equal({"設定画面", "終了"}, {menu.Items(11).Text, menu.Items(12).Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub StartWithWindowsWritesRunKeyAndNextStartGoesToTray()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                ' Setting Checked writes the INI and the Run key at once, with no other action.
                main.CheckBox1.Checked = True
                Assert.Equal("1", New _iconChanger.ClsIni(IniPath).GetProfileString("Settings", "AutoStart", ""))
                Assert.Equal(Application.ExecutablePath, Registry.CurrentUser.OpenSubKey(RunKeyPath).GetValue(ProductName))
                main.CheckBox1.Checked = False
                Assert.Equal("0", New _iconChanger.ClsIni(IniPath).GetProfileString("Settings", "AutoStart", ""))
                Assert.Null(Registry.CurrentUser.OpenSubKey(RunKeyPath).GetValue(ProductName))
                ' Left checked so that the next start reads AutoStart as 1.
                main.CheckBox1.Checked = True
            End Sub)
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                Assert.True(main.CheckBox1.Checked)
                ' With AutoStart set, the program starts hidden in the tray.
                Assert.False(main.Visible)
            End Sub)
    End Sub
End Class
