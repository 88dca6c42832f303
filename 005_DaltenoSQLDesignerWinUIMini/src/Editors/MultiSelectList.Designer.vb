Namespace Editors
    Partial Class MultiSelectList
        Inherits Dalteno.SQLDesigner.WinUI.Mini.Editors.PopupControl.PopupFormBase

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents lst_Values As System.Windows.Forms.CheckedListBox
        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lst_Values = New System.Windows.Forms.CheckedListBox
            Me.SuspendLayout()
            '
            'lst_Values
            '
            Me.lst_Values.CheckOnClick = True
            Me.lst_Values.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lst_Values.Location = New System.Drawing.Point(0, 0)
            Me.lst_Values.Name = "lst_Values"
            Me.lst_Values.Size = New System.Drawing.Size(288, 199)
            Me.lst_Values.TabIndex = 0
            Me.lst_Values.UseTabStops = False
            '
            'MultiSelectList
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(288, 200)
            Me.Controls.Add(Me.lst_Values)
            Me.Name = "MultiSelectList"
            Me.Text = "UserSpecifiedList"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
