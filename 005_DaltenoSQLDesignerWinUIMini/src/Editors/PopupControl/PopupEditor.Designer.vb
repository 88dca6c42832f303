Namespace Editors.PopupControl

    Partial Class PopupEditor

        Private Sub InitControls()
            Me.pnlBorder = New System.Windows.Forms.Panel
            Me.textEditor = New System.Windows.Forms.TextBox
            Me.dropBtn = New ComboButton
            Me.pnlBorder.SuspendLayout()
            Me.SuspendLayout()
            '
            'pnlBorder
            '
            Me.pnlBorder.BackColor = System.Drawing.SystemColors.Window
            Me.pnlBorder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.pnlBorder.Controls.Add(Me.textEditor)
            Me.pnlBorder.Controls.Add(Me.dropBtn)
            Me.pnlBorder.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlBorder.DockPadding.Left = 2
            Me.pnlBorder.Location = New System.Drawing.Point(0, 0)
            Me.pnlBorder.Name = "pnlBorder"
            Me.pnlBorder.Size = New System.Drawing.Size(200, 20)
            Me.pnlBorder.TabStop = False
            '
            'textEditor
            '
            Me.textEditor.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.textEditor.Dock = System.Windows.Forms.DockStyle.Top
            Me.textEditor.Location = New System.Drawing.Point(2, 0)
            Me.textEditor.Name = "textEditor"
            Me.textEditor.Size = New System.Drawing.Size(178, 13)
            Me.textEditor.TabIndex = 0
            Me.textEditor.Text = ""
            '
            'dropBtn
            '
            Me.dropBtn.Dock = System.Windows.Forms.DockStyle.Right
            Me.dropBtn.Location = New System.Drawing.Point(180, 0)
            Me.dropBtn.Name = "dropBtn"
            Me.dropBtn.Size = New System.Drawing.Size(16, 16)
            Me.TabStop = False
            Me.TabStop = True
            '
            'PopupEditor
            '
            Me.Controls.Add(Me.pnlBorder)
            Me.Name = "PopupEditor"
            Me.Size = New System.Drawing.Size(200, 20)
            Me.pnlBorder.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents pnlBorder As System.Windows.Forms.Panel
        Friend WithEvents textEditor As System.Windows.Forms.TextBox
        Friend WithEvents dropBtn As ComboButton

        Partial Class ComboButton

            'Control overrides dispose to clean up the component list.
            Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                End If
                MyBase.Dispose(disposing)
            End Sub

            'Required by the Control Designer
            Private components As System.ComponentModel.IContainer

            'NOTE: The following procedure is required by the Control Designer
            'It can be modified using the Control Designer.  
            'Do not modify it using the code editor.
            <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
                Me.Name = "UserControl2"
                Me.Size = New System.Drawing.Size(32, 24)
            End Sub

        End Class

    End Class
End Namespace
