Imports Dalteno.SQLDesigner.WinUI.Editors

Partial Public Class SampleTextboxEditorGB
    Inherits GenericEditorBase

    Friend WithEvents txtText As System.Windows.Forms.TextBox

    Private Sub InitializeComponent()
        Me.txtText = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtText
        '
        Me.txtText.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtText.Location = New System.Drawing.Point(0, 0)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(136, 20)
        Me.txtText.TabIndex = 0
        Me.txtText.Text = ""
        Me.txtText.BackColor = Color.Aqua
        '
        'SampleTextboxEditorGB
        '
        Me.Controls.Add(Me.txtText)
        Me.Name = "SampleTextboxEditorGB"
        Me.Size = New System.Drawing.Size(136, 20)
        Me.ResumeLayout(False)

    End Sub
End Class
