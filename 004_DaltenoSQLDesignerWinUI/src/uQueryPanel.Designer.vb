Partial Class uQueryPanel
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
            End If
            If UISettings.HasInstance Then UISettings.CloseSurface()
            If cm_Fields IsNot Nothing Then RemoveHandler cm_Fields.ElementSelected, AddressOf FieldClicked
            If cm_Operators IsNot Nothing Then RemoveHandler cm_Operators.ElementSelected, AddressOf OperatorClicked
            If cm_Values IsNot Nothing Then RemoveHandler cm_Values.ElementSelected, AddressOf ValueClicked
            MyBase.Dispose(disposing)
        Finally
            System.Windows.Forms.Application.RemoveMessageFilter(Me)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlRows = New System.Windows.Forms.Panel()
        Me.lbl_NoQueryLoaded = New System.Windows.Forms.Label()
        Me.cm_ValuesFields = New System.Windows.Forms.ContextMenu()
        Me.cm_ValuesFunctions = New System.Windows.Forms.ContextMenu()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlRows.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlRows
        '
        Me.pnlRows.AutoScroll = True
        Me.pnlRows.Controls.Add(Me.lbl_NoQueryLoaded)
        Me.pnlRows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRows.Location = New System.Drawing.Point(0, 0)
        Me.pnlRows.Name = "pnlRows"
        Me.pnlRows.Size = New System.Drawing.Size(488, 232)
        Me.pnlRows.TabIndex = 2
        '
        'lbl_NoQueryLoaded
        '
        Me.lbl_NoQueryLoaded.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_NoQueryLoaded.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoQueryLoaded.Location = New System.Drawing.Point(0, 0)
        Me.lbl_NoQueryLoaded.Name = "lbl_NoQueryLoaded"
        Me.lbl_NoQueryLoaded.Size = New System.Drawing.Size(488, 232)
        Me.lbl_NoQueryLoaded.TabIndex = 0
        Me.lbl_NoQueryLoaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_NoQueryLoaded.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = False
        '
        'uQueryPanel
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.pnlRows)
        Me.Name = "uQueryPanel"
        Me.Size = New System.Drawing.Size(488, 232)
        Me.pnlRows.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlRows As System.Windows.Forms.Panel
    Friend WithEvents lbl_NoQueryLoaded As System.Windows.Forms.Label
    Friend WithEvents cm_ValuesFields As System.Windows.Forms.ContextMenu
    Friend WithEvents cm_ValuesFunctions As System.Windows.Forms.ContextMenu
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
