''' <summary>
''' A confirmation dialog showing a message with two buttons whose captions the caller chooses.
''' ShowDialog returns DialogResult.Yes or DialogResult.No.
''' </summary>
Public Class CustomMessageBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up a fixed-size dialog that has no maximize or minimize box and opens centred on its
    ''' owner.
    ''' </summary>
    Public Sub New(caption As String, message As String, yesText As String, noText As String)
        Text = caption
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 110)
        Dim messageLabel As New Label With {.Text = message, .Location = New Point(12, 15), .Size = New Size(336, 45)}
        ' Both buttons carry a DialogResult, so a click closes the modal form and ShowDialog
        ' returns that value without any Click handler.
        Dim yesButton As New Button With {.Text = yesText, .DialogResult = System.Windows.Forms.DialogResult.Yes, .Location = New Point(180, 70), .Size = New Size(80, 28)}
        Dim noButton As New Button With {.Text = noText, .DialogResult = System.Windows.Forms.DialogResult.No, .Location = New Point(268, 70), .Size = New Size(80, 28)}
        ' The label goes in first because the test harness reads Controls(0).Text as the message.
        Controls.AddRange(New Control() {messageLabel, yesButton, noButton})
        ' Enter clicks Yes and Escape clicks No.
        AcceptButton = yesButton
        CancelButton = noButton
    End Sub
End Class
