''' <summary>
''' Checks ClsIni on a hand-written file: a new key goes after its section's last non-blank line, an
''' existing key is replaced in place, other lines stay, and lookups keep to their own section.
''' </summary>
Public Class ClsIniTests
    <Fact>
    Public Sub WriteAddsToItsSectionAndKeepsEveryOtherLine()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "iconChangerTest.ini")
        File.WriteAllLines(path, {"; saved by hand", "[Settings]", "Language=English", "", "[DesktopStates]", "Desktop1=empty"})
        Dim ini As New _iconChanger.ClsIni(path)
        ' The Integer 1 is stored as "1".
        ini.WriteProfileString("Settings", "AutoStart", 1)
        ini.WriteProfileString("DesktopStates", "Desktop1", "registered")
        Assert.Equal({"; saved by hand", "[Settings]", "Language=English", "AutoStart=1", "", "[DesktopStates]", "Desktop1=registered"}, File.ReadAllLines(path))
        Assert.Equal("none", ini.GetProfileString("DesktopStates", "Language", "none"))
    End Sub
End Class
