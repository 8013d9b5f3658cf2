''' <summary>
''' Checks a first start from Clean: the window shows, the combo lists ten empty slots, ten slot
''' folders exist, and StartDate is written to both the INI and the registry.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartMakesSlotsIniRegistryAndCombo()
        Clean()
        RunScenario(
            Sub()
                Dim main As _iconChanger.Form1 = StartProgram()
                Assert.True(main.Visible)
                Assert.Equal(Enumerable.Range(1, 10).Select(Function(i) $"Desktop{i} (empty)"), main.ComboBox1.Items.Cast(Of String)())
            End Sub)
        ' While no key is registered, Load shows the stored (empty) key first.
        Assert.Equal("", Messages.First())
        Assert.All(Enumerable.Range(1, 10), Sub(i) Assert.True(Directory.Exists(SlotFolder(i))))
        ' Only presence is checked, since the date depends on when the test runs.
        Assert.NotEqual("", New _iconChanger.ClsIni(IniPath).GetProfileString("Settings", "StartDate", ""))
        Assert.NotNull(Registry.CurrentUser.OpenSubKey("Software\dktpChanger").GetValue("StartDate"))
    End Sub
End Class
