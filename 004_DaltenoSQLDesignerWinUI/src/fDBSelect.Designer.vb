<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDBSelect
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
    Friend WithEvents tab_Tables As System.Windows.Forms.TabPage
    Friend WithEvents tab_Views As System.Windows.Forms.TabPage
    Friend WithEvents tab_Procedures As System.Windows.Forms.TabPage
    Friend WithEvents ckl_Tables As System.Windows.Forms.CheckedListBox
    Friend WithEvents ckl_Views As System.Windows.Forms.CheckedListBox
    Friend WithEvents ckl_Procedures As System.Windows.Forms.CheckedListBox
    Friend WithEvents cm_ProcParam As System.Windows.Forms.ContextMenu
    Friend WithEvents mi_ProcParamSpecify As System.Windows.Forms.MenuItem
    Friend WithEvents tab_SQL As System.Windows.Forms.TabPage
    Friend WithEvents txt_SQL As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fDBSelect))
        Me.tcl_Sources = New System.Windows.Forms.TabControl
        Me.tab_Tables = New System.Windows.Forms.TabPage
        Me.ckl_Tables = New System.Windows.Forms.CheckedListBox
        Me.tab_Views = New System.Windows.Forms.TabPage
        Me.ckl_Views = New System.Windows.Forms.CheckedListBox
        Me.tab_Procedures = New System.Windows.Forms.TabPage
        Me.ckl_Procedures = New System.Windows.Forms.CheckedListBox
        Me.tab_SQL = New System.Windows.Forms.TabPage
        Me.txt_SQL = New System.Windows.Forms.TextBox
        Me.cm_ProcParam = New System.Windows.Forms.ContextMenu
        Me.mi_ProcParamSpecify = New System.Windows.Forms.MenuItem
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.lbl_SQLInfo = New System.Windows.Forms.Label
        Me.tcl_Sources.SuspendLayout()
        Me.tab_Tables.SuspendLayout()
        Me.tab_Views.SuspendLayout()
        Me.tab_Procedures.SuspendLayout()
        Me.tab_SQL.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcl_Sources
        '
        Me.tcl_Sources.Controls.Add(Me.tab_Tables)
        Me.tcl_Sources.Controls.Add(Me.tab_Views)
        Me.tcl_Sources.Controls.Add(Me.tab_Procedures)
        Me.tcl_Sources.Controls.Add(Me.tab_SQL)
        Me.tcl_Sources.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcl_Sources.Location = New System.Drawing.Point(0, 0)
        Me.tcl_Sources.Name = "tcl_Sources"
        Me.tcl_Sources.SelectedIndex = 0
        Me.tcl_Sources.Size = New System.Drawing.Size(300, 392)
        Me.tcl_Sources.TabIndex = 0
        '
        'tab_Tables
        '
        Me.tab_Tables.Controls.Add(Me.ckl_Tables)
        Me.tab_Tables.Location = New System.Drawing.Point(4, 22)
        Me.tab_Tables.Name = "tab_Tables"
        Me.tab_Tables.Size = New System.Drawing.Size(292, 366)
        Me.tab_Tables.TabIndex = 0
        Me.tab_Tables.Text = "Tables"
        '
        'ckl_Tables
        '
        Me.ckl_Tables.CheckOnClick = True
        Me.ckl_Tables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ckl_Tables.IntegralHeight = False
        Me.ckl_Tables.Location = New System.Drawing.Point(0, 0)
        Me.ckl_Tables.Name = "ckl_Tables"
        Me.ckl_Tables.Size = New System.Drawing.Size(292, 366)
        Me.ckl_Tables.Sorted = True
        Me.ckl_Tables.TabIndex = 0
        '
        'tab_Views
        '
        Me.tab_Views.Controls.Add(Me.ckl_Views)
        Me.tab_Views.Location = New System.Drawing.Point(4, 22)
        Me.tab_Views.Name = "tab_Views"
        Me.tab_Views.Size = New System.Drawing.Size(292, 366)
        Me.tab_Views.TabIndex = 1
        Me.tab_Views.Text = "Views"
        '
        'ckl_Views
        '
        Me.ckl_Views.CheckOnClick = True
        Me.ckl_Views.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ckl_Views.IntegralHeight = False
        Me.ckl_Views.Location = New System.Drawing.Point(0, 0)
        Me.ckl_Views.Name = "ckl_Views"
        Me.ckl_Views.Size = New System.Drawing.Size(292, 366)
        Me.ckl_Views.Sorted = True
        Me.ckl_Views.TabIndex = 0
        '
        'tab_Procedures
        '
        Me.tab_Procedures.Controls.Add(Me.ckl_Procedures)
        Me.tab_Procedures.Location = New System.Drawing.Point(4, 22)
        Me.tab_Procedures.Name = "tab_Procedures"
        Me.tab_Procedures.Size = New System.Drawing.Size(292, 366)
        Me.tab_Procedures.TabIndex = 2
        Me.tab_Procedures.Text = "Procedures"
        '
        'ckl_Procedures
        '
        Me.ckl_Procedures.CheckOnClick = True
        Me.ckl_Procedures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ckl_Procedures.IntegralHeight = False
        Me.ckl_Procedures.Location = New System.Drawing.Point(0, 0)
        Me.ckl_Procedures.Name = "ckl_Procedures"
        Me.ckl_Procedures.Size = New System.Drawing.Size(292, 366)
        Me.ckl_Procedures.Sorted = True
        Me.ckl_Procedures.TabIndex = 0
        '
        'tab_SQL
        '
        Me.tab_SQL.Controls.Add(Me.txt_SQL)
        Me.tab_SQL.Controls.Add(Me.lbl_SQLInfo)
        Me.tab_SQL.Location = New System.Drawing.Point(4, 22)
        Me.tab_SQL.Name = "tab_SQL"
        Me.tab_SQL.Size = New System.Drawing.Size(292, 366)
        Me.tab_SQL.TabIndex = 3
        Me.tab_SQL.Text = "SQL Statement"
        '
        'txt_SQL
        '
        Me.txt_SQL.AcceptsReturn = True
        Me.txt_SQL.AcceptsTab = True
        Me.txt_SQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_SQL.Location = New System.Drawing.Point(0, 64)
        Me.txt_SQL.Multiline = True
        Me.txt_SQL.Name = "txt_SQL"
        Me.txt_SQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_SQL.Size = New System.Drawing.Size(292, 302)
        Me.txt_SQL.TabIndex = 0
        Me.txt_SQL.Text = ""
        '
        'cm_ProcParam
        '
        Me.cm_ProcParam.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mi_ProcParamSpecify})
        '
        'mi_ProcParamSpecify
        '
        Me.mi_ProcParamSpecify.Index = 0
        Me.mi_ProcParamSpecify.Text = "Specify Parameters"
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_OK.Location = New System.Drawing.Point(64, 404)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(76, 28)
        Me.btn_OK.TabIndex = 3
        Me.btn_OK.Text = "OK"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(160, 404)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(76, 28)
        Me.btn_Cancel.TabIndex = 4
        Me.btn_Cancel.Text = "Cancel"
        '
        'lbl_SQLInfo
        '
        Me.lbl_SQLInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_SQLInfo.Location = New System.Drawing.Point(0, 0)
        Me.lbl_SQLInfo.Name = "lbl_SQLInfo"
        Me.lbl_SQLInfo.Size = New System.Drawing.Size(292, 64)
        Me.lbl_SQLInfo.TabIndex = 1
        Me.lbl_SQLInfo.Text = "Tables imported using an SQL statement entered here will be imported to the schem" & _
            "a as 'SQL Tables'. This means that whenever a query is run, this SQL will be exec" & _
            "uted to generate the table to be used in the query."
        Me.lbl_SQLInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fDBSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(300, 442)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.tcl_Sources)
        Me.DockPadding.Bottom = 50
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(188, 256)
        Me.Name = "fDBSelect"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database Object Select"
        Me.tcl_Sources.ResumeLayout(False)
        Me.tab_Tables.ResumeLayout(False)
        Me.tab_Views.ResumeLayout(False)
        Me.tab_Procedures.ResumeLayout(False)
        Me.tab_SQL.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents tcl_Sources As System.Windows.Forms.TabControl
    Friend WithEvents lbl_SQLInfo As System.Windows.Forms.Label
End Class
