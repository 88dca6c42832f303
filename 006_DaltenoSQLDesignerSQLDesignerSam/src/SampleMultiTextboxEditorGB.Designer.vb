Imports Dalteno.SQLDesigner.WinUI.Editors

Partial Public Class SampleMultiTextboxEditorGB
    Inherits GenericEditorBase

    Friend WithEvents txtText2 As System.Windows.Forms.TextBox
    Friend WithEvents txtText As System.Windows.Forms.TextBox

    Private Sub InitializeComponent()
        '
        'In this sample, illustrate the use of a multivalue return
        '

        Me.txtText = New System.Windows.Forms.TextBox
        Me.txtText2 = New System.Windows.Forms.TextBox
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
        '
        'txtText2
        '
        Me.txtText2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtText2.Location = New System.Drawing.Point(0, 20)
        Me.txtText2.Name = "txtText2"
        Me.txtText2.Size = New System.Drawing.Size(136, 20)
        Me.txtText2.TabIndex = 1
        Me.txtText2.Text = ""
        '
        'SampleMultiTextboxEditorGB
        '
        Me.Controls.Add(Me.txtText2)
        Me.Controls.Add(Me.txtText)
        Me.Name = "SampleMultiTextboxEditorGB"
        Me.Size = New System.Drawing.Size(136, 40)
        Me.ResumeLayout(False)

    End Sub
End Class
