Imports System.Windows.Forms


Partial Class fDBParamSpec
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents lbl_Head As Windows.Forms.Label
    Friend WithEvents txt_ProcedureName As Windows.Forms.Label
    Friend WithEvents dg_Param As Windows.Forms.DataGrid
    Friend WithEvents btn_OK As Windows.Forms.Button
    Friend WithEvents btn_Cancel As Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fDBParamSpec))
        Me.lbl_Head = New System.Windows.Forms.Label
        Me.txt_ProcedureName = New System.Windows.Forms.Label
        Me.dg_Param = New System.Windows.Forms.DataGrid
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        CType(Me.dg_Param, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_Head
        '
        Me.lbl_Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_Head.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Head.Name = "lbl_Head"
        Me.lbl_Head.Size = New System.Drawing.Size(440, 24)
        Me.lbl_Head.TabIndex = 0
        Me.lbl_Head.Text = "Please supply parameters for the following stored procedure:"
        Me.lbl_Head.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_ProcedureName
        '
        Me.txt_ProcedureName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_ProcedureName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ProcedureName.Location = New System.Drawing.Point(0, 24)
        Me.txt_ProcedureName.Name = "txt_ProcedureName"
        Me.txt_ProcedureName.Size = New System.Drawing.Size(440, 23)
        Me.txt_ProcedureName.TabIndex = 1
        Me.txt_ProcedureName.Text = "Stored Procedure Name"
        Me.txt_ProcedureName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dg_Param
        '
        Me.dg_Param.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dg_Param.CaptionVisible = False
        Me.dg_Param.DataMember = ""
        Me.dg_Param.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dg_Param.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dg_Param.Location = New System.Drawing.Point(0, 47)
        Me.dg_Param.Name = "dg_Param"
        Me.dg_Param.RowHeadersVisible = False
        Me.dg_Param.RowHeaderWidth = 5
        Me.dg_Param.Size = New System.Drawing.Size(440, 147)
        Me.dg_Param.TabIndex = 0
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_OK.Location = New System.Drawing.Point(128, 204)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(84, 24)
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "OK"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(228, 204)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(84, 24)
        Me.btn_Cancel.TabIndex = 3
        Me.btn_Cancel.Text = "Cancel"
        '
        'fDBParamSpec
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(440, 234)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.dg_Param)
        Me.Controls.Add(Me.txt_ProcedureName)
        Me.Controls.Add(Me.lbl_Head)
        Me.DockPadding.Bottom = 40
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fDBParamSpec"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parameter Specification"
        CType(Me.dg_Param, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
