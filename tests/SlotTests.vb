''' <summary>
''' Covers the slot buttons: Register copies the desktop into the selected slot, Change copies a
''' slot back onto the desktop after optionally refreshing the slot used before, and Delete empties
''' a slot. Each test starts from Clean, so the saved selection and the slot states begin empty
''' unless the test writes them first.
''' </summary>
Public Class SlotTests
    <Fact>
    Public Sub RegisterCopiesDesktopIntoSelectedSlot()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                PutOnDesktop("a.txt", "b.txt")
                ' SelectedIndex is zero-based, so index 1 registers slot 2, Desktop2.
                main.ComboBox1.SelectedIndex = 1
                main.RegisterButton.PerformClick()
                Assert.Equal({"a.txt", "b.txt"}, FileNames(SlotFolder(2)))
                Assert.Contains("registered", main.ComboBox1.Items(1).ToString())
                Assert.True(main.ChangeButton.Enabled)
                Assert.True(main.DeleteButton.Enabled)
            End Sub)
        Assert.Contains("登録完了！！", Messages)
        Assert.Equal("registered", New _iconChanger.ClsIni(IniPath).GetProfileString("DesktopStates", "Desktop2", ""))
    End Sub

    <Fact>
    Public Sub RegisterWithoutSelectedSlotChangesNothing()
        Clean()
        ' SelectedDesktop holds the slot number, one more than the combo index, so 0 leaves no
        ' slot selected.
        Call New _iconChanger.ClsIni(IniPath).WriteProfileString("Settings", "SelectedDesktop", "0")
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                PutOnDesktop("a.txt")
                main.RegisterButton.PerformClick()
                Assert.All(main.ComboBox1.Items.Cast(Of String)(), Sub(item) Assert.Contains("(empty)", item))
            End Sub)
        Assert.Contains("Please select a desktop from the list.", Messages)
        ' Start creates all ten slot folders, so each one exists and must be empty.
        Assert.All(Enumerable.Range(1, 10), Sub(slot) Assert.Empty(FileNames(SlotFolder(slot))))
        Assert.Equal("", New _iconChanger.ClsIni(IniPath).GetProfileString("DesktopStates", "Desktop1", ""))
    End Sub

    <Fact>
    Public Sub SwitchAsksToRefreshTheSlotUsedBeforeThenCopiesTheSlotOntoTheDesktop()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                PutOnDesktop("a.txt", "b.txt")
                ' After a clean start slot 1 is selected, so this registers Desktop1.
                main.RegisterButton.PerformClick()
                PutOnDesktop("c.txt")
                ' Answer is still いいえ, so the refresh is declined: c.txt is dropped and slot 1
                ' keeps a.txt and b.txt.
                main.ChangeButton.PerformClick()
                Assert.Equal({"a.txt", "b.txt"}, FileNames(DesktopFolder))
                Assert.Equal({"a.txt", "b.txt"}, FileNames(SlotFolder(1)))
                Assert.Contains("切り替える前にDesktop1の内容を最新化しますか？", Messages)

                ' With はい, the desktop, now holding a, b and d, is first copied back into slot 1.
                Answer = "はい"
                File.WriteAllText(Path.Combine(DesktopFolder, "d.txt"), "d")
                main.ChangeButton.PerformClick()
                Assert.Equal({"a.txt", "b.txt", "d.txt"}, FileNames(SlotFolder(1)))
                Assert.Equal({"a.txt", "b.txt", "d.txt"}, FileNames(DesktopFolder))
                main.ComboBox1.SelectedIndex = 1
                main.RegisterButton.PerformClick()
                main.終了ToolStripMenuItem.PerformClick()
            End Sub)
        Assert.Contains("デスクトップ切替完了！！", Messages)
        ' After a restart, the slot used before is the saved one, not Desktop1.
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                Answer = "はい"
                PutOnDesktop("e.txt")
                main.ComboBox1.SelectedIndex = 0
                main.ChangeButton.PerformClick()
                ' Refreshing replaces the slot's contents: slot 2 held a, b and d and now holds
                ' only e.txt.
                Assert.Equal({"e.txt"}, FileNames(SlotFolder(2)))
                Assert.Equal({"a.txt", "b.txt", "d.txt"}, FileNames(DesktopFolder))
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteEmptiesTheSlot()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                PutOnDesktop("a.txt")
                main.RegisterButton.PerformClick()
                main.DeleteButton.PerformClick()
                Assert.Empty(FileNames(SlotFolder(1)))
                Assert.Equal("Desktop1 (empty)", main.ComboBox1.Items(0).ToString())
            End Sub)
        Assert.Contains("削除完了！！", Messages)
        ' Delete writes the state "empty" rather than removing the key.
        Assert.Equal("empty", New _iconChanger.ClsIni(IniPath).GetProfileString("DesktopStates", "Desktop1", ""))
    End Sub
End Class
