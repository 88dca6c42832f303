Partial Class uPropertyWindow
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lbl_Caption As System.Windows.Forms.Label
    Friend WithEvents PropGrid As System.Windows.Forms.PropertyGrid
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pic_pin As System.Windows.Forms.PictureBox
    Friend WithEvents pic_CaptionPic As System.Windows.Forms.PictureBox
    Friend WithEvents pnl_FullCaption As System.Windows.Forms.Panel
    Friend WithEvents pnl_Caption As System.Windows.Forms.Panel
    Friend WithEvents pnl_Unpinned As System.Windows.Forms.Panel
    Friend WithEvents pic_Unpinned As System.Windows.Forms.PictureBox
    Friend WithEvents pnl_Contents As System.Windows.Forms.Panel
    Friend WithEvents tmr_Expand As System.Timers.Timer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(uPropertyWindow))
        Me.lbl_Caption = New System.Windows.Forms.Label()
        Me.pic_pin = New System.Windows.Forms.PictureBox()
        Me.PropGrid = New System.Windows.Forms.PropertyGrid()
        Me.pic_CaptionPic = New System.Windows.Forms.PictureBox()
        Me.pnl_FullCaption = New System.Windows.Forms.Panel()
        Me.pnl_Caption = New System.Windows.Forms.Panel()
        Me.pnl_Contents = New System.Windows.Forms.Panel()
        Me.pnl_Unpinned = New System.Windows.Forms.Panel()
        Me.pic_Unpinned = New System.Windows.Forms.PictureBox()
        Me.tmr_Expand = New System.Timers.Timer()
        Me.pnl_FullCaption.SuspendLayout()
        Me.pnl_Caption.SuspendLayout()
        Me.pnl_Contents.SuspendLayout()
        Me.pnl_Unpinned.SuspendLayout()
        CType(Me.tmr_Expand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_Caption
        '
        Me.lbl_Caption.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lbl_Caption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Caption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Caption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Caption.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lbl_Caption.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Caption.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Caption.Name = "lbl_Caption"
        Me.lbl_Caption.Size = New System.Drawing.Size(176, 16)
        Me.lbl_Caption.TabIndex = 0
        Me.lbl_Caption.Text = "Properties"
        Me.lbl_Caption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pic_pin
        '
        Me.pic_pin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_pin.Image = CType(resources.GetObject("pic_pin.Image"), System.Drawing.Image)
        Me.pic_pin.Location = New System.Drawing.Point(144, 0)
        Me.pic_pin.Name = "pic_pin"
        Me.pic_pin.Size = New System.Drawing.Size(16, 16)
        Me.pic_pin.TabIndex = 1
        Me.pic_pin.TabStop = False
        '
        'PropGrid
        '
        Me.PropGrid.CommandsVisibleIfAvailable = True
        Me.PropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropGrid.LargeButtons = False
        Me.PropGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropGrid.Location = New System.Drawing.Point(0, 18)
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.Size = New System.Drawing.Size(192, 246)
        Me.PropGrid.TabIndex = 2
        Me.PropGrid.Text = "PropertyGrid1"
        Me.PropGrid.ToolbarVisible = False
        Me.PropGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.PropGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'pic_CaptionPic
        '
        Me.pic_CaptionPic.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pic_CaptionPic.Dock = System.Windows.Forms.DockStyle.Left
        Me.pic_CaptionPic.Image = CType(resources.GetObject("pic_CaptionPic.Image"), System.Drawing.Image)
        Me.pic_CaptionPic.Location = New System.Drawing.Point(0, 1)
        Me.pic_CaptionPic.Name = "pic_CaptionPic"
        Me.pic_CaptionPic.Size = New System.Drawing.Size(16, 16)
        Me.pic_CaptionPic.TabIndex = 3
        Me.pic_CaptionPic.TabStop = False
        '
        'pnl_FullCaption
        '
        Me.pnl_FullCaption.Controls.Add(Me.pnl_Caption)
        Me.pnl_FullCaption.Controls.Add(Me.pic_CaptionPic)
        Me.pnl_FullCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_FullCaption.DockPadding.Bottom = 1
        Me.pnl_FullCaption.DockPadding.Top = 1
        Me.pnl_FullCaption.Location = New System.Drawing.Point(0, 0)
        Me.pnl_FullCaption.Name = "pnl_FullCaption"
        Me.pnl_FullCaption.Size = New System.Drawing.Size(192, 18)
        Me.pnl_FullCaption.TabIndex = 4
        '
        'pnl_Caption
        '
        Me.pnl_Caption.Controls.Add(Me.pic_pin)
        Me.pnl_Caption.Controls.Add(Me.lbl_Caption)
        Me.pnl_Caption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Caption.Location = New System.Drawing.Point(16, 1)
        Me.pnl_Caption.Name = "pnl_Caption"
        Me.pnl_Caption.Size = New System.Drawing.Size(176, 16)
        Me.pnl_Caption.TabIndex = 5
        '
        'pnl_Contents
        '
        Me.pnl_Contents.Controls.Add(Me.PropGrid)
        Me.pnl_Contents.Controls.Add(Me.pnl_FullCaption)
        Me.pnl_Contents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Contents.Location = New System.Drawing.Point(16, 0)
        Me.pnl_Contents.Name = "pnl_Contents"
        Me.pnl_Contents.Size = New System.Drawing.Size(192, 264)
        Me.pnl_Contents.TabIndex = 5
        '
        'pnl_Unpinned
        '
        Me.pnl_Unpinned.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Unpinned.Controls.Add(Me.pic_Unpinned)
        Me.pnl_Unpinned.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Unpinned.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Unpinned.Name = "pnl_Unpinned"
        Me.pnl_Unpinned.Size = New System.Drawing.Size(16, 264)
        Me.pnl_Unpinned.TabIndex = 7
        Me.pnl_Unpinned.Visible = False
        '
        'pic_Unpinned
        '
        Me.pic_Unpinned.BackColor = System.Drawing.SystemColors.Control
        Me.pic_Unpinned.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pic_Unpinned.Image = CType(resources.GetObject("pic_Unpinned.Image"), System.Drawing.Image)
        Me.pic_Unpinned.Location = New System.Drawing.Point(0, 0)
        Me.pic_Unpinned.Name = "pic_Unpinned"
        Me.pic_Unpinned.Size = New System.Drawing.Size(16, 83)
        Me.pic_Unpinned.TabIndex = 4
        Me.pic_Unpinned.TabStop = False
        '
        'tmr_Expand
        '
        Me.tmr_Expand.Interval = 250.0R
        Me.tmr_Expand.SynchronizingObject = Me
        '
        'uPropertyWindow
        '
        Me.Controls.Add(Me.pnl_Contents)
        Me.Controls.Add(Me.pnl_Unpinned)
        Me.Name = "uPropertyWindow"
        Me.Size = New System.Drawing.Size(208, 264)
        Me.pnl_FullCaption.ResumeLayout(False)
        Me.pnl_Caption.ResumeLayout(False)
        Me.pnl_Contents.ResumeLayout(False)
        Me.pnl_Unpinned.ResumeLayout(False)
        CType(Me.tmr_Expand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
