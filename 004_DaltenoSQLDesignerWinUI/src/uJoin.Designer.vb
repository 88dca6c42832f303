Partial Class uJoin
    Inherits System.Windows.Forms.UserControl

#Region " Component Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents iml_JoinImages As System.Windows.Forms.ImageList
    Friend WithEvents cm_Context As System.Windows.Forms.ContextMenu
    Friend WithEvents mnu_SelectLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_SelectRight As System.Windows.Forms.MenuItem
    Friend WithEvents pic_Join As System.Windows.Forms.PictureBox
    Friend WithEvents mnu_Seperator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Properties As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Seperator1 As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uJoin))
        Me.iml_JoinImages = New System.Windows.Forms.ImageList(Me.components)
        Me.cm_Context = New System.Windows.Forms.ContextMenu()
        Me.mnu_Delete = New System.Windows.Forms.MenuItem()
        Me.mnu_Seperator1 = New System.Windows.Forms.MenuItem()
        Me.mnu_SelectLeft = New System.Windows.Forms.MenuItem()
        Me.mnu_SelectRight = New System.Windows.Forms.MenuItem()
        Me.mnu_Seperator2 = New System.Windows.Forms.MenuItem()
        Me.mnu_Properties = New System.Windows.Forms.MenuItem()
        Me.pic_Join = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'iml_JoinImages
        '
        Me.iml_JoinImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml_JoinImages.ImageStream = CType(resources.GetObject("iml_JoinImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_JoinImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'cm_Context
        '
        Me.cm_Context.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_Delete, Me.mnu_Seperator1, Me.mnu_SelectLeft, Me.mnu_SelectRight, Me.mnu_Seperator2, Me.mnu_Properties})
        '
        'mnu_Delete
        '
        Me.mnu_Delete.Index = 0
        Me.mnu_Delete.Text = "Delete"
        '
        'mnu_Seperator1
        '
        Me.mnu_Seperator1.Index = 1
        Me.mnu_Seperator1.Text = "-"
        '
        'mnu_SelectLeft
        '
        Me.mnu_SelectLeft.Index = 2
        Me.mnu_SelectLeft.Text = "Select All Rows From LEFT"
        '
        'mnu_SelectRight
        '
        Me.mnu_SelectRight.Index = 3
        Me.mnu_SelectRight.Text = "Select All Rows From RIGHT"
        '
        'mnu_Seperator2
        '
        Me.mnu_Seperator2.Index = 4
        Me.mnu_Seperator2.Text = "-"
        '
        'mnu_Properties
        '
        Me.mnu_Properties.Index = 5
        Me.mnu_Properties.Text = "Properties"
        '
        'pic_Join
        '
        Me.pic_Join.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pic_Join.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pic_Join.Location = New System.Drawing.Point(0, 0)
        Me.pic_Join.Name = "pic_Join"
        Me.pic_Join.Size = New System.Drawing.Size(16, 16)
        Me.pic_Join.TabIndex = 0
        Me.pic_Join.TabStop = False
        '
        'uJoin
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pic_Join)
        Me.Name = "uJoin"
        Me.Size = New System.Drawing.Size(16, 16)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
