Partial Class fValueDataEditor
    Inherits fEditorBase

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents grp_ValueDataType As System.Windows.Forms.GroupBox
    Friend WithEvents rad_UserSupplied As System.Windows.Forms.RadioButton
    Friend WithEvents rad_StaticOptionList As System.Windows.Forms.RadioButton
    Friend WithEvents rad_QueryResultList As System.Windows.Forms.RadioButton
    Friend WithEvents rad_DataTableList As System.Windows.Forms.RadioButton
    Friend WithEvents pnl_UserSupplied As System.Windows.Forms.Panel
    Friend WithEvents lbl_UserSupplied As System.Windows.Forms.Label
    Friend WithEvents pnl_StaticOptionList As System.Windows.Forms.Panel
    Friend WithEvents grd_SOL As System.Windows.Forms.DataGrid
    Friend WithEvents pnl_QueryResultList As System.Windows.Forms.Panel
    Friend WithEvents pnl_DataTableList As System.Windows.Forms.Panel
    Friend WithEvents lbl_DataTableList As System.Windows.Forms.Label
    Friend WithEvents lbl_DTL_Table As System.Windows.Forms.Label
    Friend WithEvents txt_DTL_DataTable As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DTL_KeyField As System.Windows.Forms.Label
    Friend WithEvents txt_DTL_KeyColumn As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DTL_DispField As System.Windows.Forms.Label
    Friend WithEvents txt_DTL_DisplayColumn As System.Windows.Forms.TextBox
    Friend WithEvents txt_QRL_SQL As System.Windows.Forms.TextBox
    Friend WithEvents lbl_QueryResultList As System.Windows.Forms.Label
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents lbl_QRL_ID As System.Windows.Forms.Label
    Friend WithEvents txt_QRL_ID As System.Windows.Forms.TextBox
    Friend WithEvents lbl_QRL_Display As System.Windows.Forms.Label
    Friend WithEvents txt_QRL_Display As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fValueDataEditor))
        Me.rad_UserSupplied = New System.Windows.Forms.RadioButton
        Me.grp_ValueDataType = New System.Windows.Forms.GroupBox
        Me.rad_StaticOptionList = New System.Windows.Forms.RadioButton
        Me.rad_QueryResultList = New System.Windows.Forms.RadioButton
        Me.rad_DataTableList = New System.Windows.Forms.RadioButton
        Me.pnl_UserSupplied = New System.Windows.Forms.Panel
        Me.lbl_UserSupplied = New System.Windows.Forms.Label
        Me.pnl_StaticOptionList = New System.Windows.Forms.Panel
        Me.grd_SOL = New System.Windows.Forms.DataGrid
        Me.pnl_QueryResultList = New System.Windows.Forms.Panel
        Me.lbl_QRL_ID = New System.Windows.Forms.Label
        Me.txt_QRL_ID = New System.Windows.Forms.TextBox
        Me.lbl_QRL_Display = New System.Windows.Forms.Label
        Me.txt_QRL_Display = New System.Windows.Forms.TextBox
        Me.txt_QRL_SQL = New System.Windows.Forms.TextBox
        Me.lbl_QueryResultList = New System.Windows.Forms.Label
        Me.pnl_DataTableList = New System.Windows.Forms.Panel
        Me.txt_DTL_DataTable = New System.Windows.Forms.TextBox
        Me.lbl_DTL_Table = New System.Windows.Forms.Label
        Me.lbl_DataTableList = New System.Windows.Forms.Label
        Me.lbl_DTL_KeyField = New System.Windows.Forms.Label
        Me.txt_DTL_KeyColumn = New System.Windows.Forms.TextBox
        Me.lbl_DTL_DispField = New System.Windows.Forms.Label
        Me.txt_DTL_DisplayColumn = New System.Windows.Forms.TextBox
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.grp_ValueDataType.SuspendLayout()
        Me.pnl_UserSupplied.SuspendLayout()
        Me.pnl_StaticOptionList.SuspendLayout()
        CType(Me.grd_SOL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_QueryResultList.SuspendLayout()
        Me.pnl_DataTableList.SuspendLayout()
        Me.SuspendLayout()
        '
        'rad_UserSupplied
        '
        Me.rad_UserSupplied.Location = New System.Drawing.Point(8, 24)
        Me.rad_UserSupplied.Name = "rad_UserSupplied"
        Me.rad_UserSupplied.Size = New System.Drawing.Size(136, 24)
        Me.rad_UserSupplied.TabIndex = 0
        Me.rad_UserSupplied.Text = "User Supplied Value"
        '
        'grp_ValueDataType
        '
        Me.grp_ValueDataType.Controls.Add(Me.rad_UserSupplied)
        Me.grp_ValueDataType.Controls.Add(Me.rad_StaticOptionList)
        Me.grp_ValueDataType.Controls.Add(Me.rad_QueryResultList)
        Me.grp_ValueDataType.Controls.Add(Me.rad_DataTableList)
        Me.grp_ValueDataType.Location = New System.Drawing.Point(8, 4)
        Me.grp_ValueDataType.Name = "grp_ValueDataType"
        Me.grp_ValueDataType.Size = New System.Drawing.Size(148, 156)
        Me.grp_ValueDataType.TabIndex = 0
        Me.grp_ValueDataType.TabStop = False
        Me.grp_ValueDataType.Text = "Option Value Sources"
        '
        'rad_StaticOptionList
        '
        Me.rad_StaticOptionList.Location = New System.Drawing.Point(8, 56)
        Me.rad_StaticOptionList.Name = "rad_StaticOptionList"
        Me.rad_StaticOptionList.Size = New System.Drawing.Size(136, 24)
        Me.rad_StaticOptionList.TabIndex = 1
        Me.rad_StaticOptionList.Text = "Static List of Options"
        '
        'rad_QueryResultList
        '
        Me.rad_QueryResultList.Location = New System.Drawing.Point(8, 88)
        Me.rad_QueryResultList.Name = "rad_QueryResultList"
        Me.rad_QueryResultList.Size = New System.Drawing.Size(136, 24)
        Me.rad_QueryResultList.TabIndex = 2
        Me.rad_QueryResultList.Text = "List From SQL Query"
        '
        'rad_DataTableList
        '
        Me.rad_DataTableList.Location = New System.Drawing.Point(8, 120)
        Me.rad_DataTableList.Name = "rad_DataTableList"
        Me.rad_DataTableList.Size = New System.Drawing.Size(136, 24)
        Me.rad_DataTableList.TabIndex = 3
        Me.rad_DataTableList.Text = "List From Datatable"
        '
        'pnl_UserSupplied
        '
        Me.pnl_UserSupplied.Controls.Add(Me.lbl_UserSupplied)
        Me.pnl_UserSupplied.Location = New System.Drawing.Point(164, 8)
        Me.pnl_UserSupplied.Name = "pnl_UserSupplied"
        Me.pnl_UserSupplied.Size = New System.Drawing.Size(370, 190)
        Me.pnl_UserSupplied.TabIndex = 1
        Me.pnl_UserSupplied.Visible = False
        '
        'lbl_UserSupplied
        '
        Me.lbl_UserSupplied.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbl_UserSupplied.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UserSupplied.Location = New System.Drawing.Point(16, 16)
        Me.lbl_UserSupplied.Name = "lbl_UserSupplied"
        Me.lbl_UserSupplied.Size = New System.Drawing.Size(338, 154)
        Me.lbl_UserSupplied.TabIndex = 0
        Me.lbl_UserSupplied.Text = "User supplies a value entered using the designated value editor type for this fie" & _
            "ld."
        Me.lbl_UserSupplied.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl_StaticOptionList
        '
        Me.pnl_StaticOptionList.Controls.Add(Me.grd_SOL)
        Me.pnl_StaticOptionList.Location = New System.Drawing.Point(164, 8)
        Me.pnl_StaticOptionList.Name = "pnl_StaticOptionList"
        Me.pnl_StaticOptionList.Size = New System.Drawing.Size(370, 190)
        Me.pnl_StaticOptionList.TabIndex = 3
        Me.pnl_StaticOptionList.Visible = False
        '
        'grd_SOL
        '
        Me.grd_SOL.AllowNavigation = False
        Me.grd_SOL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grd_SOL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grd_SOL.CaptionBackColor = System.Drawing.SystemColors.Control
        Me.grd_SOL.CaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd_SOL.CaptionForeColor = System.Drawing.SystemColors.ControlText
        Me.grd_SOL.CaptionText = "Enter the value options that can apply to this field."
        Me.grd_SOL.CausesValidation = False
        Me.grd_SOL.DataMember = ""
        Me.grd_SOL.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grd_SOL.Location = New System.Drawing.Point(12, 4)
        Me.grd_SOL.Name = "grd_SOL"
        Me.grd_SOL.RowHeadersVisible = False
        Me.grd_SOL.Size = New System.Drawing.Size(348, 174)
        Me.grd_SOL.TabIndex = 0
        '
        'pnl_QueryResultList
        '
        Me.pnl_QueryResultList.Controls.Add(Me.lbl_QRL_ID)
        Me.pnl_QueryResultList.Controls.Add(Me.txt_QRL_ID)
        Me.pnl_QueryResultList.Controls.Add(Me.lbl_QRL_Display)
        Me.pnl_QueryResultList.Controls.Add(Me.txt_QRL_Display)
        Me.pnl_QueryResultList.Controls.Add(Me.txt_QRL_SQL)
        Me.pnl_QueryResultList.Controls.Add(Me.lbl_QueryResultList)
        Me.pnl_QueryResultList.Location = New System.Drawing.Point(164, 8)
        Me.pnl_QueryResultList.Name = "pnl_QueryResultList"
        Me.pnl_QueryResultList.Size = New System.Drawing.Size(370, 190)
        Me.pnl_QueryResultList.TabIndex = 4
        Me.pnl_QueryResultList.Visible = False
        '
        'lbl_QRL_ID
        '
        Me.lbl_QRL_ID.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_QRL_ID.Location = New System.Drawing.Point(21, 140)
        Me.lbl_QRL_ID.Name = "lbl_QRL_ID"
        Me.lbl_QRL_ID.Size = New System.Drawing.Size(156, 16)
        Me.lbl_QRL_ID.TabIndex = 8
        Me.lbl_QRL_ID.Text = "Key Value Column Name"
        '
        'txt_QRL_ID
        '
        Me.txt_QRL_ID.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_QRL_ID.Location = New System.Drawing.Point(181, 136)
        Me.txt_QRL_ID.Name = "txt_QRL_ID"
        Me.txt_QRL_ID.Size = New System.Drawing.Size(168, 20)
        Me.txt_QRL_ID.TabIndex = 1
        Me.txt_QRL_ID.Text = ""
        '
        'lbl_QRL_Display
        '
        Me.lbl_QRL_Display.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_QRL_Display.Location = New System.Drawing.Point(21, 164)
        Me.lbl_QRL_Display.Name = "lbl_QRL_Display"
        Me.lbl_QRL_Display.Size = New System.Drawing.Size(156, 16)
        Me.lbl_QRL_Display.TabIndex = 9
        Me.lbl_QRL_Display.Text = "Display Value Column Name"
        '
        'txt_QRL_Display
        '
        Me.txt_QRL_Display.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_QRL_Display.Location = New System.Drawing.Point(181, 160)
        Me.txt_QRL_Display.Name = "txt_QRL_Display"
        Me.txt_QRL_Display.Size = New System.Drawing.Size(168, 20)
        Me.txt_QRL_Display.TabIndex = 2
        Me.txt_QRL_Display.Text = ""
        '
        'txt_QRL_SQL
        '
        Me.txt_QRL_SQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt_QRL_SQL.Location = New System.Drawing.Point(12, 60)
        Me.txt_QRL_SQL.Multiline = True
        Me.txt_QRL_SQL.Name = "txt_QRL_SQL"
        Me.txt_QRL_SQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_QRL_SQL.Size = New System.Drawing.Size(348, 68)
        Me.txt_QRL_SQL.TabIndex = 0
        Me.txt_QRL_SQL.Text = ""
        '
        'lbl_QueryResultList
        '
        Me.lbl_QueryResultList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbl_QueryResultList.Location = New System.Drawing.Point(16, 4)
        Me.lbl_QueryResultList.Name = "lbl_QueryResultList"
        Me.lbl_QueryResultList.Size = New System.Drawing.Size(348, 48)
        Me.lbl_QueryResultList.TabIndex = 0
        Me.lbl_QueryResultList.Text = "The list options will be supplied from the result of a query that will be execute" & _
            "d at run time. Enter the SQL to be executed here."
        Me.lbl_QueryResultList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl_DataTableList
        '
        Me.pnl_DataTableList.Controls.Add(Me.txt_DTL_DataTable)
        Me.pnl_DataTableList.Controls.Add(Me.lbl_DTL_Table)
        Me.pnl_DataTableList.Controls.Add(Me.lbl_DataTableList)
        Me.pnl_DataTableList.Controls.Add(Me.lbl_DTL_KeyField)
        Me.pnl_DataTableList.Controls.Add(Me.txt_DTL_KeyColumn)
        Me.pnl_DataTableList.Controls.Add(Me.lbl_DTL_DispField)
        Me.pnl_DataTableList.Controls.Add(Me.txt_DTL_DisplayColumn)
        Me.pnl_DataTableList.Location = New System.Drawing.Point(164, 8)
        Me.pnl_DataTableList.Name = "pnl_DataTableList"
        Me.pnl_DataTableList.Size = New System.Drawing.Size(370, 190)
        Me.pnl_DataTableList.TabIndex = 2
        Me.pnl_DataTableList.Visible = False
        '
        'txt_DTL_DataTable
        '
        Me.txt_DTL_DataTable.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_DTL_DataTable.Location = New System.Drawing.Point(180, 79)
        Me.txt_DTL_DataTable.Name = "txt_DTL_DataTable"
        Me.txt_DTL_DataTable.Size = New System.Drawing.Size(168, 20)
        Me.txt_DTL_DataTable.TabIndex = 0
        Me.txt_DTL_DataTable.Text = ""
        '
        'lbl_DTL_Table
        '
        Me.lbl_DTL_Table.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_DTL_Table.Location = New System.Drawing.Point(20, 83)
        Me.lbl_DTL_Table.Name = "lbl_DTL_Table"
        Me.lbl_DTL_Table.Size = New System.Drawing.Size(156, 16)
        Me.lbl_DTL_Table.TabIndex = 3
        Me.lbl_DTL_Table.Text = "DataTable Name:"
        '
        'lbl_DataTableList
        '
        Me.lbl_DataTableList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbl_DataTableList.Location = New System.Drawing.Point(16, 4)
        Me.lbl_DataTableList.Name = "lbl_DataTableList"
        Me.lbl_DataTableList.Size = New System.Drawing.Size(340, 60)
        Me.lbl_DataTableList.TabIndex = 6
        Me.lbl_DataTableList.Text = "The list options will come from a data table whose reference will be supplied to " & _
            "the Query Designer at run time. Specify the Datatable's TableName, Key Value Colu" & _
            "mn Name and Display Value Column Name here."
        Me.lbl_DataTableList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_DTL_KeyField
        '
        Me.lbl_DTL_KeyField.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_DTL_KeyField.Location = New System.Drawing.Point(20, 111)
        Me.lbl_DTL_KeyField.Name = "lbl_DTL_KeyField"
        Me.lbl_DTL_KeyField.Size = New System.Drawing.Size(156, 16)
        Me.lbl_DTL_KeyField.TabIndex = 4
        Me.lbl_DTL_KeyField.Text = "Key Value Column Name"
        '
        'txt_DTL_KeyColumn
        '
        Me.txt_DTL_KeyColumn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_DTL_KeyColumn.Location = New System.Drawing.Point(180, 107)
        Me.txt_DTL_KeyColumn.Name = "txt_DTL_KeyColumn"
        Me.txt_DTL_KeyColumn.Size = New System.Drawing.Size(168, 20)
        Me.txt_DTL_KeyColumn.TabIndex = 1
        Me.txt_DTL_KeyColumn.Text = ""
        '
        'lbl_DTL_DispField
        '
        Me.lbl_DTL_DispField.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbl_DTL_DispField.Location = New System.Drawing.Point(20, 139)
        Me.lbl_DTL_DispField.Name = "lbl_DTL_DispField"
        Me.lbl_DTL_DispField.Size = New System.Drawing.Size(156, 16)
        Me.lbl_DTL_DispField.TabIndex = 5
        Me.lbl_DTL_DispField.Text = "Display Value Column Name"
        '
        'txt_DTL_DisplayColumn
        '
        Me.txt_DTL_DisplayColumn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txt_DTL_DisplayColumn.Location = New System.Drawing.Point(180, 135)
        Me.txt_DTL_DisplayColumn.Name = "txt_DTL_DisplayColumn"
        Me.txt_DTL_DisplayColumn.Size = New System.Drawing.Size(168, 20)
        Me.txt_DTL_DisplayColumn.TabIndex = 2
        Me.txt_DTL_DisplayColumn.Text = ""
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(12, 172)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(64, 24)
        Me.btn_OK.TabIndex = 4
        Me.btn_OK.Text = "OK"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(88, 172)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(64, 24)
        Me.btn_Cancel.TabIndex = 5
        Me.btn_Cancel.Text = "Cancel"
        '
        'fValueDataEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(540, 204)
        Me.Controls.Add(Me.pnl_QueryResultList)
        Me.Controls.Add(Me.pnl_DataTableList)
        Me.Controls.Add(Me.pnl_UserSupplied)
        Me.Controls.Add(Me.pnl_StaticOptionList)
        Me.Controls.Add(Me.grp_ValueDataType)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fValueDataEditor"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Option Value Source"
        Me.grp_ValueDataType.ResumeLayout(False)
        Me.pnl_UserSupplied.ResumeLayout(False)
        Me.pnl_StaticOptionList.ResumeLayout(False)
        CType(Me.grd_SOL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_QueryResultList.ResumeLayout(False)
        Me.pnl_DataTableList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
