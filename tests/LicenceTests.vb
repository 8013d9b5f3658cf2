''' <summary>
''' Drives the licence dialog and the trial lock through Form1. The first test opens Form2 from the
''' menu, where WhileShown runs the dialog's clicks once it is modal, and checks its placement, its
''' error messages and that no key is stored. The second test seeds a start date six days back and
''' checks that switching stays disabled.
''' </summary>
Public Class LicenceTests
    <Fact>
    Public Sub LicenceDialogRejectsEmptyAndWrongKeysAndStoresNothing()
        Clean()
        Dim expectedLeft, shownLeft As Integer
        Dim keyFieldEnabled As Boolean
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                ' Form2 is expected one pixel to the right of Form1's right edge.
                expectedLeft = main.Left + main.Width + 1
                WhileShown =
                    Sub(dialog As Form)
                        Dim licence As _iconChanger.Form2 = CType(dialog, _iconChanger.Form2)
                        shownLeft = licence.Left
                        licence.txtRegistKey.Text = ""
                        licence.btnRegist.PerformClick()
                        licence.txtRegistKey.Text = "123456"
                        licence.btnRegist.PerformClick()
                        keyFieldEnabled = licence.txtRegistKey.Enabled
                        licence.btnBack.PerformClick()
                    End Sub
                ' Returns only after btnBack closes the modal dialog, so the values captured
                ' inside WhileShown are set before the asserts below.
                main.LicenseToolStripMenuItem.PerformClick()
            End Sub)
        Assert.Equal(expectedLeft, shownLeft)
        Assert.True(keyFieldEnabled)
        ' Load first shows the stored (empty) key.
        Assert.Equal({"", "レジストKeyが入力されていません。", "レジストKeyが正しくありません。"}, Messages)
        Assert.Equal("missing", New _iconChanger.ClsIni(IniPath).GetProfileString("Settings", "RegKey", "missing"))
        ' The key holds StartDate after start, so this checks only that no RegKey value was
        ' written.
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\dktpChanger").GetValue("RegKey"))
    End Sub

    <Fact>
    Public Sub TrialLockAfterFiveDaysDisablesSwitchingEvenAfterRegister()
        Clean()
        Dim ini As New _iconChanger.ClsIni(IniPath)
        ini.WriteProfileString("DesktopStates", "Desktop1", "registered")
        ' Six days back passes the five-day trial, so start sets LockFlg to 1.
        Registry.CurrentUser.CreateSubKey("Software\dktpChanger").SetValue("StartDate", Now.AddDays(-6))
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                Assert.Equal(1, main.LockFlg)
                Assert.False(main.ChangeButton.Enabled)
                Assert.All(TrayMenu(main).Items.Cast(Of ToolStripItem)().Take(10), Sub(item) Assert.False(item.Enabled))
                PutOnDesktop("a.txt")
                main.RegisterButton.PerformClick()
                Assert.False(main.ChangeButton.Enabled)
                Assert.All(TrayMenu(main).Items.Cast(Of ToolStripItem)().Take(10), Sub(item) Assert.False(item.Enabled))
            End Sub)
        Assert.Contains(Messages, Function(message) message.StartsWith("試用期限が過ぎました。"))
    End Sub
End Class
