Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

' The scenarios share the program's files, registry keys and Mono's one display connection.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each scenario on a thread of its own, so that it gets new default instances of Form1 and
''' Form2, on a temporary desktop with a clean INI, slot folders and registry keys. A timer closes
''' the program's modal message boxes and answers CustomMessageBox, keeping their texts.
''' </summary>
Module Harness
    Public Const RunKeyPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
    ''' <summary>The program's Application.ProductName, which names its value under the Run key.</summary>
    Public ReadOnly ProductName As String = GetType(_iconChanger.Form1).Assembly.GetCustomAttribute(Of AssemblyProductAttribute)().Product
    Public ReadOnly AppFolder As String = Path.GetDirectoryName(Application.ExecutablePath)
    Public ReadOnly IniPath As String = Path.Combine(AppFolder, Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".ini")
    Public ReadOnly DesktopFolder As String = Path.Combine(Path.GetTempPath(), "iconChangerTestDesktop")
    ''' <summary>The texts of the message boxes and CustomMessageBoxes shown so far.</summary>
    Public Messages As New List(Of String)
    ''' <summary>The caption of the CustomMessageBox button to click.</summary>
    Public Answer As String
    ''' <summary>What to do with the next other dialog that opens, such as Form2.</summary>
    Public WhileShown As Action(Of Form)

    Public Function SlotFolder(slot As Integer) As String
        Return Path.Combine(AppFolder, "Desktop" & slot)
    End Function

    ''' <summary>Leaves exactly the named files on the desktop.</summary>
    Public Sub PutOnDesktop(ParamArray names As String())
        For Each existing As String In Directory.GetFiles(DesktopFolder)
            File.Delete(existing)
        Next
        For Each name As String In names
            File.WriteAllText(Path.Combine(DesktopFolder, name), name)
        Next
    End Sub

    ''' <summary>The names of the files in folder, sorted.</summary>
    Public Function FileNames(folder As String) As String()
        Return Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>Removes what earlier runs left and points the desktop at an empty folder.</summary>
    Public Sub Clean()
        File.Delete(IniPath)
        For slot As Integer = 1 To 10
            If Directory.Exists(SlotFolder(slot)) Then Directory.Delete(SlotFolder(slot), True)
        Next
        If Directory.Exists(DesktopFolder) Then Directory.Delete(DesktopFolder, True)
        Directory.CreateDirectory(DesktopFolder)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", DesktopFolder)
        Registry.CurrentUser.DeleteSubKeyTree("Software\dktpChanger", False)
        ' Windows always has the Run key; Mono's registry starts without it.
        Registry.CurrentUser.CreateSubKey(RunKeyPath).DeleteValue(ProductName, False)
    End Sub

    ''' <summary>Runs scenario on a new UI thread and rethrows what it throws.</summary>
    Public Sub RunScenario(scenario As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim uiThread As New Thread(
            Sub()
                Messages.Clear()
                Answer = "いいえ"
                WhileShown = Nothing
                Dim closer As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler closer.Tick, AddressOf CloseDialogs
                closer.Start()
                Try
                    scenario()
                Catch ex As Exception
                    failure = ExceptionDispatchInfo.Capture(ex)
                Finally
                    closer.Dispose()
                    _iconChanger.My.MyProject.Forms.Form2 = Nothing
                    _iconChanger.My.MyProject.Forms.Form1 = Nothing
                End Try
            End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        uiThread.Join()
        failure?.Throw()
    End Sub

    ''' <summary>Creates and shows the default instance of Form1, as the program's start does.</summary>
    Public Function StartProgram() As _iconChanger.Form1
        Dim main As _iconChanger.Form1 = _iconChanger.My.MyProject.Forms.Form1
        main.Show()
        ' Lets the form handle its pending messages, such as Shown.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Thread.Sleep(10)
        Next
        Return main
    End Function

    ''' <summary>The tray icon's menu, as Form1 builds it.</summary>
    Public Function TrayMenu(main As _iconChanger.Form1) As ContextMenuStrip
        Return CType(GetType(_iconChanger.Form1).GetField("desktopContextMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), ContextMenuStrip)
    End Function

    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf dialog Is _iconChanger.CustomMessageBox Then
                Messages.Add(dialog.Controls(0).Text)
                dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = Answer).PerformClick()
            ElseIf dialog.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)))
                dialog.Close()
            ElseIf WhileShown IsNot Nothing AndAlso dialog.Modal Then
                ' Run outside this Tick, so that the timer closes the message boxes it opens.
                dialog.BeginInvoke(WhileShown, dialog)
                WhileShown = Nothing
            End If
        Next
    End Sub
End Module
