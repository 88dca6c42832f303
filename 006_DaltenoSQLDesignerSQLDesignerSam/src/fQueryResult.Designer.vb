<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fQueryResult
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents grp_Result As System.Windows.Forms.GroupBox
    Friend WithEvents btn_Close As System.Windows.Forms.Button
    Friend WithEvents dg As System.Windows.Forms.DataGrid

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grp_Result = New System.Windows.Forms.GroupBox
        Me.dg = New System.Windows.Forms.DataGrid
        Me.btn_Close = New System.Windows.Forms.Button
        Me.grp_Result.SuspendLayout()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grp_Result
        '
        Me.grp_Result.Controls.Add(Me.dg)
        Me.grp_Result.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Result.Location = New System.Drawing.Point(4, 1)
        Me.grp_Result.Name = "grp_Result"
        Me.grp_Result.Size = New System.Drawing.Size(684, 330)
        Me.grp_Result.TabIndex = 1
        Me.grp_Result.TabStop = False
        '
        'dg
        '
        Me.dg.DataMember = ""
        Me.dg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dg.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dg.Location = New System.Drawing.Point(3, 16)
        Me.dg.Name = "dg"
        Me.dg.Size = New System.Drawing.Size(678, 311)
        Me.dg.TabIndex = 0
        '
        'btn_Close
        '
        Me.btn_Close.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_Close.Location = New System.Drawing.Point(308, 336)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.TabIndex = 0
        Me.btn_Close.Text = "Close"
        '
        'fQueryResult
        '
        Me.AcceptButton = Me.btn_Close
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(692, 366)
        Me.Controls.Add(Me.btn_Close)
        Me.Controls.Add(Me.grp_Result)
        Me.DockPadding.Bottom = 35
        Me.DockPadding.Left = 4
        Me.DockPadding.Right = 4
        Me.DockPadding.Top = 1
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(580, 330)
        Me.Name = "fQueryResult"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Query Result"
        Me.grp_Result.ResumeLayout(False)
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
