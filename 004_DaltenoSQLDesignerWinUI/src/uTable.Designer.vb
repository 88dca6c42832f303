Partial Class uTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        _table = Nothing
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnl As System.Windows.Forms.Panel
    Friend WithEvents stb_Status As System.Windows.Forms.StatusBar
    Friend WithEvents lbl_Caption As System.Windows.Forms.Label
    Friend WithEvents lst_Fields As System.Windows.Forms.ListBox
    Friend WithEvents pic_Close As System.Windows.Forms.PictureBox
    Friend WithEvents cm As System.Windows.Forms.ContextMenu
    Friend WithEvents mi_NewField As System.Windows.Forms.MenuItem
    Friend WithEvents mi_DeleteField As System.Windows.Forms.MenuItem
    Friend WithEvents pic_MinRest As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(uTable))
        Me.pnl = New System.Windows.Forms.Panel()
        Me.pic_MinRest = New System.Windows.Forms.PictureBox()
        Me.pic_Close = New System.Windows.Forms.PictureBox()
        Me.lst_Fields = New System.Windows.Forms.ListBox()
        Me.stb_Status = New System.Windows.Forms.StatusBar()
        Me.lbl_Caption = New System.Windows.Forms.Label()
        Me.cm = New System.Windows.Forms.ContextMenu()
        Me.mi_NewField = New System.Windows.Forms.MenuItem()
        Me.mi_DeleteField = New System.Windows.Forms.MenuItem()
        Me.pnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl
        '
        Me.pnl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl.Controls.Add(Me.pic_MinRest)
        Me.pnl.Controls.Add(Me.pic_Close)
        Me.pnl.Controls.Add(Me.lst_Fields)
        Me.pnl.Controls.Add(Me.stb_Status)
        Me.pnl.Controls.Add(Me.lbl_Caption)
        Me.pnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl.Location = New System.Drawing.Point(0, 0)
        Me.pnl.Name = "pnl"
        Me.pnl.Size = New System.Drawing.Size(152, 140)
        Me.pnl.TabIndex = 0
        '
        'pic_MinRest
        '
        Me.pic_MinRest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_MinRest.Location = New System.Drawing.Point(114, 1)
        Me.pic_MinRest.Name = "pic_MinRest"
        Me.pic_MinRest.Size = New System.Drawing.Size(16, 16)
        Me.pic_MinRest.TabIndex = 11
        Me.pic_MinRest.TabStop = False
        '
        'pic_Close
        '
        Me.pic_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_Close.Image = CType(resources.GetObject("pic_Close.Image"), System.Drawing.Image)
        Me.pic_Close.Location = New System.Drawing.Point(130, 1)
        Me.pic_Close.Name = "pic_Close"
        Me.pic_Close.Size = New System.Drawing.Size(16, 16)
        Me.pic_Close.TabIndex = 8
        Me.pic_Close.TabStop = False
        '
        'lst_Fields
        '
        Me.lst_Fields.AllowDrop = True
        Me.lst_Fields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst_Fields.IntegralHeight = False
        Me.lst_Fields.Location = New System.Drawing.Point(0, 18)
        Me.lst_Fields.Name = "lst_Fields"
        Me.lst_Fields.Size = New System.Drawing.Size(148, 102)
        Me.lst_Fields.TabIndex = 7
        '
        'stb_Status
        '
        Me.stb_Status.Location = New System.Drawing.Point(0, 120)
        Me.stb_Status.Name = "stb_Status"
        Me.stb_Status.Size = New System.Drawing.Size(148, 16)
        Me.stb_Status.TabIndex = 6
        '
        'lbl_Caption
        '
        Me.lbl_Caption.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.lbl_Caption.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_Caption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Caption.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.lbl_Caption.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Caption.Name = "lbl_Caption"
        Me.lbl_Caption.Size = New System.Drawing.Size(148, 18)
        Me.lbl_Caption.TabIndex = 4
        Me.lbl_Caption.Text = "TableName"
        '
        'cm
        '
        Me.cm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mi_NewField, Me.mi_DeleteField})
        '
        'mi_NewField
        '
        Me.mi_NewField.Index = 0
        Me.mi_NewField.Text = "New Field"
        '
        'mi_DeleteField
        '
        Me.mi_DeleteField.Index = 1
        Me.mi_DeleteField.Text = "Delete Field"
        '
        'uTable
        '
        Me.Controls.Add(Me.pnl)
        Me.Name = "uTable"
        Me.Size = New System.Drawing.Size(152, 140)
        Me.pnl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
