Public Class fQueryResult
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Close.Click
        ' Hides rather than closing, so the form is not disposed and can be shown again.
        ' Setting DialogResult ends ShowDialog, which enables the owner again; under Mono a bare
        ' Hide leaves the owner disabled.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub
End Class
