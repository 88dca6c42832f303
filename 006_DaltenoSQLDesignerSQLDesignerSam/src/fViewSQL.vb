Public Class fViewSQL

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Close.Click
        ' Hiding keeps the instance alive so the same window can be shown again.
        ' Setting DialogResult ends ShowDialog, which enables the owner again; under Mono a bare
        ' Hide leaves the owner disabled.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

End Class
