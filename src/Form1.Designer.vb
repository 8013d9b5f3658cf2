<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Form1))
        RegisterButton = New Button()
        DeleteButton = New Button()
        ComboBox1 = New ComboBox()
        ChangeButton = New Button()
        MenuStrip1 = New MenuStrip()
        ファイルToolStripMenuItem = New ToolStripMenuItem()
        終了ToolStripMenuItem = New ToolStripMenuItem()
        OptionToolStripMenuItem = New ToolStripMenuItem()
        LanguageToolStripMenuItem = New ToolStripMenuItem()
        EnglishToolStripMenuItem = New ToolStripMenuItem()
        JapaneseToolStripMenuItem = New ToolStripMenuItem()
        LicenseToolStripMenuItem = New ToolStripMenuItem()
        CheckBox1 = New CheckBox()
        MenuStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' RegisterButton
        ' 
        RegisterButton.Location = New Point(188, 40)
        RegisterButton.Margin = New Padding(2)
        RegisterButton.Name = "RegisterButton"
        RegisterButton.Size = New Size(58, 29)
        RegisterButton.TabIndex = 1
        RegisterButton.Text = "登録"
        RegisterButton.UseVisualStyleBackColor = True
        ' 
        ' DeleteButton
        ' 
        DeleteButton.Location = New Point(313, 40)
        DeleteButton.Margin = New Padding(2)
        DeleteButton.Name = "DeleteButton"
        DeleteButton.Size = New Size(58, 29)
        DeleteButton.TabIndex = 3
        DeleteButton.Text = "削除"
        DeleteButton.UseVisualStyleBackColor = True
        ' 
        ' ComboBox1
        ' 
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.FormattingEnabled = True
        ComboBox1.Location = New Point(13, 45)
        ComboBox1.Margin = New Padding(2)
        ComboBox1.Name = "ComboBox1"
        ComboBox1.Size = New Size(164, 23)
        ComboBox1.TabIndex = 0
        ' 
        ' ChangeButton
        ' 
        ChangeButton.Location = New Point(250, 41)
        ChangeButton.Margin = New Padding(2)
        ChangeButton.Name = "ChangeButton"
        ChangeButton.Size = New Size(58, 29)
        ChangeButton.TabIndex = 2
        ChangeButton.Text = "切替"
        ChangeButton.UseVisualStyleBackColor = True
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.Items.AddRange(New ToolStripItem() {ファイルToolStripMenuItem, OptionToolStripMenuItem})
        MenuStrip1.Location = New Point(0, 0)
        MenuStrip1.Name = "MenuStrip1"
        MenuStrip1.Padding = New Padding(7, 2, 0, 2)
        MenuStrip1.Size = New Size(386, 24)
        MenuStrip1.TabIndex = 5
        MenuStrip1.Text = "MenuStrip1"
        ' 
        ' ファイルToolStripMenuItem
        ' 
        ファイルToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {終了ToolStripMenuItem})
        ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        ファイルToolStripMenuItem.Size = New Size(48, 20)
        ファイルToolStripMenuItem.Text = "file(&F)"
        ' 
        ' 終了ToolStripMenuItem
        ' 
        終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        終了ToolStripMenuItem.ShortcutKeys = CType((Keys.Control Or Keys.X), Keys)
        終了ToolStripMenuItem.Size = New Size(148, 22)
        終了ToolStripMenuItem.Text = "exit(X)"
        ' 
        ' OptionToolStripMenuItem
        ' 
        OptionToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {LanguageToolStripMenuItem, LicenseToolStripMenuItem})
        OptionToolStripMenuItem.Name = "OptionToolStripMenuItem"
        OptionToolStripMenuItem.Size = New Size(54, 20)
        OptionToolStripMenuItem.Text = "option"
        ' 
        ' LanguageToolStripMenuItem
        ' 
        LanguageToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {EnglishToolStripMenuItem, JapaneseToolStripMenuItem})
        LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        LanguageToolStripMenuItem.Size = New Size(126, 22)
        LanguageToolStripMenuItem.Text = "Language"
        ' 
        ' EnglishToolStripMenuItem
        ' 
        EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        EnglishToolStripMenuItem.Size = New Size(121, 22)
        EnglishToolStripMenuItem.Text = "English"
        ' 
        ' JapaneseToolStripMenuItem
        ' 
        JapaneseToolStripMenuItem.Checked = True
        JapaneseToolStripMenuItem.CheckState = CheckState.Checked
        JapaneseToolStripMenuItem.Name = "JapaneseToolStripMenuItem"
        JapaneseToolStripMenuItem.Size = New Size(121, 22)
        JapaneseToolStripMenuItem.Text = "Japanese"
        ' 
        ' LicenseToolStripMenuItem
        ' 
        LicenseToolStripMenuItem.Name = "LicenseToolStripMenuItem"
        LicenseToolStripMenuItem.Size = New Size(126, 22)
        LicenseToolStripMenuItem.Text = "License"
        ' 
        ' CheckBox1
        ' 
        CheckBox1.AutoSize = True
        CheckBox1.Location = New Point(14, 88)
        CheckBox1.Margin = New Padding(4)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(226, 19)
        CheckBox1.TabIndex = 4
        CheckBox1.Text = "Windows起動時に本アプリを常駐させる。"
        CheckBox1.UseVisualStyleBackColor = True
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(386, 122)
        Controls.Add(CheckBox1)
        Controls.Add(ChangeButton)
        Controls.Add(ComboBox1)
        Controls.Add(DeleteButton)
        Controls.Add(RegisterButton)
        Controls.Add(MenuStrip1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MainMenuStrip = MenuStrip1
        Margin = New Padding(2)
        MaximizeBox = False
        Name = "Form1"
        Text = "デスクトップ チェンジャー"
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents RegisterButton As Button
    Friend WithEvents DeleteButton As Button
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ChangeButton As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents OptionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnglishToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents JapaneseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LicenseToolStripMenuItem As ToolStripMenuItem
End Class
