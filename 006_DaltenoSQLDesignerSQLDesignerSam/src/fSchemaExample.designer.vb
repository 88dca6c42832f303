<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSchemaExample
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        Me.SchemaPanel.CloseUI()

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnu_Main As System.Windows.Forms.MainMenu
    Friend WithEvents mi_Schema As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Global_CT_Edit As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Schema_EditCT As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Global As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Global_SettingsSave As System.Windows.Forms.MenuItem
    Friend WithEvents tab_Schema As System.Windows.Forms.TabPage
    Friend WithEvents SchemaPanel As Dalteno.SQLDesigner.WinUI.uSchemaPanel
    Friend WithEvents tab_Field As System.Windows.Forms.TabPage
    Friend WithEvents FieldView As Dalteno.SQLDesigner.WinUI.uFieldView
    Friend WithEvents tbc_Schema As System.Windows.Forms.TabControl
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PropertyWindow As Dalteno.SQLDesigner.WinUI.uPropertyWindow
    Friend WithEvents mi_Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mi_File As System.Windows.Forms.MenuItem
    Friend WithEvents mi_File_Save As System.Windows.Forms.MenuItem
    Friend WithEvents mi_File_SaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mi_File_Close As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Schema_Properties As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Schema_ConnString As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Global_ValueFunctionEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mi_RegexRules As System.Windows.Forms.MenuItem
    Friend WithEvents mi_ClearSchema As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Schema_NewDBObjectsDirect As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Schema_NewDBObjectsImportXML As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Schema_NewDBObjectsSQLDesigner As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Sep4 As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mi_Schema_NewDBObjectsFromHost As System.Windows.Forms.MenuItem
    Friend WithEvents mi_DisplayFriendlyNames As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnu_Main = New System.Windows.Forms.MainMenu
        Me.mi_File = New System.Windows.Forms.MenuItem
        Me.mi_File_Save = New System.Windows.Forms.MenuItem
        Me.mi_File_SaveAs = New System.Windows.Forms.MenuItem
        Me.mi_Sep1 = New System.Windows.Forms.MenuItem
        Me.mi_File_Close = New System.Windows.Forms.MenuItem
        Me.mi_Schema = New System.Windows.Forms.MenuItem
        Me.mi_Schema_Properties = New System.Windows.Forms.MenuItem
        Me.mi_Schema_EditCT = New System.Windows.Forms.MenuItem
        Me.mi_ClearSchema = New System.Windows.Forms.MenuItem
        Me.mi_Sep2 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mi_Schema_NewDBObjectsImportXML = New System.Windows.Forms.MenuItem
        Me.mi_Schema_NewDBObjectsSQLDesigner = New System.Windows.Forms.MenuItem
        Me.mi_Schema_NewDBObjectsDirect = New System.Windows.Forms.MenuItem
        Me.mi_Schema_NewDBObjectsFromHost = New System.Windows.Forms.MenuItem
        Me.mi_Sep3 = New System.Windows.Forms.MenuItem
        Me.mi_Schema_ConnString = New System.Windows.Forms.MenuItem
        Me.mi_Global = New System.Windows.Forms.MenuItem
        Me.mi_Global_CT_Edit = New System.Windows.Forms.MenuItem
        Me.mi_Global_ValueFunctionEdit = New System.Windows.Forms.MenuItem
        Me.mi_RegexRules = New System.Windows.Forms.MenuItem
        Me.mi_Sep4 = New System.Windows.Forms.MenuItem
        Me.mi_Global_SettingsSave = New System.Windows.Forms.MenuItem
        Me.tbc_Schema = New System.Windows.Forms.TabControl
        Me.tab_Schema = New System.Windows.Forms.TabPage
        Me.SchemaPanel = New Dalteno.SQLDesigner.WinUI.uSchemaPanel
        Me.PropertyWindow = New Dalteno.SQLDesigner.WinUI.uPropertyWindow
        Me.tab_Field = New System.Windows.Forms.TabPage
        Me.FieldView = New Dalteno.SQLDesigner.WinUI.uFieldView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.mi_DisplayFriendlyNames = New System.Windows.Forms.MenuItem
        Me.tbc_Schema.SuspendLayout()
        Me.tab_Schema.SuspendLayout()
        Me.tab_Field.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu_Main
        '
        Me.mnu_Main.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mi_File, Me.mi_Schema, Me.mi_Global})
        '
        'mi_File
        '
        Me.mi_File.Index = 0
        Me.mi_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mi_File_Save, Me.mi_File_SaveAs, Me.mi_Sep1, Me.mi_File_Close})
        Me.mi_File.Text = "&File"
        '
        'mi_File_Save
        '
        Me.mi_File_Save.Index = 0
        Me.mi_File_Save.Text = "&Save Schema"
        '
        'mi_File_SaveAs
        '
        Me.mi_File_SaveAs.Index = 1
        Me.mi_File_SaveAs.Text = "S&ave Schema As..."
        '
        'mi_Sep1
        '
        Me.mi_Sep1.Index = 2
        Me.mi_Sep1.Text = "-"
        '
        'mi_File_Close
        '
        Me.mi_File_Close.Index = 3
        Me.mi_File_Close.Text = "&Close Designer"
        '
        'mi_Schema
        '
        Me.mi_Schema.Index = 1
        Me.mi_Schema.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mi_Schema_Properties, Me.mi_Schema_EditCT, Me.mi_ClearSchema, Me.mi_Sep2, Me.MenuItem1, Me.mi_Sep3, Me.mi_Schema_ConnString, Me.mi_DisplayFriendlyNames})
        Me.mi_Schema.Text = "&Schema"
        '
        'mi_Schema_Properties
        '
        Me.mi_Schema_Properties.Index = 0
        Me.mi_Schema_Properties.Text = "Schema &Properties"
        '
        'mi_Schema_EditCT
        '
        Me.mi_Schema_EditCT.Index = 1
        Me.mi_Schema_EditCT.Text = "&Edit Schema's Comparison Types"
        '
        'mi_ClearSchema
        '
        Me.mi_ClearSchema.Index = 2
        Me.mi_ClearSchema.Text = "Clear Schema &Design"
        '
        'mi_Sep2
        '
        Me.mi_Sep2.Index = 3
        Me.mi_Sep2.Text = "-"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 4
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mi_Schema_NewDBObjectsImportXML, Me.mi_Schema_NewDBObjectsSQLDesigner, Me.mi_Schema_NewDBObjectsDirect, Me.mi_Schema_NewDBObjectsFromHost})
        Me.MenuItem1.Text = "Add New Database Objects"
        '
        'mi_Schema_NewDBObjectsImportXML
        '
        Me.mi_Schema_NewDBObjectsImportXML.Index = 0
        Me.mi_Schema_NewDBObjectsImportXML.Text = "&Import XML DataSet"
        '
        'mi_Schema_NewDBObjectsSQLDesigner
        '
        Me.mi_Schema_NewDBObjectsSQLDesigner.Index = 1
        Me.mi_Schema_NewDBObjectsSQLDesigner.Text = "&Specify SQL Designer Sub-Query"
        '
        'mi_Schema_NewDBObjectsDirect
        '
        Me.mi_Schema_NewDBObjectsDirect.Index = 2
        Me.mi_Schema_NewDBObjectsDirect.Text = "&Direct Connection"
        '
        'mi_Schema_NewDBObjectsFromHost
        '
        Me.mi_Schema_NewDBObjectsFromHost.Index = 3
        Me.mi_Schema_NewDBObjectsFromHost.Text = "&From Host Application"
        '
        'mi_Sep3
        '
        Me.mi_Sep3.Index = 5
        Me.mi_Sep3.Text = "-"
        '
        'mi_Schema_ConnString
        '
        Me.mi_Schema_ConnString.Index = 6
        Me.mi_Schema_ConnString.Text = "Set &Connection String (for adding objects via Direct Connection)"
        '
        'mi_Global
        '
        Me.mi_Global.Index = 2
        Me.mi_Global.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mi_Global_CT_Edit, Me.mi_Global_ValueFunctionEdit, Me.mi_RegexRules, Me.mi_Sep4, Me.mi_Global_SettingsSave})
        Me.mi_Global.Text = "&Global Settings"
        '
        'mi_Global_CT_Edit
        '
        Me.mi_Global_CT_Edit.Index = 0
        Me.mi_Global_CT_Edit.Text = "Edit &Comparison Types"
        '
        'mi_Global_ValueFunctionEdit
        '
        Me.mi_Global_ValueFunctionEdit.Index = 1
        Me.mi_Global_ValueFunctionEdit.Text = "Edit &Value Function Types"
        '
        'mi_RegexRules
        '
        Me.mi_RegexRules.Index = 2
        Me.mi_RegexRules.Text = "Edit &Regex Validation Rules"
        '
        'mi_Sep4
        '
        Me.mi_Sep4.Index = 3
        Me.mi_Sep4.Text = "-"
        '
        'mi_Global_SettingsSave
        '
        Me.mi_Global_SettingsSave.Index = 4
        Me.mi_Global_SettingsSave.Text = "&Save Global Settings"
        '
        'tbc_Schema
        '
        Me.tbc_Schema.Controls.Add(Me.tab_Schema)
        Me.tbc_Schema.Controls.Add(Me.tab_Field)
        Me.tbc_Schema.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbc_Schema.Location = New System.Drawing.Point(0, 0)
        Me.tbc_Schema.Name = "tbc_Schema"
        Me.tbc_Schema.SelectedIndex = 0
        Me.tbc_Schema.Size = New System.Drawing.Size(585, 513)
        Me.tbc_Schema.TabIndex = 0
        '
        'tab_Schema
        '
        Me.tab_Schema.Controls.Add(Me.SchemaPanel)
        Me.tab_Schema.Location = New System.Drawing.Point(4, 22)
        Me.tab_Schema.Name = "tab_Schema"
        Me.tab_Schema.Size = New System.Drawing.Size(577, 487)
        Me.tab_Schema.TabIndex = 0
        Me.tab_Schema.Text = "Schema View"
        '
        'SchemaPanel
        '
        Me.SchemaPanel.ActiveObject = Nothing
        Me.SchemaPanel.AutoScroll = True
        Me.SchemaPanel.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.SchemaPanel.AutoScrollMinSize = New System.Drawing.Size(10, 10)
        Me.SchemaPanel.BackColor = System.Drawing.Color.FromArgb(236, 233, 216)
        Me.SchemaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SchemaPanel.Location = New System.Drawing.Point(0, 0)
        Me.SchemaPanel.Name = "SchemaPanel"
        Me.SchemaPanel.PropertyWindow = Me.PropertyWindow
        Me.SchemaPanel.Schema = Nothing
        Me.SchemaPanel.ShowPropertyWindow = False
        Me.SchemaPanel.Size = New System.Drawing.Size(577, 487)
        Me.SchemaPanel.TabIndex = 3
        '
        'PropertyWindow
        '
        Me.PropertyWindow.Dock = System.Windows.Forms.DockStyle.Right
        Me.PropertyWindow.Location = New System.Drawing.Point(588, 0)
        Me.PropertyWindow.Name = "PropertyWindow"
        Me.PropertyWindow.Size = New System.Drawing.Size(200, 513)
        Me.PropertyWindow.TabIndex = 3
        '
        'tab_Field
        '
        Me.tab_Field.Controls.Add(Me.FieldView)
        Me.tab_Field.Location = New System.Drawing.Point(4, 22)
        Me.tab_Field.Name = "tab_Field"
        Me.tab_Field.Size = New System.Drawing.Size(577, 487)
        Me.tab_Field.TabIndex = 1
        Me.tab_Field.Text = "Fields"
        '
        'FieldView
        '
        Me.FieldView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldView.FieldViewCategory = Dalteno.SQLDesigner.WinUI.uFieldView.FieldViewCategories.GroupMode
        Me.FieldView.Location = New System.Drawing.Point(0, 0)
        Me.FieldView.Name = "FieldView"
        Me.FieldView.PropertyWindow = Me.PropertyWindow
        Me.FieldView.Schema = Nothing
        Me.FieldView.ShowCriteriaFields = True
        Me.FieldView.ShowOtherFields = False
        Me.FieldView.ShowPropertyWindow = False
        Me.FieldView.ShowReturnFields = True
        Me.FieldView.Size = New System.Drawing.Size(577, 487)
        Me.FieldView.TabIndex = 0
        Me.FieldView.UseDisplayName = True
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(585, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 513)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'mi_DisplayFriendlyNames
        '
        Me.mi_DisplayFriendlyNames.Index = 7
        Me.mi_DisplayFriendlyNames.Text = "Schema Tables Display Friendly Names"
        '
        'fSchemaExample
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(788, 513)
        Me.Controls.Add(Me.tbc_Schema)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PropertyWindow)
        Me.Menu = Me.mnu_Main
        Me.Name = "fSchemaExample"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schema Designer"
        Me.tbc_Schema.ResumeLayout(False)
        Me.tab_Schema.ResumeLayout(False)
        Me.tab_Field.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
