''' <summary>
''' Modal text prompt that focuses its text box on load and hides itself on OK or Cancel, leaving
''' DialogResult set for the caller to check.
''' </summary>
Public Class fPrompt
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub fPrompt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txt.Focus()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = DialogResult.Cancel
        ' Hiding rather than closing keeps the form undisposed, so its text box can still be read
        ' after ShowDialog returns.
        Me.Hide()
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub
End Class
