' Registration dialog that checks the entered key against one fixed value. On a match it stores
' the key in the INI file beside the executable and under the current user's registry, clears
' Form1.LockFlg and restarts the application. The three message fields are not assigned in this
' form, so they must be filled in before the buttons are used.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Win32

Public Class Form2
    Dim strPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
    ''' <summary>
    ''' For C:\App\Tool.exe this resolves to C:\App\Tool.ini.
    ''' </summary>
    Private Ini As New ClsIni(strPath & "\" & System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".ini")
    Private strIniPath As String = strPath & "\" & System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".ini"

    ' アプリケーション実行ファイルの配置フォルダパス
    Private appFolderPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
    ' 言語設定
    Public fm2Msg1 As String
    Public fm2Msg2 As String
    Public fm2Msg3 As String

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Me.Dispose()
    End Sub

    Private Sub btnRegist_Click(sender As Object, e As EventArgs) Handles btnRegist.Click
        Dim Key As Microsoft.Win32.RegistryKey
        ' The subkey is opened or created before validation, so even rejected attempts leave it in
        ' place.
        Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\dktpChanger")

        If txtRegistKey.Text = "" Then
            MsgBox(fm2Msg1, vbApplicationModal)
            Exit Sub
        End If

        ' The comparison is exact, so extra spaces cause a rejection.
        If txtRegistKey.Text <> "158243215978216439" Then
            MsgBox(fm2Msg2, vbApplicationModal)
            Exit Sub
        End If

        If txtRegistKey.Text = "158243215978216439" Then
            Ini.WriteProfileString("Settings", "RegKey", txtRegistKey.Text)

            txtRegistKey.Enabled = False
            btnRegist.Enabled = False

            Form1.LockFlg = 0
            ' An existing registry value is kept unchanged.
            If Key.GetValue("RegKey") Is Nothing Then
                Key.SetValue("RegKey", txtRegistKey.Text)
            End If
            MsgBox(fm2Msg3, vbApplicationModal)
            ' The application relaunches after the success message is dismissed.
            Application.Restart()
        End If
    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
End Class
