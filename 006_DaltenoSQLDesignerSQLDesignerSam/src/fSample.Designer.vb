Partial Class fSample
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
    Friend WithEvents qp_ReturnSet As Dalteno.SQLDesigner.WinUI.uQueryPanel
    Friend WithEvents grp_QueryDefinition As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_ReturnSet As System.Windows.Forms.Label
    Friend WithEvents lbl_Criteria As System.Windows.Forms.Label
    Friend WithEvents grp_Queries As System.Windows.Forms.GroupBox
    Friend WithEvents btn_RunQuery As System.Windows.Forms.Button
    Friend WithEvents btn_ViewSQL As System.Windows.Forms.Button
    Friend WithEvents lst_QueryList As System.Windows.Forms.ListBox
    Friend WithEvents btn_LoadQuery As System.Windows.Forms.Button
    Friend WithEvents btn_QuerySave As System.Windows.Forms.Button
    Friend WithEvents qp_Criteria As Dalteno.SQLDesigner.WinUI.uQueryPanel
    Friend WithEvents sfd_Query As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btn_QuerySaveAs As System.Windows.Forms.Button
    Friend WithEvents mnu_File As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Quit As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_About As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mm As System.Windows.Forms.MainMenu
    Friend WithEvents mnu_Schemas As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_SchemaNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_SchemaEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Help As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Queries As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_QueryNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_QueryLoad As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_QueryProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_GlobalSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_SQLDesignerHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_SelectDatabase As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_DatabaseFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_DatabaseConnString As System.Windows.Forms.MenuItem
    Friend WithEvents grp_Options As System.Windows.Forms.GroupBox
    Friend WithEvents ckb_FailInvalidCriteria As System.Windows.Forms.CheckBox
    Friend WithEvents llbl_QuerySchema As System.Windows.Forms.LinkLabel
    Friend WithEvents HelpInfo As Dalteno.Components.HelpLib.HelpInfoProvider
    Friend WithEvents mnu_SQLDesignerReference As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_InstallLicense As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Purchase As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Sep4 As System.Windows.Forms.MenuItem
    Friend WithEvents pnl_Q1 As System.Windows.Forms.Panel
    Friend WithEvents pnl_Q2 As System.Windows.Forms.Panel
    Friend WithEvents pnl_Q3 As System.Windows.Forms.Panel
    Friend WithEvents split_QueryPanels As System.Windows.Forms.Splitter
    Friend WithEvents btn_UnBindPanels As System.Windows.Forms.Button
    Friend WithEvents btn_BindPanels As System.Windows.Forms.Button
    Friend WithEvents lbl_FieldDescription As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fSample))
        Me.qp_ReturnSet = New Dalteno.SQLDesigner.WinUI.uQueryPanel
        Me.grp_QueryDefinition = New System.Windows.Forms.GroupBox
        Me.split_QueryPanels = New System.Windows.Forms.Splitter
        Me.pnl_Q2 = New System.Windows.Forms.Panel
        Me.qp_Criteria = New Dalteno.SQLDesigner.WinUI.uQueryPanel
        Me.lbl_Criteria = New System.Windows.Forms.Label
        Me.pnl_Q1 = New System.Windows.Forms.Panel
        Me.lbl_ReturnSet = New System.Windows.Forms.Label
        Me.llbl_QuerySchema = New System.Windows.Forms.LinkLabel
        Me.pnl_Q3 = New System.Windows.Forms.Panel
        Me.btn_RunQuery = New System.Windows.Forms.Button
        Me.btn_ViewSQL = New System.Windows.Forms.Button
        Me.btn_QuerySave = New System.Windows.Forms.Button
        Me.btn_QuerySaveAs = New System.Windows.Forms.Button
        Me.lbl_FieldDescription = New System.Windows.Forms.Label
        Me.grp_Queries = New System.Windows.Forms.GroupBox
        Me.lst_QueryList = New System.Windows.Forms.ListBox
        Me.btn_LoadQuery = New System.Windows.Forms.Button
        Me.sfd_Query = New System.Windows.Forms.SaveFileDialog
        Me.mm = New System.Windows.Forms.MainMenu
        Me.mnu_File = New System.Windows.Forms.MenuItem
        Me.mnu_SelectDatabase = New System.Windows.Forms.MenuItem
        Me.mnu_DatabaseFile = New System.Windows.Forms.MenuItem
        Me.mnu_DatabaseConnString = New System.Windows.Forms.MenuItem
        Me.mnu_GlobalSettings = New System.Windows.Forms.MenuItem
        Me.mnu_Sep1 = New System.Windows.Forms.MenuItem
        Me.mnu_Quit = New System.Windows.Forms.MenuItem
        Me.mnu_Schemas = New System.Windows.Forms.MenuItem
        Me.mnu_SchemaNew = New System.Windows.Forms.MenuItem
        Me.mnu_SchemaEdit = New System.Windows.Forms.MenuItem
        Me.mnu_Queries = New System.Windows.Forms.MenuItem
        Me.mnu_QueryNew = New System.Windows.Forms.MenuItem
        Me.mnu_QueryLoad = New System.Windows.Forms.MenuItem
        Me.mnu_Sep2 = New System.Windows.Forms.MenuItem
        Me.mnu_QueryProperties = New System.Windows.Forms.MenuItem
        Me.mnu_Help = New System.Windows.Forms.MenuItem
        Me.mnu_SQLDesignerHelp = New System.Windows.Forms.MenuItem
        Me.mnu_SQLDesignerReference = New System.Windows.Forms.MenuItem
        Me.mnu_Sep3 = New System.Windows.Forms.MenuItem
        Me.mnu_About = New System.Windows.Forms.MenuItem
        Me.mnu_Sep4 = New System.Windows.Forms.MenuItem
        Me.mnu_Purchase = New System.Windows.Forms.MenuItem
        Me.mnu_InstallLicense = New System.Windows.Forms.MenuItem
        Me.grp_Options = New System.Windows.Forms.GroupBox
        Me.btn_UnBindPanels = New System.Windows.Forms.Button
        Me.ckb_FailInvalidCriteria = New System.Windows.Forms.CheckBox
        Me.btn_BindPanels = New System.Windows.Forms.Button
        Me.HelpInfo = New Dalteno.Components.HelpLib.HelpInfoProvider(Me.components)
        Me.grp_QueryDefinition.SuspendLayout()
        Me.pnl_Q2.SuspendLayout()
        Me.pnl_Q1.SuspendLayout()
        Me.pnl_Q3.SuspendLayout()
        Me.grp_Queries.SuspendLayout()
        Me.grp_Options.SuspendLayout()
        Me.SuspendLayout()
        '
        'qp_ReturnSet
        '
        Me.qp_ReturnSet.AutoScroll = True
        Me.qp_ReturnSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.qp_ReturnSet.DragRowColor = System.Drawing.Color.Azure
        Me.qp_ReturnSet.FieldLinkLabelColor = System.Drawing.Color.Navy
        Me.qp_ReturnSet.GroupColor1 = System.Drawing.SystemColors.Control
        Me.qp_ReturnSet.GroupColor2 = System.Drawing.SystemColors.ControlLight
        Me.qp_ReturnSet.GroupColor3 = System.Drawing.SystemColors.ControlLightLight
        Me.HelpInfo.SetHelpMode(Me.qp_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.qp_ReturnSet, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.qp_ReturnSet, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.qp_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Context)
        Me.HelpInfo.SetHelpOffLineFormat(Me.qp_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.qp_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.qp_ReturnSet, CType(3, Long))
        Me.qp_ReturnSet.InvalidColor = System.Drawing.Color.PeachPuff
        Me.qp_ReturnSet.Location = New System.Drawing.Point(0, 16)
        Me.qp_ReturnSet.Name = "qp_ReturnSet"
        Me.qp_ReturnSet.OperatorLinkLabelColor = System.Drawing.Color.Navy
        Me.qp_ReturnSet.PanelMode = Dalteno.SQLDesigner.Engine.Common.PanelModes.ReturnSet
        Me.qp_ReturnSet.SelectedRowColor = System.Drawing.Color.PaleGreen
        Me.qp_ReturnSet.Size = New System.Drawing.Size(434, 172)
        Me.qp_ReturnSet.SortLinkLabelColor = System.Drawing.Color.Navy
        Me.qp_ReturnSet.TabIndex = 0
        Me.qp_ReturnSet.ValueLinkLabelColor = System.Drawing.Color.Navy
        '
        'grp_QueryDefinition
        '
        Me.grp_QueryDefinition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grp_QueryDefinition.Controls.Add(Me.split_QueryPanels)
        Me.grp_QueryDefinition.Controls.Add(Me.pnl_Q2)
        Me.grp_QueryDefinition.Controls.Add(Me.pnl_Q1)
        Me.grp_QueryDefinition.Controls.Add(Me.llbl_QuerySchema)
        Me.grp_QueryDefinition.Controls.Add(Me.pnl_Q3)
        Me.HelpInfo.SetHelpMode(Me.grp_QueryDefinition, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.grp_QueryDefinition, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.grp_QueryDefinition, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.grp_QueryDefinition, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.grp_QueryDefinition, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.grp_QueryDefinition, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.grp_QueryDefinition, CType(1, Long))
        Me.grp_QueryDefinition.Location = New System.Drawing.Point(248, 4)
        Me.grp_QueryDefinition.Name = "grp_QueryDefinition"
        Me.grp_QueryDefinition.Size = New System.Drawing.Size(440, 503)
        Me.grp_QueryDefinition.TabIndex = 2
        Me.grp_QueryDefinition.TabStop = False
        Me.grp_QueryDefinition.Text = "No Query Loaded"
        '
        'split_QueryPanels
        '
        Me.split_QueryPanels.BackColor = System.Drawing.SystemColors.Highlight
        Me.split_QueryPanels.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpInfo.SetHelpMode(Me.split_QueryPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.split_QueryPanels, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.split_QueryPanels, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.split_QueryPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.split_QueryPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.split_QueryPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.split_QueryPanels, CType(1, Long))
        Me.split_QueryPanels.Location = New System.Drawing.Point(3, 224)
        Me.split_QueryPanels.MinExtra = 120
        Me.split_QueryPanels.MinSize = 120
        Me.split_QueryPanels.Name = "split_QueryPanels"
        Me.split_QueryPanels.Size = New System.Drawing.Size(434, 4)
        Me.split_QueryPanels.TabIndex = 12
        Me.split_QueryPanels.TabStop = False
        '
        'pnl_Q2
        '
        Me.pnl_Q2.Controls.Add(Me.qp_Criteria)
        Me.pnl_Q2.Controls.Add(Me.lbl_Criteria)
        Me.pnl_Q2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpInfo.SetHelpMode(Me.pnl_Q2, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.pnl_Q2, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.pnl_Q2, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.pnl_Q2, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.pnl_Q2, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.pnl_Q2, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.pnl_Q2, CType(1, Long))
        Me.pnl_Q2.Location = New System.Drawing.Point(3, 224)
        Me.pnl_Q2.Name = "pnl_Q2"
        Me.pnl_Q2.Size = New System.Drawing.Size(434, 212)
        Me.pnl_Q2.TabIndex = 10
        '
        'qp_Criteria
        '
        Me.qp_Criteria.AutoScroll = True
        Me.qp_Criteria.Dock = System.Windows.Forms.DockStyle.Fill
        Me.qp_Criteria.DragRowColor = System.Drawing.Color.Azure
        Me.qp_Criteria.FieldLinkLabelColor = System.Drawing.Color.Navy
        Me.qp_Criteria.GroupColor1 = System.Drawing.SystemColors.Control
        Me.qp_Criteria.GroupColor2 = System.Drawing.SystemColors.ControlLight
        Me.qp_Criteria.GroupColor3 = System.Drawing.SystemColors.ControlLightLight
        Me.HelpInfo.SetHelpMode(Me.qp_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.qp_Criteria, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.qp_Criteria, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.qp_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Context)
        Me.HelpInfo.SetHelpOffLineFormat(Me.qp_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.qp_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.qp_Criteria, CType(4, Long))
        Me.qp_Criteria.InvalidColor = System.Drawing.Color.PeachPuff
        Me.qp_Criteria.Location = New System.Drawing.Point(0, 24)
        Me.qp_Criteria.Name = "qp_Criteria"
        Me.qp_Criteria.OperatorLinkLabelColor = System.Drawing.Color.Navy
        Me.qp_Criteria.PanelMode = Dalteno.SQLDesigner.Engine.Common.PanelModes.Criteria
        Me.qp_Criteria.SelectedRowColor = System.Drawing.Color.PaleGreen
        Me.qp_Criteria.Size = New System.Drawing.Size(434, 188)
        Me.qp_Criteria.SortLinkLabelColor = System.Drawing.Color.Navy
        Me.qp_Criteria.TabIndex = 1
        Me.qp_Criteria.ValueLinkLabelColor = System.Drawing.Color.Navy
        '
        'lbl_Criteria
        '
        Me.lbl_Criteria.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_Criteria.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpInfo.SetHelpMode(Me.lbl_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.lbl_Criteria, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.lbl_Criteria, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.lbl_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.lbl_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.lbl_Criteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.lbl_Criteria, CType(1, Long))
        Me.lbl_Criteria.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Criteria.Name = "lbl_Criteria"
        Me.lbl_Criteria.Size = New System.Drawing.Size(434, 24)
        Me.lbl_Criteria.TabIndex = 7
        Me.lbl_Criteria.Text = "Query Criteria"
        Me.lbl_Criteria.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pnl_Q1
        '
        Me.pnl_Q1.Controls.Add(Me.qp_ReturnSet)
        Me.pnl_Q1.Controls.Add(Me.lbl_ReturnSet)
        Me.pnl_Q1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpInfo.SetHelpMode(Me.pnl_Q1, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.pnl_Q1, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.pnl_Q1, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.pnl_Q1, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.pnl_Q1, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.pnl_Q1, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.pnl_Q1, CType(1, Long))
        Me.pnl_Q1.Location = New System.Drawing.Point(3, 36)
        Me.pnl_Q1.Name = "pnl_Q1"
        Me.pnl_Q1.Size = New System.Drawing.Size(434, 188)
        Me.pnl_Q1.TabIndex = 9
        '
        'lbl_ReturnSet
        '
        Me.lbl_ReturnSet.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_ReturnSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpInfo.SetHelpMode(Me.lbl_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.lbl_ReturnSet, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.lbl_ReturnSet, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.lbl_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.lbl_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.lbl_ReturnSet, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.lbl_ReturnSet, CType(1, Long))
        Me.lbl_ReturnSet.Location = New System.Drawing.Point(0, 0)
        Me.lbl_ReturnSet.Name = "lbl_ReturnSet"
        Me.lbl_ReturnSet.Size = New System.Drawing.Size(434, 16)
        Me.lbl_ReturnSet.TabIndex = 6
        Me.lbl_ReturnSet.Text = "Query Return Set"
        '
        'llbl_QuerySchema
        '
        Me.llbl_QuerySchema.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpInfo.SetHelpMode(Me.llbl_QuerySchema, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.llbl_QuerySchema, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.llbl_QuerySchema, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.llbl_QuerySchema, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.llbl_QuerySchema, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.llbl_QuerySchema, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.llbl_QuerySchema, CType(2, Long))
        Me.llbl_QuerySchema.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.llbl_QuerySchema.Location = New System.Drawing.Point(3, 16)
        Me.llbl_QuerySchema.Name = "llbl_QuerySchema"
        Me.llbl_QuerySchema.Size = New System.Drawing.Size(434, 20)
        Me.llbl_QuerySchema.TabIndex = 8
        Me.llbl_QuerySchema.Text = "  -"
        Me.llbl_QuerySchema.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl_Q3
        '
        Me.pnl_Q3.Controls.Add(Me.btn_RunQuery)
        Me.pnl_Q3.Controls.Add(Me.btn_ViewSQL)
        Me.pnl_Q3.Controls.Add(Me.btn_QuerySave)
        Me.pnl_Q3.Controls.Add(Me.btn_QuerySaveAs)
        Me.pnl_Q3.Controls.Add(Me.lbl_FieldDescription)
        Me.pnl_Q3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HelpInfo.SetHelpMode(Me.pnl_Q3, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.pnl_Q3, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.pnl_Q3, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.pnl_Q3, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.pnl_Q3, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.pnl_Q3, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.pnl_Q3, CType(1, Long))
        Me.pnl_Q3.Location = New System.Drawing.Point(3, 436)
        Me.pnl_Q3.Name = "pnl_Q3"
        Me.pnl_Q3.Size = New System.Drawing.Size(434, 64)
        Me.pnl_Q3.TabIndex = 11
        '
        'btn_RunQuery
        '
        Me.btn_RunQuery.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.HelpInfo.SetHelpMode(Me.btn_RunQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.btn_RunQuery, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.btn_RunQuery, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.btn_RunQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.btn_RunQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.btn_RunQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.btn_RunQuery, CType(1, Long))
        Me.btn_RunQuery.Location = New System.Drawing.Point(328, 36)
        Me.btn_RunQuery.Name = "btn_RunQuery"
        Me.btn_RunQuery.Size = New System.Drawing.Size(104, 23)
        Me.btn_RunQuery.TabIndex = 5
        Me.btn_RunQuery.Text = "Run Query"
        '
        'btn_ViewSQL
        '
        Me.btn_ViewSQL.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.HelpInfo.SetHelpMode(Me.btn_ViewSQL, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.btn_ViewSQL, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.btn_ViewSQL, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.btn_ViewSQL, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.btn_ViewSQL, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.btn_ViewSQL, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.btn_ViewSQL, CType(1, Long))
        Me.btn_ViewSQL.Location = New System.Drawing.Point(220, 36)
        Me.btn_ViewSQL.Name = "btn_ViewSQL"
        Me.btn_ViewSQL.Size = New System.Drawing.Size(100, 23)
        Me.btn_ViewSQL.TabIndex = 4
        Me.btn_ViewSQL.Text = "View SQL"
        '
        'btn_QuerySave
        '
        Me.btn_QuerySave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_QuerySave.Enabled = False
        Me.HelpInfo.SetHelpMode(Me.btn_QuerySave, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.btn_QuerySave, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.btn_QuerySave, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.btn_QuerySave, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.btn_QuerySave, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.btn_QuerySave, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.btn_QuerySave, CType(1, Long))
        Me.btn_QuerySave.Location = New System.Drawing.Point(4, 36)
        Me.btn_QuerySave.Name = "btn_QuerySave"
        Me.btn_QuerySave.Size = New System.Drawing.Size(100, 23)
        Me.btn_QuerySave.TabIndex = 2
        Me.btn_QuerySave.Text = "Save Query"
        '
        'btn_QuerySaveAs
        '
        Me.btn_QuerySaveAs.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_QuerySaveAs.Enabled = False
        Me.HelpInfo.SetHelpMode(Me.btn_QuerySaveAs, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.btn_QuerySaveAs, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.btn_QuerySaveAs, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.btn_QuerySaveAs, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.btn_QuerySaveAs, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.btn_QuerySaveAs, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.btn_QuerySaveAs, CType(1, Long))
        Me.btn_QuerySaveAs.Location = New System.Drawing.Point(112, 36)
        Me.btn_QuerySaveAs.Name = "btn_QuerySaveAs"
        Me.btn_QuerySaveAs.Size = New System.Drawing.Size(100, 23)
        Me.btn_QuerySaveAs.TabIndex = 3
        Me.btn_QuerySaveAs.Text = "Save Query As..."
        '
        'lbl_FieldDescription
        '
        Me.HelpInfo.SetHelpMode(Me.lbl_FieldDescription, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.lbl_FieldDescription, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.lbl_FieldDescription, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.lbl_FieldDescription, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.lbl_FieldDescription, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.lbl_FieldDescription, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.lbl_FieldDescription, CType(1, Long))
        Me.lbl_FieldDescription.Location = New System.Drawing.Point(4, 4)
        Me.lbl_FieldDescription.Name = "lbl_FieldDescription"
        Me.lbl_FieldDescription.Size = New System.Drawing.Size(428, 28)
        Me.lbl_FieldDescription.TabIndex = 6
        Me.lbl_FieldDescription.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'grp_Queries
        '
        Me.grp_Queries.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grp_Queries.Controls.Add(Me.lst_QueryList)
        Me.grp_Queries.Controls.Add(Me.btn_LoadQuery)
        Me.HelpInfo.SetHelpMode(Me.grp_Queries, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.grp_Queries, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.grp_Queries, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.grp_Queries, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.grp_Queries, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.grp_Queries, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.grp_Queries, CType(1, Long))
        Me.grp_Queries.Location = New System.Drawing.Point(4, 4)
        Me.grp_Queries.Name = "grp_Queries"
        Me.grp_Queries.Size = New System.Drawing.Size(236, 415)
        Me.grp_Queries.TabIndex = 1
        Me.grp_Queries.TabStop = False
        Me.grp_Queries.Text = "Available Queries"
        '
        'lst_QueryList
        '
        Me.lst_QueryList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpInfo.SetHelpMode(Me.lst_QueryList, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.lst_QueryList, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.lst_QueryList, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.lst_QueryList, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Context)
        Me.HelpInfo.SetHelpOffLineFormat(Me.lst_QueryList, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.lst_QueryList, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.lst_QueryList, CType(1, Long))
        Me.lst_QueryList.IntegralHeight = False
        Me.lst_QueryList.Location = New System.Drawing.Point(4, 20)
        Me.lst_QueryList.Name = "lst_QueryList"
        Me.lst_QueryList.Size = New System.Drawing.Size(224, 359)
        Me.lst_QueryList.TabIndex = 0
        '
        'btn_LoadQuery
        '
        Me.btn_LoadQuery.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_LoadQuery.Enabled = False
        Me.HelpInfo.SetHelpMode(Me.btn_LoadQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.btn_LoadQuery, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.btn_LoadQuery, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.btn_LoadQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Context)
        Me.HelpInfo.SetHelpOffLineFormat(Me.btn_LoadQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.btn_LoadQuery, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.btn_LoadQuery, CType(1, Long))
        Me.btn_LoadQuery.Location = New System.Drawing.Point(8, 387)
        Me.btn_LoadQuery.Name = "btn_LoadQuery"
        Me.btn_LoadQuery.Size = New System.Drawing.Size(220, 23)
        Me.btn_LoadQuery.TabIndex = 3
        Me.btn_LoadQuery.Text = "Load Query"
        '
        'sfd_Query
        '
        Me.sfd_Query.DefaultExt = "xdq"
        Me.sfd_Query.Filter = "Query Files|*.xdq|All Files|*.*"
        Me.sfd_Query.RestoreDirectory = True
        Me.sfd_Query.Title = "Specify Query Definition File to save to:"
        '
        'mm
        '
        Me.mm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_File, Me.mnu_Schemas, Me.mnu_Queries, Me.mnu_Help})
        '
        'mnu_File
        '
        Me.mnu_File.Index = 0
        Me.mnu_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_SelectDatabase, Me.mnu_GlobalSettings, Me.mnu_Sep1, Me.mnu_Quit})
        Me.mnu_File.Text = "&File"
        '
        'mnu_SelectDatabase
        '
        Me.mnu_SelectDatabase.Index = 0
        Me.mnu_SelectDatabase.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_DatabaseFile, Me.mnu_DatabaseConnString})
        Me.mnu_SelectDatabase.Text = "&Select Database"
        '
        'mnu_DatabaseFile
        '
        Me.mnu_DatabaseFile.Index = 0
        Me.mnu_DatabaseFile.Text = "Select MS &Access Database File"
        '
        'mnu_DatabaseConnString
        '
        Me.mnu_DatabaseConnString.Index = 1
        Me.mnu_DatabaseConnString.Text = "Select Using &Connection String"
        '
        'mnu_GlobalSettings
        '
        Me.mnu_GlobalSettings.Index = 1
        Me.mnu_GlobalSettings.Text = "Change &Global Settings File Location"
        '
        'mnu_Sep1
        '
        Me.mnu_Sep1.Index = 2
        Me.mnu_Sep1.Text = "-"
        '
        'mnu_Quit
        '
        Me.mnu_Quit.Index = 3
        Me.mnu_Quit.Text = "&Quit"
        '
        'mnu_Schemas
        '
        Me.mnu_Schemas.Index = 1
        Me.mnu_Schemas.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_SchemaNew, Me.mnu_SchemaEdit})
        Me.mnu_Schemas.Text = "&Schemas"
        '
        'mnu_SchemaNew
        '
        Me.mnu_SchemaNew.Index = 0
        Me.mnu_SchemaNew.Text = "&New Schema"
        '
        'mnu_SchemaEdit
        '
        Me.mnu_SchemaEdit.Index = 1
        Me.mnu_SchemaEdit.Text = "&Edit Schema"
        '
        'mnu_Queries
        '
        Me.mnu_Queries.Index = 2
        Me.mnu_Queries.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_QueryNew, Me.mnu_QueryLoad, Me.mnu_Sep2, Me.mnu_QueryProperties})
        Me.mnu_Queries.Text = "&Queries"
        '
        'mnu_QueryNew
        '
        Me.mnu_QueryNew.Index = 0
        Me.mnu_QueryNew.Text = "&New Query"
        '
        'mnu_QueryLoad
        '
        Me.mnu_QueryLoad.Enabled = False
        Me.mnu_QueryLoad.Index = 1
        Me.mnu_QueryLoad.Text = "&Load Selected Query"
        '
        'mnu_Sep2
        '
        Me.mnu_Sep2.Index = 2
        Me.mnu_Sep2.Text = "-"
        '
        'mnu_QueryProperties
        '
        Me.mnu_QueryProperties.Enabled = False
        Me.mnu_QueryProperties.Index = 3
        Me.mnu_QueryProperties.Text = "&Query Properties"
        '
        'mnu_Help
        '
        Me.mnu_Help.Index = 3
        Me.mnu_Help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_SQLDesignerHelp, Me.mnu_SQLDesignerReference, Me.mnu_Sep3, Me.mnu_About, Me.mnu_Sep4, Me.mnu_Purchase, Me.mnu_InstallLicense})
        Me.mnu_Help.Text = "&Help"
        '
        'mnu_SQLDesignerHelp
        '
        Me.mnu_SQLDesignerHelp.Index = 0
        Me.mnu_SQLDesignerHelp.Text = "SQL Designer Developer's &Guide  Help"
        '
        'mnu_SQLDesignerReference
        '
        Me.mnu_SQLDesignerReference.Index = 1
        Me.mnu_SQLDesignerReference.Text = "SQL Designer Developer's &Reference"
        '
        'mnu_Sep3
        '
        Me.mnu_Sep3.Index = 2
        Me.mnu_Sep3.Text = "-"
        '
        'mnu_About
        '
        Me.mnu_About.Index = 3
        Me.mnu_About.Text = "&About SQL Designer"
        '
        'mnu_Sep4
        '
        Me.mnu_Sep4.Index = 4
        Me.mnu_Sep4.Text = "-"
        '
        'mnu_Purchase
        '
        Me.mnu_Purchase.Index = 5
        Me.mnu_Purchase.Text = "&Purchase SQL Designer (Dalteno Web Site)"
        '
        'mnu_InstallLicense
        '
        Me.mnu_InstallLicense.Index = 6
        Me.mnu_InstallLicense.Text = "&Install SQL Designer License"
        '
        'grp_Options
        '
        Me.grp_Options.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grp_Options.Controls.Add(Me.btn_UnBindPanels)
        Me.grp_Options.Controls.Add(Me.ckb_FailInvalidCriteria)
        Me.grp_Options.Controls.Add(Me.btn_BindPanels)
        Me.HelpInfo.SetHelpMode(Me.grp_Options, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.grp_Options, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.grp_Options, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.grp_Options, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.grp_Options, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.grp_Options, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.grp_Options, CType(1, Long))
        Me.grp_Options.Location = New System.Drawing.Point(4, 427)
        Me.grp_Options.Name = "grp_Options"
        Me.grp_Options.Size = New System.Drawing.Size(236, 80)
        Me.grp_Options.TabIndex = 3
        Me.grp_Options.TabStop = False
        Me.grp_Options.Text = "Options"
        '
        'btn_UnBindPanels
        '
        Me.btn_UnBindPanels.Enabled = False
        Me.HelpInfo.SetHelpMode(Me.btn_UnBindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.btn_UnBindPanels, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.btn_UnBindPanels, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.btn_UnBindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.btn_UnBindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.btn_UnBindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.btn_UnBindPanels, CType(1, Long))
        Me.btn_UnBindPanels.Location = New System.Drawing.Point(128, 48)
        Me.btn_UnBindPanels.Name = "btn_UnBindPanels"
        Me.btn_UnBindPanels.Size = New System.Drawing.Size(100, 23)
        Me.btn_UnBindPanels.TabIndex = 1
        Me.btn_UnBindPanels.Text = "Clear Panels"
        '
        'ckb_FailInvalidCriteria
        '
        Me.HelpInfo.SetHelpMode(Me.ckb_FailInvalidCriteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.ckb_FailInvalidCriteria, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.ckb_FailInvalidCriteria, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.ckb_FailInvalidCriteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.ckb_FailInvalidCriteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.ckb_FailInvalidCriteria, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.ckb_FailInvalidCriteria, CType(1, Long))
        Me.ckb_FailInvalidCriteria.Location = New System.Drawing.Point(8, 20)
        Me.ckb_FailInvalidCriteria.Name = "ckb_FailInvalidCriteria"
        Me.ckb_FailInvalidCriteria.Size = New System.Drawing.Size(216, 24)
        Me.ckb_FailInvalidCriteria.TabIndex = 0
        Me.ckb_FailInvalidCriteria.Text = "Fail query if any SQL is invalid."
        '
        'btn_BindPanels
        '
        Me.btn_BindPanels.Enabled = False
        Me.HelpInfo.SetHelpMode(Me.btn_BindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me.btn_BindPanels, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me.btn_BindPanels, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me.btn_BindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Index)
        Me.HelpInfo.SetHelpOffLineFormat(Me.btn_BindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me.btn_BindPanels, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me.btn_BindPanels, CType(1, Long))
        Me.btn_BindPanels.Location = New System.Drawing.Point(8, 48)
        Me.btn_BindPanels.Name = "btn_BindPanels"
        Me.btn_BindPanels.Size = New System.Drawing.Size(100, 23)
        Me.btn_BindPanels.TabIndex = 1
        Me.btn_BindPanels.Text = "Populate Panels"
        '
        'HelpInfo
        '
        Me.HelpInfo.OffLineDefault = "SQLDesigner Developers Guide.chm"
        Me.HelpInfo.OffLineFormatDefault = Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp
        Me.HelpInfo.OnLineDefault = "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0"
        Me.HelpInfo.OnLineFormatDefault = CType(0, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats)
        '
        'fSample
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(692, 513)
        Me.Controls.Add(Me.grp_Options)
        Me.Controls.Add(Me.grp_QueryDefinition)
        Me.Controls.Add(Me.grp_Queries)
        Me.HelpInfo.SetHelpMode(Me, Dalteno.Components.HelpLib.HelpInfoProvider.HelpModes.OffLineMode)
        Me.HelpInfo.SetHelpNameSpaceOffLine(Me, "SQLDesigner Developers Guide.chm")
        Me.HelpInfo.SetHelpNameSpaceOnLine(Me, "http://help.vendor.example/Support/Developer/SQLDesigner/V1.0")
        Me.HelpInfo.SetHelpNavigator(Me, Dalteno.Components.HelpLib.HelpInfoProvider.HelpContext.Context)
        Me.HelpInfo.SetHelpOffLineFormat(Me, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
        Me.HelpInfo.SetHelpOnLineFormat(Me, Dalteno.Components.HelpLib.HelpInfoProvider.HelpInfoFormats.WebPageHelp)
        Me.HelpInfo.SetHelpTopicNum(Me, CType(1, Long))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mm
        Me.MinimumSize = New System.Drawing.Size(700, 500)
        Me.Name = "fSample"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Designer Demonstration Application"
        Me.grp_QueryDefinition.ResumeLayout(False)
        Me.pnl_Q2.ResumeLayout(False)
        Me.pnl_Q1.ResumeLayout(False)
        Me.pnl_Q3.ResumeLayout(False)
        Me.grp_Queries.ResumeLayout(False)
        Me.grp_Options.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
