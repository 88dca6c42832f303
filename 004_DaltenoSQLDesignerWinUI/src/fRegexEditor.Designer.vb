Partial Class fRegexEditor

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
    Friend WithEvents grp_Main As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_Description As System.Windows.Forms.Label
    Friend WithEvents txt_Description As System.Windows.Forms.TextBox
    Friend WithEvents txt_Value As System.Windows.Forms.TextBox
    Friend WithEvents lst_RegexList As System.Windows.Forms.ListBox
    Friend WithEvents btn_AddNew As System.Windows.Forms.Button
    Friend WithEvents btn_Remove As System.Windows.Forms.Button
    Friend WithEvents iml As System.Windows.Forms.ImageList
    Friend WithEvents btn_Update As System.Windows.Forms.Button
    Friend WithEvents btn_Close As System.Windows.Forms.Button
    Friend WithEvents btn_Clear As System.Windows.Forms.Button
    Friend WithEvents llbl_Expression As System.Windows.Forms.LinkLabel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fRegexEditor))
        Me.grp_Main = New System.Windows.Forms.GroupBox()
        Me.llbl_Expression = New System.Windows.Forms.LinkLabel()
        Me.btn_Close = New System.Windows.Forms.Button()
        Me.btn_AddNew = New System.Windows.Forms.Button()
        Me.iml = New System.Windows.Forms.ImageList(Me.components)
        Me.lst_RegexList = New System.Windows.Forms.ListBox()
        Me.txt_Description = New System.Windows.Forms.TextBox()
        Me.lbl_Description = New System.Windows.Forms.Label()
        Me.txt_Value = New System.Windows.Forms.TextBox()
        Me.btn_Remove = New System.Windows.Forms.Button()
        Me.btn_Update = New System.Windows.Forms.Button()
        Me.btn_Clear = New System.Windows.Forms.Button()
        Me.grp_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp_Main
        '
        Me.grp_Main.Controls.Add(Me.llbl_Expression)
        Me.grp_Main.Controls.Add(Me.btn_Close)
        Me.grp_Main.Controls.Add(Me.btn_AddNew)
        Me.grp_Main.Controls.Add(Me.lst_RegexList)
        Me.grp_Main.Controls.Add(Me.txt_Description)
        Me.grp_Main.Controls.Add(Me.lbl_Description)
        Me.grp_Main.Controls.Add(Me.txt_Value)
        Me.grp_Main.Controls.Add(Me.btn_Remove)
        Me.grp_Main.Controls.Add(Me.btn_Update)
        Me.grp_Main.Controls.Add(Me.btn_Clear)
        Me.grp_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Main.Location = New System.Drawing.Point(5, 1)
        Me.grp_Main.Name = "grp_Main"
        Me.grp_Main.Size = New System.Drawing.Size(382, 270)
        Me.grp_Main.TabIndex = 0
        Me.grp_Main.TabStop = False
        '
        'llbl_Expression
        '
        Me.llbl_Expression.Cursor = System.Windows.Forms.Cursors.Hand
        Me.llbl_Expression.Location = New System.Drawing.Point(8, 52)
        Me.llbl_Expression.Name = "llbl_Expression"
        Me.llbl_Expression.Size = New System.Drawing.Size(80, 16)
        Me.llbl_Expression.TabIndex = 8
        Me.llbl_Expression.TabStop = True
        Me.llbl_Expression.Text = "Expression"
        Me.llbl_Expression.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'btn_Close
        '
        Me.btn_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_Close.Location = New System.Drawing.Point(8, 240)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.Size = New System.Drawing.Size(84, 23)
        Me.btn_Close.TabIndex = 7
        Me.btn_Close.Text = "Close"
        '
        'btn_AddNew
        '
        Me.btn_AddNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_AddNew.ImageIndex = 2
        Me.btn_AddNew.ImageList = Me.iml
        Me.btn_AddNew.Location = New System.Drawing.Point(8, 76)
        Me.btn_AddNew.Name = "btn_AddNew"
        Me.btn_AddNew.Size = New System.Drawing.Size(84, 23)
        Me.btn_AddNew.TabIndex = 5
        Me.btn_AddNew.Text = "Add New"
        Me.btn_AddNew.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'iml
        '
        Me.iml.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml.ImageStream = CType(resources.GetObject("iml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml.TransparentColor = System.Drawing.Color.Transparent
        '
        'lst_RegexList
        '
        Me.lst_RegexList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lst_RegexList.IntegralHeight = False
        Me.lst_RegexList.Location = New System.Drawing.Point(96, 168)
        Me.lst_RegexList.Name = "lst_RegexList"
        Me.lst_RegexList.Size = New System.Drawing.Size(280, 95)
        Me.lst_RegexList.TabIndex = 3
        '
        'txt_Description
        '
        Me.txt_Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Description.Enabled = False
        Me.txt_Description.Location = New System.Drawing.Point(96, 16)
        Me.txt_Description.Name = "txt_Description"
        Me.txt_Description.Size = New System.Drawing.Size(280, 20)
        Me.txt_Description.TabIndex = 0
        Me.txt_Description.Text = ""
        '
        'lbl_Description
        '
        Me.lbl_Description.Location = New System.Drawing.Point(8, 20)
        Me.lbl_Description.Name = "lbl_Description"
        Me.lbl_Description.Size = New System.Drawing.Size(84, 16)
        Me.lbl_Description.TabIndex = 9
        Me.lbl_Description.Text = "Description"
        '
        'txt_Value
        '
        Me.txt_Value.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Value.Enabled = False
        Me.txt_Value.Location = New System.Drawing.Point(96, 48)
        Me.txt_Value.Multiline = True
        Me.txt_Value.Name = "txt_Value"
        Me.txt_Value.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Value.Size = New System.Drawing.Size(280, 80)
        Me.txt_Value.TabIndex = 1
        Me.txt_Value.Text = ""
        '
        'btn_Remove
        '
        Me.btn_Remove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Remove.Enabled = False
        Me.btn_Remove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Remove.ImageIndex = 1
        Me.btn_Remove.ImageList = Me.iml
        Me.btn_Remove.Location = New System.Drawing.Point(252, 136)
        Me.btn_Remove.Name = "btn_Remove"
        Me.btn_Remove.Size = New System.Drawing.Size(76, 23)
        Me.btn_Remove.TabIndex = 4
        Me.btn_Remove.Text = "Remove"
        Me.btn_Remove.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btn_Update
        '
        Me.btn_Update.Enabled = False
        Me.btn_Update.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Update.ImageIndex = 0
        Me.btn_Update.ImageList = Me.iml
        Me.btn_Update.Location = New System.Drawing.Point(148, 136)
        Me.btn_Update.Name = "btn_Update"
        Me.btn_Update.Size = New System.Drawing.Size(72, 23)
        Me.btn_Update.TabIndex = 2
        Me.btn_Update.Text = "Update"
        Me.btn_Update.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btn_Clear
        '
        Me.btn_Clear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Clear.ImageIndex = 2
        Me.btn_Clear.ImageList = Me.iml
        Me.btn_Clear.Location = New System.Drawing.Point(8, 104)
        Me.btn_Clear.Name = "btn_Clear"
        Me.btn_Clear.Size = New System.Drawing.Size(84, 23)
        Me.btn_Clear.TabIndex = 6
        Me.btn_Clear.Text = "Clear"
        Me.btn_Clear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'fRegexEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 276)
        Me.Controls.Add(Me.grp_Main)
        Me.DockPadding.Bottom = 5
        Me.DockPadding.Left = 5
        Me.DockPadding.Right = 5
        Me.DockPadding.Top = 1
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fRegexEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Regular Expressions"
        Me.grp_Main.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
