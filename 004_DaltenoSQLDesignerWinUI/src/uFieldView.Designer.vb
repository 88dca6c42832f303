Partial Class uFieldView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents pnl_Surface As System.Windows.Forms.Panel
    Friend WithEvents iml_TreeViewPics As System.Windows.Forms.ImageList
    Friend WithEvents tvw_Fields As System.Windows.Forms.TreeView
    Friend WithEvents btn_GroupMode As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_TableMode As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_ReturnFields As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_CriteriaFields As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_OtherFields As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_UseDisplayName As System.Windows.Forms.ToolBarButton
    Friend WithEvents cm_TreeContext As System.Windows.Forms.ContextMenu
    Friend WithEvents mnu_TreeContext_NewGroup As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_TreeContext_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_TreeContext_Rename As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_TreeContext_NewField As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_TreeContext_Sep As System.Windows.Forms.MenuItem
    Friend WithEvents tbr_DisplaySettings As System.Windows.Forms.ToolBar
    Friend WithEvents iml_ButtonBar As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(uFieldView))
        Me.pnl_Surface = New System.Windows.Forms.Panel
        Me.tvw_Fields = New System.Windows.Forms.TreeView
        Me.iml_TreeViewPics = New System.Windows.Forms.ImageList(Me.components)
        Me.tbr_DisplaySettings = New System.Windows.Forms.ToolBar
        Me.btn_GroupMode = New System.Windows.Forms.ToolBarButton
        Me.btn_TableMode = New System.Windows.Forms.ToolBarButton
        Me.sep = New System.Windows.Forms.ToolBarButton
        Me.btn_ReturnFields = New System.Windows.Forms.ToolBarButton
        Me.btn_CriteriaFields = New System.Windows.Forms.ToolBarButton
        Me.btn_OtherFields = New System.Windows.Forms.ToolBarButton
        Me.sep2 = New System.Windows.Forms.ToolBarButton
        Me.btn_UseDisplayName = New System.Windows.Forms.ToolBarButton
        Me.iml_ButtonBar = New System.Windows.Forms.ImageList(Me.components)
        Me.cm_TreeContext = New System.Windows.Forms.ContextMenu
        Me.mnu_TreeContext_NewGroup = New System.Windows.Forms.MenuItem
        Me.mnu_TreeContext_NewField = New System.Windows.Forms.MenuItem
        Me.mnu_TreeContext_Sep = New System.Windows.Forms.MenuItem
        Me.mnu_TreeContext_Delete = New System.Windows.Forms.MenuItem
        Me.mnu_TreeContext_Rename = New System.Windows.Forms.MenuItem
        Me.pnl_Surface.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Surface
        '
        Me.pnl_Surface.Controls.Add(Me.tvw_Fields)
        Me.pnl_Surface.Controls.Add(Me.tbr_DisplaySettings)
        Me.pnl_Surface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Surface.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Surface.Name = "pnl_Surface"
        Me.pnl_Surface.Size = New System.Drawing.Size(416, 344)
        Me.pnl_Surface.TabIndex = 0
        '
        'tvw_Fields
        '
        Me.tvw_Fields.AllowDrop = True
        Me.tvw_Fields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvw_Fields.HotTracking = True
        Me.tvw_Fields.ImageList = Me.iml_TreeViewPics
        Me.tvw_Fields.LabelEdit = True
        Me.tvw_Fields.Location = New System.Drawing.Point(0, 30)
        Me.tvw_Fields.Name = "tvw_Fields"
        Me.tvw_Fields.Size = New System.Drawing.Size(416, 314)
        Me.tvw_Fields.TabIndex = 0
        '
        'iml_TreeViewPics
        '
        Me.iml_TreeViewPics.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml_TreeViewPics.ImageStream = CType(resources.GetObject("iml_TreeViewPics.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_TreeViewPics.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbr_DisplaySettings
        '
        Me.tbr_DisplaySettings.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btn_GroupMode, Me.btn_TableMode, Me.sep, Me.btn_ReturnFields, Me.btn_CriteriaFields, Me.btn_OtherFields, Me.sep2, Me.btn_UseDisplayName})
        Me.tbr_DisplaySettings.ButtonSize = New System.Drawing.Size(65, 24)
        Me.tbr_DisplaySettings.DropDownArrows = True
        Me.tbr_DisplaySettings.ImageList = Me.iml_ButtonBar
        Me.tbr_DisplaySettings.Location = New System.Drawing.Point(0, 0)
        Me.tbr_DisplaySettings.Name = "tbr_DisplaySettings"
        Me.tbr_DisplaySettings.ShowToolTips = True
        Me.tbr_DisplaySettings.Size = New System.Drawing.Size(416, 30)
        Me.tbr_DisplaySettings.TabIndex = 1
        Me.tbr_DisplaySettings.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'btn_GroupMode
        '
        Me.btn_GroupMode.ImageIndex = 0
        Me.btn_GroupMode.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_GroupMode.Text = "Groups"
        Me.btn_GroupMode.ToolTipText = "Display fields as groups that can be manually constructed for end user presentat" & _
            "ion"
        '
        'btn_TableMode
        '
        Me.btn_TableMode.ImageIndex = 1
        Me.btn_TableMode.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_TableMode.Text = "Tables"
        Me.btn_TableMode.ToolTipText = "Display fields grouped into their respective tables (either cascading or flat)"
        '
        'sep
        '
        Me.sep.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btn_ReturnFields
        '
        Me.btn_ReturnFields.ImageIndex = 2
        Me.btn_ReturnFields.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_ReturnFields.Text = "Return"
        Me.btn_ReturnFields.ToolTipText = "Display fields available for use in return sets."
        '
        'btn_CriteriaFields
        '
        Me.btn_CriteriaFields.ImageIndex = 3
        Me.btn_CriteriaFields.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_CriteriaFields.Text = "Criteria"
        Me.btn_CriteriaFields.ToolTipText = "Display fields available for use in query criteria"
        '
        'btn_OtherFields
        '
        Me.btn_OtherFields.ImageIndex = 4
        Me.btn_OtherFields.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_OtherFields.Text = "Other"
        Me.btn_OtherFields.ToolTipText = "Display other fields"
        '
        'sep2
        '
        Me.sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btn_UseDisplayName
        '
        Me.btn_UseDisplayName.ImageIndex = 5
        Me.btn_UseDisplayName.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_UseDisplayName.Text = "Names"
        Me.btn_UseDisplayName.ToolTipText = "Show Display (Friendly) Names"
        '
        'iml_ButtonBar
        '
        Me.iml_ButtonBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml_ButtonBar.ImageStream = CType(resources.GetObject("iml_ButtonBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_ButtonBar.TransparentColor = System.Drawing.Color.Transparent
        '
        'cm_TreeContext
        '
        Me.cm_TreeContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_TreeContext_NewGroup, Me.mnu_TreeContext_NewField, Me.mnu_TreeContext_Sep, Me.mnu_TreeContext_Delete, Me.mnu_TreeContext_Rename})
        '
        'mnu_TreeContext_NewGroup
        '
        Me.mnu_TreeContext_NewGroup.Index = 0
        Me.mnu_TreeContext_NewGroup.Text = "New Group"
        '
        'mnu_TreeContext_NewField
        '
        Me.mnu_TreeContext_NewField.Index = 1
        Me.mnu_TreeContext_NewField.Text = "New Field"
        '
        'mnu_TreeContext_Sep
        '
        Me.mnu_TreeContext_Sep.Index = 2
        Me.mnu_TreeContext_Sep.Text = "-"
        '
        'mnu_TreeContext_Delete
        '
        Me.mnu_TreeContext_Delete.Index = 3
        Me.mnu_TreeContext_Delete.Text = "Delete"
        '
        'mnu_TreeContext_Rename
        '
        Me.mnu_TreeContext_Rename.Index = 4
        Me.mnu_TreeContext_Rename.Text = "Rename"
        '
        'uFieldView
        '
        Me.Controls.Add(Me.pnl_Surface)
        Me.Name = "uFieldView"
        Me.Size = New System.Drawing.Size(416, 344)
        Me.pnl_Surface.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
