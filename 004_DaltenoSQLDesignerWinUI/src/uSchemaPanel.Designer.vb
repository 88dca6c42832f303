<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uSchemaPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If UISettings.HasInstance Then
            UISettings.CloseSurface()
        End If
        Me.ActiveObject = Nothing
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnl_Surface As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(uSchemaPanel))
        Me.pnl_Surface = New System.Windows.Forms.Panel()
        Me.iml_Images = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'pnl_Surface
        '
        Me.pnl_Surface.AutoScroll = True
        Me.pnl_Surface.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.pnl_Surface.AutoScrollMinSize = New System.Drawing.Size(10, 10)
        Me.pnl_Surface.BackColor = System.Drawing.Color.Transparent
        Me.pnl_Surface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Surface.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Surface.Name = "pnl_Surface"
        Me.pnl_Surface.Size = New System.Drawing.Size(672, 448)
        Me.pnl_Surface.TabIndex = 0
        '
        'iml_Images
        '
        Me.iml_Images.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml_Images.ImageStream = CType(resources.GetObject("iml_Images.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_Images.TransparentColor = System.Drawing.Color.Transparent
        '
        'uSchemaPanel
        '
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.AutoScrollMinSize = New System.Drawing.Size(10, 10)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.Controls.Add(Me.pnl_Surface)
        Me.Name = "uSchemaPanel"
        Me.Size = New System.Drawing.Size(672, 448)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents iml_Images As System.Windows.Forms.ImageList

End Class
