' Keeps up to ten saved copies of the user's desktop files in folders Desktop1 to Desktop10 beside
' the executable, and swaps them onto the live desktop from a settings form or a tray icon menu.
' Registering copies the live desktop into the selected slot, and deleting empties it. Switching
' can first save the live desktop back into the slot last in use (previousSelectedIndex), then
' replaces the desktop's files with the target slot's. Slot states live in desktopStates and are
' mirrored into an INI file, which also drives the combo captions and which tray items are
' enabled. Form1_Load must run first: it restores settings, builds folders and menus, and sets
' LockFlg once the trial period has passed, which disables switching everywhere. A user close only
' hides the form to the tray; closes for other reasons, such as Application.Exit, end the program.
Imports System.IO
Imports System.Windows.Forms.Form
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Threading
Imports System.Globalization

Public Class Form1
    ''' <summary>
    ''' Registration key, read from the INI or, when blank there, from the application's registry
    ''' key; it is compared with a fixed literal to unlock the program.
    ''' </summary>
    Dim gRegistKey As String
    ''' <summary>
    ''' Start of the trial period, resolved in Form1_Load from the registry StartDate value and
    ''' compared with the time five days back.
    ''' </summary>
    Dim dtCreate As DateTime
    ''' <summary>
    ''' 0 normally and 1 once the trial has expired; every place that enables the change button or
    ''' tray slot items checks it and keeps them disabled while it is 1.
    ''' </summary>
    Public LockFlg As Integer = 0
    ' Windowsのタイトルバーをドラッグする様にフォームをドラッグ
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCAPTION As Integer = 2
    ' 定数宣言
    Private WithEvents notifyIcon As New NotifyIcon()
    ''' <summary>
    ''' Tray menu shared by all the builders below; UpdateTaskbarMenu and CreateTaskbarMenu both
    ''' clear it and put the ten slot items first, so menu positions 0 to 9 map to Desktop1 to
    ''' Desktop10.
    ''' </summary>
    Private desktopContextMenu As New ContextMenuStrip()
    ''' <summary>
    ''' Holds the plain "DesktopN" items added in Form1_Load, which Desktop_Click checks and
    ''' unchecks as a group.
    ''' </summary>
    Private desktops As New List(Of ToolStripMenuItem)()
    ''' <summary>
    ''' Text of the item last clicked in Desktop_Click.
    ''' </summary>
    Private currentDesktop As String
    Private Const WM_COMMAND As Integer = &H111
    ''' <summary>
    ''' Passed as the wParam of the WM_COMMAND that RefreshDesktop sends.
    ''' </summary>
    Private Const MIN_ALL As Integer = &H1A3
    ''' <summary>
    ''' Zero-based slot whose files are currently on the desktop; ChangeButton_Click offers to save
    ''' the live desktop into it before switching, and registering, deleting and switching all reset
    ''' it to the combo selection.
    ''' </summary>
    Private previousSelectedIndex As Integer = 0
    ''' <summary>
    ''' "Japanese" or "English", set by JapSet or EngSet, saved to the INI on close and used to pick
    ''' the wording of the switch prompt.
    ''' </summary>
    Dim IniLanguage As String
    ''' <summary>
    ''' These caption and message fields are filled by JapSet or EngSet and must be set before the
    ''' tray menu is built, since the menu builders read them.
    ''' </summary>
    Dim SetupScreenMsg As String
    Dim ExitMsg As String
    Dim RegistrationMsg As String
    Dim DeletionMsg As String
    Dim DesktopSwitchoverMsg As String
    Dim ExpirationOfaTerm As String
    ' iniファイルの読込/書込を行うためのインスタンスを生成
    Dim strPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
    ''' <summary>
    ''' The INI file is &lt;exe folder&gt;\&lt;exe name&gt;.ini; strIniPath below holds the same
    ''' path for the file-existence and creation-time checks.
    ''' </summary>
    Dim Ini As New ClsIni(strPath & "\" & System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".ini")
    Dim strIniPath As String = strPath & "\" & System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".ini"
    ' アプリケーションのファイルパスを取得
    Dim appFolderPath As String = Path.GetDirectoryName(Application.ExecutablePath)

    ''' <summary>
    ''' Maps "Desktop1" to "Desktop10" to "registered" or "empty"; filled in Form1_Load and written
    ''' back to the DesktopStates INI section.
    ''' </summary>
    Dim desktopStates As New Dictionary(Of String, String)
    Dim desktopStatusList As New List(Of String)()
    ' 画面の横幅と高さ
    Private Declare Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
    Private Const SM_CXSCREEN As Integer = &H0
    Private Const SM_CYSCREEN As Integer = &H1
    ''' <summary>
    ''' Called with SM_CXSCREEN and SM_CYSCREEN to get the primary screen's width and height in
    ''' pixels for the position check in Form1_Load.
    ''' </summary>
    Private Declare Function GetSystemMetrics Lib "user32.dll" (ByVal nIndex As Integer) As Integer

    '###########################################################
    ' # Name          : RefreshDesktop
    ' # Content       : デスクトップの再描画
    '###########################################################
    Private Sub RefreshDesktop()
        ' Sent after desktop files are replaced so the shell window is notified. If no "Progman"
        ' window exists, FindWindow returns IntPtr.Zero. The window is named by its title, as Mono
        ' cannot pass Nothing for a Declare's String.
        SendMessage(FindWindow("Progman", "Program Manager"), WM_COMMAND, MIN_ALL, 0)
    End Sub

    '###########################################################
    ' # Name          : OnFormClosing
    ' # Content       : フォームを閉じる際の設定保存と非表示処理
    '###########################################################
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' チェックボックスの状態に応じて AutoStart の値を設定
        Dim startup As String
        ' AutoStart is stored as "1" or "0", the same strings Form1_Load compares when restoring
        ' the checkbox.
        If CheckBox1.Checked Then
            startup = "1"
        Else
            startup = "0"
        End If
        ' フォームの位置を取得
        Ini.WriteProfileString("WindowPosition", "Left", Me.Left)
        Ini.WriteProfileString("WindowPosition", "Top", Me.Top)

        Ini.WriteProfileString("Settings", "AutoStart", startup)
        ' 使用言語の保存
        Ini.WriteProfileString("Settings", "Language", IniLanguage)

        ' レジストKeyの保存
        Ini.WriteProfileString("Settings", "RegKey", Form2.txtRegistKey.Text)

        ' デスクトップの状態をiniファイルに保存
        For i As Integer = 1 To 10
            ' CheckIfRegistered indexes desktopStates directly, so each DesktopN key must already
            ' be loaded (Form1_Load does this) or a KeyNotFoundException is thrown; any value
            ' other than "registered" is saved as "empty".
            Dim desktopName As String = $"Desktop{i}"
            Dim state As String = If(CheckIfRegistered(desktopName), "registered", "empty")
            Ini.WriteProfileString("DesktopStates", desktopName, state)
        Next

        ' MyBase.OnFormClosing raises the FormClosing event, so Form1_FormClosing runs inside
        ' this call and writes the same INI keys a second time. SelectedDesktop is written here
        ' only when no handler cancelled the close.
        MyBase.OnFormClosing(e)
        If Not e.Cancel Then
            ' 選択されているコンボボックスのインデックスを保存
            Ini.WriteProfileString("Settings", "SelectedDesktop", (ComboBox1.SelectedIndex + 1).ToString())
        End If
        ' ユーザーが閉じた場合は終了せずにフォームを隠す
        If e.CloseReason = CloseReason.UserClosing Then
            ' Cancelling a user close and hiding keeps the tray icon and the process alive;
            ' Application.Exit closes with a different reason, so that close goes ahead.
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    '###########################################################
    ' # Name          : Form1_Load
    ' # Content       : フォームロード時の初期設定
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'WindowsレジストリにアクセスCreatesubKey(キー,True)
        Dim regkey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\dktpChanger")
        ' 画面の横幅と高さ
        Dim screenWidth As Integer = GetSystemMetrics(SM_CXSCREEN)
        Dim screenHeight As Integer = GetSystemMetrics(SM_CYSCREEN)
        ' iniファイルの座標を格納する変数を0で初期化
        Dim Xini As Integer = 0
        Dim Yini As Integer = 0
        ' フォームのタスクバーへの表示
        Me.ShowInTaskbar = True
        ' フォームの表示
        Me.Visible = True
        ' Equal minimum and maximum sizes pin the form at its designed size.
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size
        ' The current position is the default when none is saved; a saved value at or beyond the
        ' screen's width or height falls back to 0 so the form is not off-screen. With a width of
        ' 1920, a saved Left of 2500 becomes 0, while 300 is kept.
        Xini = Ini.GetProfileString("WindowPosition", "Left", Me.Left)
        If screenWidth > Xini Then
            Me.Left = Xini

        Else
            Me.Left = 0
        End If
        Yini = Ini.GetProfileString("WindowPosition", "Top", Me.Top)
        If screenHeight > Yini Then
            Me.Top = Yini
        Else
            Me.Top = 0
        End If
        'iniファイルのデータを読み込んでCheckBox1にセットする
        Dim autoStart As String = Ini.GetProfileString("Settings", "AutoStart", "0")
        IniLanguage = Ini.GetProfileString("Settings", "Language", "Japanese")
        ' The key is looked up in the INI first and, only when that is blank, in the value saved
        ' under the registry key opened above.
        gRegistKey = Ini.GetProfileString("Settings", "RegKey", "")
        If gRegistKey = "" Then
            gRegistKey = regkey.GetValue("RegKey", "")
            MsgBox(gRegistKey)
        End If
        Form2.txtRegistKey.Text = gRegistKey
        ' Only an exact match with the fixed key disables the key box and button on Form2, reached
        ' through its default instance; the same comparison later exempts the program from the
        ' trial limit.
        If "158243215978216439" = gRegistKey Then
            Form2.txtRegistKey.Enabled = False
            Form2.btnRegist.Enabled = False
        Else
            Form2.txtRegistKey.Enabled = True
            Form2.btnRegist.Enabled = True
        End If

        '使用開始日付の保存
        If File.Exists(strIniPath) Then
            '削除する前にファイル作成日時を取得しておく
            Dim dt As DateTime = File.GetCreationTime(strIniPath)
            ' With an INI file present, the registry StartDate defaults to the file's creation
            ' time and is moved back whenever the file was created earlier than the stored date,
            ' so the earliest date seen is kept. RegistryKey.SetValue stores the DateTime as a
            ' string, which is converted back when read into dtCreate.
            dtCreate = regkey.GetValue("StartDate", dt)
            If dtCreate > dt Then
                regkey.SetValue("StartDate", dt)
                dtCreate = regkey.GetValue("StartDate", Now)
            Else
                dtCreate = regkey.GetValue("StartDate", Now)
            End If
            'ファイル削除時に作成日を最終更新日でUpdateする
            Dim strCreate As String
            ' The INI StartDate is rewritten from the file's creation time on every start.
            strCreate = dt.ToString("yyyy/MM/dd HH:mm:ss")
            Ini.WriteProfileString("Settings", "StartDate", strCreate)
        Else
            '実行初日のデータを上書きした日付を書込み
            dtCreate = regkey.GetValue("StartDate", Now)
            ' Without an INI file, dtCreate comes from the registry if it has a value and from the
            ' current time otherwise; the INI receives the current time as its StartDate.
            Dim dtNow As DateTime = Now
            Dim strStart As String = dtNow.ToString("yyyy/MM/dd HH:mm:ss")
            Ini.WriteProfileString("Settings", "StartDate", strStart)
            'ファイルの作成日時を取得する
            Dim dtIni As DateTime = File.GetCreationTime(strIniPath)
            ' The registry StartDate is written only when none exists, so removing the INI does
            ' not reset the start of the trial.
            If regkey.GetValue("StartDate", Nothing) Is Nothing Then
                regkey.SetValue("StartDate", dtIni)
            End If
        End If
        regkey.Close()

        ' Any language value other than "Japanese" selects English; both setters also rebuild the
        ' tray menu from the INI states.
        If IniLanguage = "Japanese" Then
            JapSet()
        Else
            EngSet()
        End If
        ' Setting Checked raises CheckedChanged whenever the value actually changes, which
        ' rewrites AutoStart and adds or removes the Run registry entry to match.
        If autoStart = "1" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

        ' ComboBox1を初期化
        ComboBox1.Items.Clear()
        desktopContextMenu.Items.Clear()
        ' デスクトップ状態を復元する際にコンボボックスの選択を正しく設定する
        AddHandler ComboBox1.SelectedIndexChanged, AddressOf ComboBox1_SelectedIndexChanged

        ' ToolStripMenuItem にイベントハンドラを追加する
        For Each item As ToolStripMenuItem In desktopContextMenu.Items
            If item.Text.StartsWith("Desktop") Then
                AddHandler item.Click, AddressOf DesktopMenuItem_Click
            End If
        Next

        ' 設定画面を表示するボタンをコンテキストメニューに追加
        Dim showFormMenuItem As New ToolStripMenuItem(SetupScreenMsg)
        AddHandler showFormMenuItem.Click, AddressOf ShowFormMenuItem_Click
        desktopContextMenu.Items.Add(showFormMenuItem)
        ' タスクトレイアイコンのメニューに各デスクトップとその状態を追加
        ' デスクトップの状態を読み込み
        For i = 1 To 10 '↓デスクトップ状態の読込・保存名称修正
            Dim deskTopName As String = $"Desktop{i}"
            ' States come from the DesktopStates INI section and default to "empty"; this fills
            ' desktopStates with keys Desktop1 to Desktop10, which CheckIfRegistered relies on
            ' later.
            desktopStates(deskTopName) = Ini.GetProfileString("DesktopStates", deskTopName, "empty")
            ' コンボボックスにデスクトップを追加
            ComboBox1.Items.Add($"{deskTopName} ({desktopStates(deskTopName)})") '↑ アイテム再生成・追加
            ' タスクトレイの状態見出しに状態を追加
            ' デスクトップメニューアイテムを追加
            Dim desktopItem As New System.Windows.Forms.ToolStripMenuItem($"{deskTopName} ({desktopStates(deskTopName)})")
            ' These captions have the form "Desktop1 (registered)", which TaskbarMenu_Click splits
            ' at the parenthesis.
            AddHandler desktopItem.Click, AddressOf TaskbarMenu_Click
            ' コンテキストメニューに追加
            desktopContextMenu.Items.Add(desktopItem)
        Next '←繰り返し追加
        ' iniファイルから現在選択中のデスクトップのインデックスを読み込む
        Dim selectedIndex As Integer = Ini.GetProfileString("Settings", "SelectedDesktop", "1")
        ' The stored number is one-based: the default "1" selects index 0, and a saved 0 (written
        ' when nothing was selected) gives -1, meaning no selection. Values above 10 make
        ' SelectedIndex throw ArgumentOutOfRangeException. Setting it raises SelectedIndexChanged,
        ' which sets the delete and change buttons.
        ComboBox1.SelectedIndex = selectedIndex - 1
        ' The saved slot is the one used before the next switch; with none saved it stays Desktop1.
        previousSelectedIndex = Math.Max(ComboBox1.SelectedIndex, 0)
        notifyIcon.Icon = Me.Icon
        notifyIcon.Visible = True
        ' タスクトレイアイコンのマウスアップイベントを設定
        AddHandler notifyIcon.MouseUp, AddressOf notifyIcon_MouseUp

        ' デスクトップメニューアイテムを追加
        For i = 1 To 10
            ' A second set of items titled just "DesktopN", kept in desktops for Desktop_Click.
            Dim desktopItem As New ToolStripMenuItem("Desktop" & i)
            desktops.Add(desktopItem)
            AddHandler desktopItem.Click, AddressOf Desktop_Click
            desktopContextMenu.Items.Add(desktopItem)
        Next

        '初期処理としてデスクトップフォルダーを作成
        Dim setDskTp As Integer = 1
        ' Creates the ten slot folders beside the executable when missing, so register, delete and
        ' switch find them; UpdateTaskbarMenu then clears the tray menu and rebuilds it from
        ' desktopStates.
        For setDskTp = 1 To 10
            Dim dName As String = "Desktop" & setDskTp.ToString
            Dim deskPath As String = Path.Combine(appFolderPath, dName)
            If Directory.Exists(deskPath) = False Then
                Directory.CreateDirectory(deskPath)
            End If
        Next
        '現在のデスクトップの状態変更チェック無しに情報更新
        UpdateTaskbarMenu()
        '↓試運用期間の制限処理（仮設定5日）
        If dtCreate < Now.AddDays(-5) And gRegistKey <> "158243215978216439" Then
            LockFlg = 1
            MessageBox.Show(ExpirationOfaTerm, "Warnning")
            ' ボタンを無効化する
            ChangeButton.Enabled = False
        End If
        '↑試運用期間の制限処理（仮設定5日）
    End Sub

    '###########################################################
    ' # Name          : SetAutoStart
    ' # Content       : 自動起動設定処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub SetAutoStart()
        ' Uses the current user's Run key, with the product name as the value name and the
        ' executable path as the data; DeleteValue with False ignores a missing value, so
        ' unchecking when no entry exists does not throw.
        Dim regkey As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
        If CheckBox1.Checked Then
            'チェックが入ったら「Application.ProductName」のキーで「Application.ExecutablePath」を登録
            regkey.SetValue(Application.ProductName, Application.ExecutablePath)
        Else
            'チェックが外されたらキーを削除
            regkey.DeleteValue(Application.ProductName, False)
        End If
        regkey.Close()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        'WM_SYSCOMMAND なおかつ wParam が &HF020 は最小化ボタンクリック
        If m.Msg = &H112 Then
            ' Returning before MyBase.WndProc means a minimize system command never reaches the
            ' default handling; the form is hidden instead.
            If (m.WParam.ToInt32 = &HF020) Then
                'Formの最小化をキャンセルし、フォームを隠す
                Me.Hide()
                Return
            End If
        End If
        MyBase.WndProc(m)

    End Sub

    '###########################################################
    ' # Name          : CreateParams
    ' # Content       : CreateParams プロパティをオーバーライド
    ' # Create        : 2024/8/9
    '###########################################################
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' CreateParams is read when the window handle is created, so the style change applies
            ' from creation.
            Dim param As CreateParams = MyBase.CreateParams
            '最小化ボタンを表示しない
            param.Style = param.Style And Not &H20000
            Return param
        End Get
    End Property

    '###########################################################
    ' # Name          : Form1_Shown
    ' # Content       : 最小化処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' ポップアップメニューを更新
        UpdateTaskbarMenu()
        '初回処理以外にiniファイルを読み込めて、自動起動が指定されていれば起動時に最小化する
        If File.Exists(strIniPath) And CheckBox1.Checked And LockFlg = 0 Then
            ' Hides at start only when the INI existed, autostart is on and the trial is not
            ' locked, so a first run or an expired trial leaves the form visible. The
            ' UpdateTaskbarMenu call above runs after Form1_Load has set LockFlg, so locked tray
            ' items are disabled here.
            HideForm()
        End If
    End Sub
    ''' <summary>
    ''' Hides the window and removes its taskbar button; the tray icon stays.
    ''' </summary>
    Private Sub HideForm()
        Me.Hide()
        Me.ShowInTaskbar = False
    End Sub

    '###########################################################
    ' # Name          : ShowFormMenuItem_Click(sender As Object, e As EventArgs)
    ' # Content       : タスクトレイアイコンのメニューから設定画面を表示
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub ShowFormMenuItem_Click(sender As Object, e As EventArgs)
        ' フォームを表示する
        Me.WindowState = FormWindowState.Normal
        ' Restores the window state and taskbar button and activates the form; Show is not called
        ' here.
        Me.ShowInTaskbar = True
        Me.Activate()
    End Sub

    '###########################################################
    ' # Name          : UpdateTaskbarMenu()
    ' # Content       : フォームの見出しのデスクトップ状態をタスクトレイアイコンのコンテキストメニューに追加
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub UpdateTaskbarMenu()
        ' Rebuilds the tray menu from desktopStates: ten slot items first, then a separator, setup
        ' and exit. The combo selection is read first because only that slot may carry a check
        ' mark.
        Dim selectedIndex As Integer = ComboBox1.SelectedIndex
        desktopContextMenu.Items.Clear()

        For i As Integer = 1 To 10
            Dim desktopName As String = $"Desktop{i}"
            Dim isRegistered As Boolean = CheckIfRegistered(desktopName)
            Dim state As String = If(isRegistered, "registered", "empty")

            ' すでにアイテムが存在するか確認
            Dim desktopItem As ToolStripMenuItem
            If desktopContextMenu.Items.Count < i Then
                ' アイテムが存在しない場合のみ新規作成
                desktopItem = New ToolStripMenuItem()
                ' TaskbarMenuItem_Click turns the clicked item's menu position straight into a
                ' combo index, so the slot items must stay first in the menu.
                AddHandler desktopItem.Click, AddressOf TaskbarMenuItem_Click
                desktopContextMenu.Items.Add(desktopItem)
            Else
                ' 既存のアイテムを再利用
                desktopItem = DirectCast(desktopContextMenu.Items(i - 1), ToolStripMenuItem)
            End If

            desktopItem.Text = $"{desktopName} ({state})"
            ' Slot items are clickable only while registered and while the trial is not locked.
            If LockFlg = 0 Then
                desktopItem.Enabled = isRegistered
            Else
                desktopItem.Enabled = False
            End If
            ' With index 2 selected, Desktop3 is checked if it is registered, and every other slot
            ' item is unchecked.
            desktopItem.Checked = If(i - 1 = selectedIndex, isRegistered, False)
        Next

        ' セパレータを追加
        desktopContextMenu.Items.Add(New ToolStripSeparator())

        ' 設定画面を表示するボタンをコンテキストメニューに追加
        Dim showFormMenuItem As New ToolStripMenuItem(SetupScreenMsg)
        AddHandler showFormMenuItem.Click, AddressOf ShowForm_Click
        desktopContextMenu.Items.Add(showFormMenuItem)

        ' 終了ボタンを追加
        Dim exitMenuItem As New ToolStripMenuItem(ExitMsg)
        AddHandler exitMenuItem.Click, AddressOf Exit_Click
        desktopContextMenu.Items.Add(exitMenuItem)
    End Sub

    '###########################################################
    ' # Name          : ExitMenuItem_Click(sender As Object, e As EventArgs)
    ' # Content       : 終了ボタンをクリックした際のイベントハンドラ
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub ExitMenuItem_Click(sender As Object, e As EventArgs)
        ' アプリケーションを終了
        Application.Exit()
    End Sub

    '###########################################################
    ' # Name          : Desktop_Click(sender As Object, e As EventArgs)
    ' # Content       : デスクトップ選択のクリックを処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub Desktop_Click(sender As Object, e As EventArgs)
        Dim clickedItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' The clicked item's text becomes currentDesktop, and only the item in desktops with the
        ' same text ends up checked.
        currentDesktop = clickedItem.Text

        ' チェック状態を更新
        For Each item As ToolStripMenuItem In desktops
            If item.Text = currentDesktop Then
                item.Checked = True
            Else
                item.Checked = False
            End If
        Next
    End Sub

    '###########################################################
    ' # Name          : notifyIcon_MouseUp(sender As Object, e As MouseEventArgs)
    ' # Content       : タスクトレイアイコンのマウスアップイベントを処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub notifyIcon_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            ' Right button only; the menu is shown first and then moved to the cursor position.
            desktopContextMenu.Show()
            ' サブメニューのリンクを正しく表示するための調整
            Dim pos As Point = Control.MousePosition
            desktopContextMenu.Left = pos.X
            desktopContextMenu.Top = pos.Y
        End If
    End Sub

    '###########################################################
    ' # Name          : DesktopMenuItem_Click(sender As Object, e As EventArgs)
    ' # Content       : タスクトレイアイコンのデスクトップメニューアイテムクリックを処理し、デスクトップを切り替える
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub DesktopMenuItem_Click(sender As Object, e As EventArgs)
        Dim clickedItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' The text must be exactly "DesktopN": "Desktop3" gives 3, while text with a state suffix
        ' such as "Desktop3 (empty)" makes Integer.Parse throw FormatException.
        Dim desktopIndex As Integer = Integer.Parse(clickedItem.Text.Replace("Desktop", ""))
        Dim targetDirectoryName As String = "Desktop" & desktopIndex.ToString()

        ' 選択されたデスクトップの内容を現在のデスクトップフォルダーにコピー
        SwitchDesktop(strPath, targetDirectoryName)
    End Sub
    '###########################################################
    ' # Name          : RegisterButton_Click_1(sender As Object, e As EventArgs) 
    ' # Content       : 登録処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub RegisterButton_Click_1(sender As Object, e As EventArgs) Handles RegisterButton.Click
        ' 未選択の場合の処理を追加
        If ComboBox1.SelectedIndex < 0 Then
            ' Index -1 means nothing is selected; otherwise combo index 2 maps to the folder
            ' Desktop3.
            MessageBox.Show("Please select a desktop from the list.")
            Return ' 未選択の場合は処理を終了
        End If

        ' コンボボックス項目名取得
        Dim desktopName As String = "Desktop" & (ComboBox1.SelectedIndex + 1)
        ' Desktop フォルダーのパス    
        Dim desktopFolder As String = Path.Combine(strPath, desktopName)

        ' 共通デスクトップフォルダーパス
        Dim allDesktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory)

        ' ユーザーデスクトップフォルダーパス
        Dim currentDesktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        ' Desktop フォルダーが存在しない場合は作成
        If Directory.Exists(desktopFolder) Then
            ' Desktop フォルダーの既存のファイルを全て削除
            Dim di As New IO.DirectoryInfo(desktopFolder)
            ' Only top-level files of an existing slot folder are deleted; subfolders are kept.
            Dim fAll As IO.FileInfo()
            fAll = di.GetFiles()

            ' フォルダー内のファイルを1つずつ削除
            Dim fS As IO.FileInfo
            For Each fS In fAll
                fS.Delete()
            Next
        Else
            Directory.CreateDirectory(desktopFolder)
        End If

        ' 共通デスクトップフォルダーのファイルをコピー
        If Directory.Exists(allDesktopFolder) Then
            ' Common desktop files are copied first and user desktop files second, both with
            ' overwrite, so a user file replaces a common file of the same name.
            For Each filePath As String In Directory.GetFiles(allDesktopFolder)
                Dim fileName As String = Path.GetFileName(filePath)
                File.Copy(filePath, Path.Combine(desktopFolder, fileName), True)
            Next
        End If

        ' ユーザーデスクトップフォルダーのファイルをコピー
        For Each filePath As String In Directory.GetFiles(currentDesktopFolder)
            Dim fileName As String = Path.GetFileName(filePath)
            File.Copy(filePath, Path.Combine(desktopFolder, fileName), True)
        Next

        ' Desktopの状態を empty から registed に変更
        SaveDesktopState(desktopName)

        ' iniファイルを更新
        UpdateComboBox()
        ' SaveDesktopState, called above, empties the slot folder again, copies in the user
        ' desktop and marks the slot registered in memory only. This writes the states to the INI,
        ' and it must come before UpdateDesktop, because UpdateTaskbarMenuItems reads slot states
        ' from the INI, not from desktopStates.
        WriteDesktopStatesToIni()
        UpdateDesktop(desktopName)
        ' コンボボックスの再更新
        Dim selectedIndex As Integer = ComboBox1.SelectedIndex
        ' UpdateComboBox clears the items, so the selection is saved before this second rebuild
        ' and reapplied after it.
        UpdateComboBox()
        ' The change button is then enabled only while unlocked, and previousSelectedIndex points
        ' at the slot just registered, which matches the live desktop, so a later switch offers to
        ' save into it.
        ComboBox1.SelectedIndex = selectedIndex

        '切替ボタンの有効化
        ChangeButton.Enabled = (LockFlg = 0)

        '前回選択していたコンボボックスのインデックスを保持
        previousSelectedIndex = ComboBox1.SelectedIndex

        MsgBox(RegistrationMsg)
        UpdateTaskbarMenu()

    End Sub
    '###########################################################
    ' # Name          : DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click 
    ' # Content       : 削除処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        ' 削除するブロック名をコンボボックスから取得
        Dim selectedIndex As Integer = ComboBox1.SelectedIndex

        ' デスクトップフォルダーのパスを構築
        Dim desktopName As String = "Desktop" & (selectedIndex + 1).ToString()
        ' The delete button is enabled by SelectedIndexChanged only while a registered slot is
        ' selected, so the index is normally in the range 0 to 9.
        Dim desktopFolder As String = Path.Combine(strPath, desktopName)

        ' フォルダーが存在する場合、ファイルを全て削除
        If Directory.Exists(desktopFolder) Then
            ' Only top-level files are removed; the folder remains so the slot can be registered
            ' again.
            Dim files As String() = Directory.GetFiles(desktopFolder)
            For Each filePath As String In files
                File.Delete(filePath)
            Next
        End If

        ' デスクトップの状態を empty に変更
        desktopStates(desktopName) = "empty"
        ' The state changes in memory first, then every entry is written to the INI, then the
        ' combo caption and the tray item at the same index are relabelled "DesktopN (empty)" and
        ' disabled.
        SaveDesktopStates()
        UpdateDesktopStatus(desktopName, "empty")

        '前回選択していたコンボボックスのインデックスを保持
        previousSelectedIndex = ComboBox1.SelectedIndex

        ' Pointing previousSelectedIndex at the emptied slot means the next switch finds it
        ' "empty" and does not offer to save into it.
        MsgBox(DeletionMsg)
        UpdateTaskbarMenu()

    End Sub
    '###########################################################
    ' # Name          : TaskbarMenuItem_Click(sender As Object, e As EventArgs)
    ' # Content       : タスクトレイアイコンのメニューから切替処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub TaskbarMenuItem_Click(sender As Object, e As EventArgs)
        'タスクトレイアイコンのコンテキストメニューの各デスクトップの状態が変更された事に合わせてコンボボックスの見出し（デスクトップ名(状態)）を上書きする
        Dim clickedItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' Menu position equals combo index because the ten slot items come first; setting
        ' SelectedIndex raises SelectedIndexChanged before ChangeButton_Click reads the same
        ' index.
        Dim itemIndex As Integer = desktopContextMenu.Items.IndexOf(clickedItem)
        ComboBox1.SelectedIndex = itemIndex
        ChangeButton_Click(sender, e)
        UpdateTaskbarMenu()

    End Sub
    '◆使用見送り（タスクトレイのメニュー項目からデスクトップの切替を行う）
    '###########################################################
    ' # Name          : TaskbarMenu_Click(sender As Object, e As EventArgs)
    ' # Content       : タスクトレイアイコンのメニューから切替処理（保留）
    ' # Create        : 2024/8/9（保留）
    '###########################################################
    Private Sub TaskbarMenu_Click(sender As Object, e As EventArgs)
        Dim clickedItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' In "Desktop1 (registered)" the "(" is at index 9, so Substring(0, 9).Trim() gives
        ' "Desktop1"; text without "(" is shown in a message box and nothing else happens.
        Dim desktopText As String = clickedItem.Text

        ' "Desktop1 (registered)" から "Desktop1" を抽出

        Dim parenIndex As Integer = desktopText.IndexOf("(")

        Dim desktopName As String = ""
        If parenIndex <> -1 Then
            desktopName = desktopText.Substring(0, parenIndex).Trim()
        Else
            MsgBox(desktopText)
            Exit Sub
        End If

        UpdateDesktop(desktopName)
        UpdateTaskbarMenu()

    End Sub
    '###########################################################
    ' # Name          : UpdateDesktop(desktopName As String)
    ' # Content       : 名前の末尾に状態を追加した状態でのデスクトップ名変更処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub UpdateDesktop(desktopName As String)
        ' Whatever name is passed, this refreshes only the enabled state of the tray slot items,
        ' using the INI.
        UpdateTaskbarMenuItems() '↓デスクトップのステータス見出し更新
    End Sub
    '###########################################################
    ' # Name          : UpdateComboBox()
    ' # Content       : 名前の末尾に状態を追加した状態”Desktop?( 状態)”でのコンボボックス処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub UpdateComboBox()
        ' 現在の選択インデックスを保持
        Dim selectedIndex As Integer = ComboBox1.SelectedIndex
        ' Captions here have no space before the parenthesis, as in "Desktop3(registered)", unlike
        ' the "Desktop3 (registered)" form used at load and by UpdateDesktopStatus;
        ' SelectedIndexChanged trims the status, so both forms give the same result. Clearing
        ' drops the selection, which is restored only when it was 0 to 9.
        ComboBox1.Items.Clear()
        For i As Integer = 1 To 10
            Dim desktopName As String = $"Desktop{i}"
            If CheckIfRegistered(desktopName) Then
                ComboBox1.Items.Add($"{desktopName}(registered)")
            Else
                ComboBox1.Items.Add($"{desktopName}(empty)")
            End If
        Next
        ' 選択インデックスを再設定
        If selectedIndex >= 0 AndAlso selectedIndex < ComboBox1.Items.Count Then
            ComboBox1.SelectedIndex = selectedIndex
        End If
    End Sub
    '###########################################################
    ' # Name          : CheckIfRegistered(desktopName As String) As Boolean
    ' # Content       : デスクトップ状態のステータスチェック
    ' # Create        : 2024/8/9
    '###########################################################
    Private Function CheckIfRegistered(desktopName As String) As Boolean
        ' デスクトップの状態を確認

        Return desktopStates(desktopName) = "registered"

    End Function
    '###########################################################
    ' # Name          : CreateDesktopFolder(index As Integer)
    ' # Content       : デスクトップフォルダーの生成
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub CreateDesktopFolder(index As Integer)
        ' デスクトップフォルダを作成
        Dim folderPath As String = Path.Combine(strPath, $"Desktop{index}")
        ' Creates <exe folder>\DesktopN only when it is absent.
        If Not Directory.Exists(folderPath) Then
            Directory.CreateDirectory(folderPath)
        End If
    End Sub
    '###########################################################
    ' # Name          : SaveDesktopState(desktopName As String)
    ' # Content       : 現在の　(Desktop.*)　をデスクトップ状態としてデスクトップフォルダーにセーブする
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub SaveDesktopState(desktopName As String)
        ' デスクトップの状態を保存
        Dim folderPath As String = Path.Combine(strPath, desktopName)
        ' The slot folder must already exist, or Directory.GetFiles throws
        ' DirectoryNotFoundException. It is emptied first, which lets File.Copy run without
        ' overwrite. Only top-level user desktop files are copied, and a failure partway leaves
        ' the slot partly filled with its state unchanged.
        Dim desktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' 現在の状態をデスクトップフォルダにコピー
        ' すべてのファイルを削除
        For Each item In Directory.GetFiles(folderPath)
            File.Delete(item)
        Next

        For Each item In Directory.GetFiles(desktopFolder)
            Dim fileName As String = Path.GetFileName(item)
            File.Copy(item, Path.Combine(folderPath, fileName))
        Next


        ' デスクトップの状態を registered に変更
        desktopStates(desktopName) = "registered"
    End Sub
    '###########################################################
    ' # Name          : WriteDesktopStatesToIni()
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub WriteDesktopStatesToIni()
        ' デスクトップ状態をiniファイルに書き込み
        For Each desktopName In desktopStates.Keys
            ' Every key in desktopStates is written, so the INI receives whatever the dictionary
            ' holds.
            Ini.WriteProfileString("DesktopStates", desktopName, desktopStates(desktopName))
        Next
    End Sub
    '###########################################################
    ' # Name          : UpdateTaskbarMenuSelection()
    ' # Content       : コンテキストメニューの選択を更新するためのメソッド
    ' # Create        : 2024/8/9
    '###########################################################
    Public Sub UpdateTaskbarMenuSelection() ' タスクトレイアイコンのコンテキストメニューの各デスクトップの状態が変更された事に合わせてコンボボックスの見出し（デスクトップ名(状態)）を上書きする
        ' Checks the item at the combo index and unchecks the rest; DirectCast needs every menu
        ' item to be a ToolStripMenuItem, and a ToolStripSeparator makes it throw
        ' InvalidCastException.
        Dim selectedIndex As Integer = ComboBox1.SelectedIndex
        For i As Integer = 0 To desktopContextMenu.Items.Count - 1
            Dim item As ToolStripMenuItem = DirectCast(desktopContextMenu.Items(i), ToolStripMenuItem)
            If i = selectedIndex Then
                item.Checked = True
            Else
                item.Checked = False
            End If
        Next
    End Sub

    '###########################################################
    ' # Name          : ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
    ' # Content       : テスト的に使用している削除/切替ボタンイベント
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The status is taken from between the parentheses: in "Desktop3 (registered)" "(" is at 9
        ' and ")" at 20, so Substring(10, 10) gives "registered"; in "Desktop10(empty)" the result
        ' is Substring(10, 5), "empty".
        Dim selectedItem As String = ComboBox1.SelectedItem.ToString()
        Dim openParenIndex As Integer = selectedItem.IndexOf("(")

        If openParenIndex <> -1 Then
            Dim closeParenIndex As Integer = selectedItem.IndexOf(")", openParenIndex)
            Dim status As String = selectedItem.Substring(openParenIndex + 1, closeParenIndex - openParenIndex - 1).Trim()

            ' "empty" disables both buttons; "registered" enables delete, and enables change only
            ' while unlocked; any other status leaves both buttons as they were.
            If status = "empty" Then
                DeleteButton.Enabled = False
                ChangeButton.Enabled = False
            ElseIf status = "registered" Then
                DeleteButton.Enabled = True
                If LockFlg = 0 Then
                    ChangeButton.Enabled = True
                Else
                    ChangeButton.Enabled = False
                End If
            End If
        Else
            DeleteButton.Enabled = False
            ChangeButton.Enabled = False
        End If
    End Sub
    '###########################################################
    ' # Name          : SetLanguageCulture(language As String)
    ' # Content       : 言語設定処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Function SetLanguageCulture(language As String) As MessageBoxOptions
        Dim culture As CultureInfo
        Dim messageBoxOptions As MessageBoxOptions

        If language = "Japanese" Then
            culture = New CultureInfo("ja-JP")
            messageBoxOptions = MessageBoxOptions.DefaultDesktopOnly
        Else
            culture = New CultureInfo("en-US")
            messageBoxOptions = MessageBoxOptions.DefaultDesktopOnly
        End If
        ' Only the current thread's culture and UI culture change; the MessageBoxOptions returned
        ' is DefaultDesktopOnly for either language.
        Thread.CurrentThread.CurrentCulture = culture
        Thread.CurrentThread.CurrentUICulture = culture

        Return messageBoxOptions
    End Function

    '###########################################################
    ' # Name          : ChangeButton_Click(sender As Object, e As EventArgs) Handles ChangeButton.Click
    ' # Content       : 切替
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub ChangeButton_Click(sender As Object, e As EventArgs) Handles ChangeButton.Click
        ' 切り替え元のデスクトップの状態が "registered" であれば状態を更新
        Dim selectedIndex As Integer = ComboBox1.SelectedIndex
        ' 切り替え先のデスクトップの状態を確認
        If selectedIndex >= 0 AndAlso selectedIndex < 10 Then
            '切替選択したデスクトップのメッセージに切替元のデスクトップ内容を上書きするメッセージ表示
            Dim desktopName As String = $"Desktop{previousSelectedIndex + 1}"
            ' デスクトップの状態が "registered" の場合
            If desktopStates(desktopName) = "registered" Then
                'デスクトップを切り替える前に内容更新を行うかのメッセージボックス表示
                Dim msgText As String
                Dim capText As String
                Dim yesText As String
                Dim noText As String

                ' The prompt text, caption and button labels follow IniLanguage.
                If IniLanguage = "Japanese" Then
                    msgText = $"切り替える前に{desktopName}の内容を最新化しますか？"
                    capText = "確認"
                    yesText = "はい"
                    noText = "いいえ"
                Else
                    msgText = $"Do you want to update the contents of {desktopName} before switching?"
                    capText = "Confirm"
                    yesText = "Yes"
                    noText = "No"
                End If

                Dim customMessageBox As New CustomMessageBox(capText, msgText, yesText, noText)

                ' Example: with Desktop1 in use (0) and Desktop3 selected (2), if Desktop1 is
                ' registered, Yes saves the live desktop into Desktop1 first; any other answer
                ' skips the save. Desktop3's files then replace the desktop, and SwitchDesktop
                ' sets previousSelectedIndex to 2.
                If customMessageBox.ShowDialog() = System.Windows.Forms.DialogResult.Yes Then
                    UpdateDesktopContent(previousSelectedIndex + 1)
                End If
            End If
            ' 切り替え先のデスクトップの状態が "empty" でも "registered" でも処理を行う
            SwitchDesktop(appFolderPath, selectedIndex + 1)
        End If
        RefreshDesktop()
        MsgBox(DesktopSwitchoverMsg)
        ' Rebuilding the tray menu moves its check mark to the newly selected slot.
        UpdateTaskbarMenu()
    End Sub
    '###########################################################
    ' # Name          : SwitchDesktop(basePath As String, index As Integer)
    ' # Content       : デスクトップフォルダーから現在のデスクトップへファイルコピーと現在のデスクトップのリフレッシュを行う
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub SwitchDesktop(basePath As String, index As Integer)
        ' コンボボックス項目名取得
        previousSelectedIndex = ComboBox1.SelectedIndex

        ' previousSelectedIndex is taken from the combo, not from index, so callers must select
        ' the target first. Only top-level files are swapped: all of the user desktop's files are
        ' deleted before the slot's are copied in, so files absent from the slot disappear.
        ' Subfolders and common desktop files are untouched, and a missing slot folder leaves the
        ' desktop with no files.
        Dim desktopName As String = $"Desktop{index}"
        Dim desktopFolder As String = Path.Combine(basePath, desktopName)
        Dim currentDesktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        ' 現在のデスクトップフォルダのファイルを全て削除
        For Each filePath As String In Directory.GetFiles(currentDesktopFolder)
            File.Delete(filePath)
        Next

        ' Desktop フォルダーが存在する場合はコピーを実行
        If Directory.Exists(desktopFolder) Then
            ' Desktop フォルダーの既存のファイルをコピー
            For Each filePath As String In Directory.GetFiles(desktopFolder)
                Dim fileName As String = Path.GetFileName(filePath)
                File.Copy(filePath, Path.Combine(currentDesktopFolder, fileName), True)
            Next
        End If

        RefreshDesktop()
    End Sub
    '###########################################################
    ' # Name          : UpdateDesktopContent(desktopIndex As Integer)
    ' # Content       : デスクトップ入れ替え処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub UpdateDesktopContent(desktopIndex As Integer)
        ' Saves the live desktop into DesktopN (N one-based) by deleting the folder's files and
        ' copying the desktop's top-level files in; the folder must exist or GetFiles throws.
        Dim desktopName As String = $"Desktop{desktopIndex}"

        ' Desktop フォルダーのパスを構築
        Dim desktopFolder As String = Path.Combine(strPath, desktopName)

        ' デスクトップジェネラルフォルダーのパス    
        Dim currentDesktopFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        ' Desktop フォルダーの既存のファイルを削除
        For Each filePath As String In Directory.GetFiles(desktopFolder)
            File.Delete(filePath)
        Next

        ' デスクトップジェネラルフォルダーのファイルをコピー
        For Each filePath As String In Directory.GetFiles(currentDesktopFolder)
            Dim fileName As String = Path.GetFileName(filePath)
            File.Copy(filePath, Path.Combine(desktopFolder, fileName), True)
        Next
    End Sub

    Private Sub UpdateTaskbarMenuItems()
        ' タスクバーメニューのアイテムを更新
        Dim itemIndex As Integer = 1
        ' Items are numbered in menu order; the slots end at the separator. The state comes from
        ' the INI file, not from desktopStates, so it reflects only what has already been written.
        For Each item As ToolStripItem In desktopContextMenu.Items
            If TypeOf item Is ToolStripSeparator Then
                Exit For
            End If

            Dim desktopItem As ToolStripMenuItem = DirectCast(item, ToolStripMenuItem)

            ' デスクトップの状態を取得
            Dim desktopName As String = "Desktop" & itemIndex.ToString()
            Dim newStatus As String = Ini.GetProfileString("DesktopStates", desktopName, "empty")
            ' Any INI state other than "empty" enables the item; with LockFlg 1 every slot item is
            ' disabled.
            If LockFlg = 0 Then
                If newStatus = "empty" Then
                    desktopItem.Enabled = False
                Else
                    desktopItem.Enabled = True
                End If
            Else
                desktopItem.Enabled = False
            End If
            itemIndex += 1
        Next
    End Sub
    ' デスクトップの状態を更新するメソッド
    Private Sub UpdateDesktopStatus(desktopName As String, newStatus As String)
        ' ComboBox1 でデスクトップの状態を更新
        For i As Integer = 0 To 9 '←エラー修正
            ' Index i is both the combo index and the tray menu position of Desktop(i+1); a name
            ' outside Desktop1 to Desktop10 matches nothing, and nothing changes.
            If $"Desktop{i + 1}" = desktopName Then
                Dim updatedDesktopName As String = $"{desktopName} ({newStatus})"
                ComboBox1.Items(i) = updatedDesktopName

                Dim desktopItem As ToolStripMenuItem = DirectCast(desktopContextMenu.Items(i), ToolStripMenuItem)
                desktopItem.Text = updatedDesktopName

                If LockFlg = 0 Then
                    desktopItem.Enabled = Not (newStatus = "empty")
                Else
                    desktopItem.Enabled = False
                End If

                ' iniファイルのデスクトップ状態を更新
                Ini.WriteProfileString("DesktopStates", desktopName, newStatus)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the tray menu from INI states rather than desktopStates, so JapSet and EngSet can run
    ''' before desktopStates is filled.
    ''' </summary>
    Private Sub CreateTaskbarMenu()
        ' タスクトレイコンテキストメニューに各デスクトップとその状態を追加
        desktopContextMenu.Items.Clear()
        ' デスクトップの状態を読み込み
        For i As Integer = 1 To 10
            Dim desktopName As String = $"Desktop{i}"
            If Ini.GetProfileString("DesktopStates", desktopName, "empty") = "empty" Then
                desktopContextMenu.Items.Add($"{desktopName} (empty)")
            Else
                desktopContextMenu.Items.Add($"{desktopName} (registered)")
            End If
            ' The click handler is attached to the item just added, found at position Count minus
            ' 1.
            AddHandler desktopContextMenu.Items(desktopContextMenu.Items.Count - 1).Click, AddressOf TaskbarMenuItem_Click
        Next

        desktopContextMenu.Items.Add(New ToolStripSeparator())

        ' 設定画面表示メニューアイテム
        Dim showSettingsMenuItem As New ToolStripMenuItem(SetupScreenMsg)
        AddHandler showSettingsMenuItem.Click, AddressOf ShowForm_Click
        desktopContextMenu.Items.Add(showSettingsMenuItem)

        ' 終了メニューアイテム
        Dim exitMenuItem As New ToolStripMenuItem(ExitMsg)
        AddHandler exitMenuItem.Click, AddressOf Exit_Click
        desktopContextMenu.Items.Add(exitMenuItem)
        '各メニュー表示
        UpdateTaskbarMenuItems() '↓デスクトップのステータス見出し更新
    End Sub

    ''' <summary>
    ''' Shows the form again after it was hidden and restores it from minimized.
    ''' </summary>
    Private Sub ShowForm_Click(sender As Object, e As EventArgs)
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Application.Exit closes the forms for a reason other than UserClosing, so OnFormClosing
    ''' saves the settings without cancelling and the program ends.
    ''' </summary>
    Private Sub Exit_Click(sender As Object, e As EventArgs)
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Refills desktopStates from the INI, defaulting to "empty"; when the File.Exists test fails,
    ''' the dictionary is left empty.
    ''' </summary>
    Private Sub LoadDesktopStates()
        desktopStates.Clear()

        If File.Exists(strPath) Then
            For i As Integer = 1 To 10
                Dim desktopName As String = "Desktop" & i
                Dim state As String = Ini.GetProfileString("DesktopStates", desktopName, "empty")
                desktopStates.Add(desktopName, state)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes each entry of desktopStates to the DesktopStates section.
    ''' </summary>
    Private Sub SaveDesktopStates()
        For Each kvp As KeyValuePair(Of String, String) In desktopStates
            Ini.WriteProfileString("DesktopStates", kvp.Key, kvp.Value)
        Next
    End Sub

    Private Sub ファイルToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ファイルToolStripMenuItem.Click

    End Sub

    Private Sub 終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了ToolStripMenuItem.Click
        ' 閉じる
        Me.Close()
    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Minimizing by other means drops the taskbar button; the form itself stays minimized.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.ShowInTaskbar = False
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Writes the INI value and updates the Run registry entry right away, so the setting takes
        ' effect without closing the form.
        Dim autostartValue As String = If(CheckBox1.Checked, "1", "0")
        Ini.WriteProfileString("Settings", "AutoStart", autostartValue)
        SetAutoStart()
    End Sub

    ''' <summary>
    ''' Runs inside MyBase.OnFormClosing and writes the same keys, including SelectedDesktop
    ''' unconditionally as index plus 1, which is 0 when nothing is selected.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' チェックボックスの状態に応じて AutoStart の値を設定
        Dim startup As String = If(CheckBox1.Checked, "1", "0")
        ' フォームの位置を取得
        Ini.WriteProfileString("WindowPosition", "Left", Me.Left)
        Ini.WriteProfileString("WindowPosition", "Top", Me.Top)

        Ini.WriteProfileString("Settings", "AutoStart", startup)
        ' 選択されているコンボボックスのインデックスを保存
        Ini.WriteProfileString("Settings", "SelectedDesktop", (ComboBox1.SelectedIndex + 1).ToString())
        ' 使用言語の保存
        Ini.WriteProfileString("Settings", "Language", IniLanguage)

        ' レジストKeyの保存
        Ini.WriteProfileString("Settings", "RegKey", Form2.txtRegistKey.Text)

        ' デスクトップの状態をiniファイルに保存
        For i As Integer = 1 To 10

            Dim desktopName As String = $"Desktop{i}"
            Dim state As String = If(CheckIfRegistered(desktopName), "registered", "empty")
            Ini.WriteProfileString("DesktopStates", desktopName, state)
        Next
    End Sub

    Private Sub EnglishToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnglishToolStripMenuItem.Click
        EngSet()         ' 英語設定
    End Sub

    Private Sub JapaneseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles JapaneseToolStripMenuItem.Click
        JapSet()           ' 日本語設定
    End Sub
    '###########################################################
    ' # Name          : EngSet
    ' # Content       : 英語表記処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub EngSet()
        ' The returned MessageBoxOptions is not used by callers.
        SetLanguageCulture("English")
        ' Replaces every caption and message held in fields, including Form2's, then rebuilds the
        ' tray menu so its setup and exit items show the new text.
        EnglishToolStripMenuItem.Checked = True
        JapaneseToolStripMenuItem.Checked = False
        ' IniLanguage is what the closing code saves, so the chosen language persists to the next
        ' start.
        IniLanguage = "English"
        Me.Text = "DesktopChanger"
        RegisterButton.Text = "Register"
        ChangeButton.Text = "Change"
        DeleteButton.Text = "Delete"
        CheckBox1.Text = "This application is resident when Windows starts up."
        Form2.btnRegist.Text = "Regist"
        Form2.btnBack.Text = "Back"
        '↓Form2言語変更
        Form2.fm2Msg1 = "No registry key has been entered."
        Form2.fm2Msg2 = "The resist key is incorrect."
        Form2.fm2Msg3 = "Thank you for registering."
        SetupScreenMsg = "SetupScreen"
        ExitMsg = "Exit"
        RegistrationMsg = "Registration complete!"
        DeletionMsg = "Deletion complete!"
        DesktopSwitchoverMsg = "Desktop switchover complete!"
        ExpirationOfaTerm = "The trial period has expired. If you wish to continue using the software,
please register it as shareware."
        'タスク　トレイ　メニューに各デスクトップとその状態を追加
        CreateTaskbarMenu()
    End Sub
    '###########################################################
    ' # Name          : JapSet
    ' # Content       : 日本語表記処理
    ' # Create        : 2024/8/9
    '###########################################################
    Private Sub JapSet()
        ' Sets the same fields as EngSet with Japanese text; both setters must cover the same
        ' fields so that switching language replaces every text.
        SetLanguageCulture("Japanese")
        EnglishToolStripMenuItem.Checked = False
        JapaneseToolStripMenuItem.Checked = True
        IniLanguage = "Japanese"
        Me.Text = "デスクトップチェンジャー"
        RegisterButton.Text = "登録"
        ChangeButton.Text = "切替"
        DeleteButton.Text = "削除"
        CheckBox1.Text = "Windows起動時に本アプリを常駐させる。"
        Form2.btnRegist.Text = "登録"
        Form2.btnBack.Text = "戻る"
        Form2.fm2Msg1 = "レジストKeyが入力されていません。"
        Form2.fm2Msg2 = "レジストKeyが正しくありません。"
        Form2.fm2Msg3 = "登録ありがとうございます。"
        SetupScreenMsg = "設定画面"
        ExitMsg = "終了"
        RegistrationMsg = "登録完了！！"
        DeletionMsg = "削除完了！！"
        DesktopSwitchoverMsg = "デスクトップ切替完了！！"
        ExpirationOfaTerm = "試用期限が過ぎました。
継続してお使いになる場合はシェアウェア登録を行ってください。"

        CreateTaskbarMenu()
    End Sub

    Private Sub LicenseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenseToolStripMenuItem.Click
        ' ライセンス表示
        Ini.WriteProfileString("WindowPosition", "Left", Me.Left)
        Ini.WriteProfileString("WindowPosition", "Top", Me.Top)
        ' EXEの位置を求めてForm2を配置する
        Form2.Left = (Me.Left + Me.Width) + 1
        Form2.Top = Me.Top
        ' StartPosition must be Manual for these coordinates to be used; ShowDialog(Me) blocks
        ' this form until Form2 closes.
        Form2.StartPosition = FormStartPosition.Manual
        Form2.ShowDialog(Me)
    End Sub
End Class
