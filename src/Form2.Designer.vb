<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form2
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        btnRegist = New Button()
        btnBack = New Button()
        Label1 = New Label()
        txtRegistKey = New TextBox()
        SuspendLayout()
        ' 
        ' btnRegist
        ' 
        btnRegist.Location = New Point(66, 54)
        btnRegist.Name = "btnRegist"
        btnRegist.Size = New Size(83, 33)
        btnRegist.TabIndex = 0
        btnRegist.Text = "登録"
        btnRegist.UseVisualStyleBackColor = True
        ' 
        ' btnBack
        ' 
        btnBack.Location = New Point(175, 54)
        btnBack.Name = "btnBack"
        btnBack.Size = New Size(83, 33)
        btnBack.TabIndex = 1
        btnBack.Text = "戻る"
        btnBack.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(12, 20)
        Label1.Name = "Label1"
        Label1.Size = New Size(58, 15)
        Label1.TabIndex = 2
        Label1.Text = "RegistKey"
        ' 
        ' txtRegistKey
        ' 
        txtRegistKey.Location = New Point(86, 12)
        txtRegistKey.Name = "txtRegistKey"
        txtRegistKey.Size = New Size(195, 23)
        txtRegistKey.TabIndex = 3
        ' 
        ' Form2
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(329, 100)
        Controls.Add(txtRegistKey)
        Controls.Add(Label1)
        Controls.Add(btnBack)
        Controls.Add(btnRegist)
        Name = "Form2"
        Text = "License"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnRegist As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txtRegistKey As TextBox
End Class
