Option Strict On
Option Explicit On 

Imports Dalteno.SQLDesigner
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.WinUI
Imports Dalteno.Components.HelpLib
Imports Dalteno.SQLDesigner.WinUI.CommonUI
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Data.DataTable
Imports System.Data.DataView
Imports System.Data.OleDb

Public Class fSample
    Implements IMessageFilter
    Private _SchemaItems() As SchemaMenuItem
    Private _Schema As cSchema
    Private _Query As cQuery
    Private _QueryFileName As String
    Private _HelpOverride As Integer
    Private _SchemaDesigner As fSchema
    Public cas As cAppSettings

    Public DataDir, DBName As String
    Public DBType As DatabaseEngineTypes
    Public ConnStr As String

    ''' <summary>
    ''' SchemaSelected is raised through the SchemaMenuItem class, not an instance, so the single
    ''' subscription in this constructor serves every menu item created later by LoadSchemaList or
    ''' mnu_SchemaNew_Click.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' Mono's LinkLabel misplaces the pieces of a centred text and draws none of them.
            llbl_QuerySchema.TextAlign = ContentAlignment.MiddleLeft
            ' Mono's X11 driver sends no WM_HELP; PreFilterMessage turns F1 into help requests.
            Application.AddMessageFilter(Me)
        End If
        AddHandler SchemaMenuItem.SchemaSelectedEvent, AddressOf SchemaMenuItem_Click

    End Sub

    Private Sub fSample_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Must run before LoadDBInfo and the list loaders, which all read their settings through
        ' cas.
        cas = New cAppSettings(Path.GetDirectoryName(Application.LocalUserAppDataPath), "Settings.xml", "SQLDesignerSampleApp")


        If LoadDBInfo() Then
            LoadSchemaList()
            LoadQueryList()
        End If

        ' Setup global settings info.  This is not required, but makes setup easier.
        cSchema.GlobalSettingsFilePath = cas.GetSetting("GlobalConfigFile", Path.Combine(Path.GetDirectoryName(Application.CommonAppDataPath), "SQLDesigner.gxml"))

        ' Declaration List Editors - normally part of GlobalSettings, but they are sample application specific and are instantiated in this sample application.
        cSchema.AvailableListEditors = New String() {"Multi Text Box"}
        cSchema.AvailableSingleEditors = New String() {"Sample Textbox"}

        ' Use the 'InMemory Control persistence method.  No need to code any event handlers for persistence.
        UISettings.SettingsPersistence = True

        ' The setting holds an integer as text: CInt and then CBool map "-1" (the default) to
        ' True, "0" to False, and any other non-zero number to True.
        cSchema.GlobalSettingsChangesAllowed = CBool(CInt(cas.GetSetting("GlobalSettingsChangesAllowed", "-1")))

        ' The designer leaves this box unchecked, so setting it here raises CheckedChanged and
        ' sets cQuery.IgnoreInvalidQueryElements to False before any query loads.
        ckb_FailInvalidCriteria.Checked = True

        ' Only fills the connection setting when it is empty, so an existing value is kept.
        ' ConnStr comes from LoadDBInfo above.
        If UISettings.GetSetting("DatabaseConnection").Length = 0 Then UISettings.SetSetting("DatabaseConnection", ConnStr)

    End Sub

    Private Function LoadDBInfo() As Boolean


        ' AndAlso means the schema prompt appears only after the query prompt succeeds. Cancel in
        ' either prompt returns False before the database settings are reread.
        If SaveQueryCheck() AndAlso SaveSchemaCheck(String.Empty) Then
            ' Load DB Info, return 'True' if successful.
            QuerySet(String.Empty, Nothing)
            ' Assigning through the property unhooks this form from the old schema's events.
            Schema = Nothing
            ' Prefixing "0" lets an empty setting parse as 0 without changing other values: ""
            ' becomes "0", giving 0, and "3" becomes "03", giving 3. A negative setting such as
            ' "-1" becomes "0-1", which Convert.ToInt32 rejects with a FormatException.
            DBType = CType(Convert.ToInt32("0" & cas.GetSetting("DatabaseType")), DatabaseEngineTypes)
            DataDir = cas.GetSetting("DataDirectory")
            DBName = cas.GetSetting("DatabaseName")
            ConnStr = cas.GetSetting("ConnectionString")

            ' An empty DataDirectory means no database is configured. When default setup fails,
            ' the schema and query menus are hidden and the caller skips loading the lists.
            If DataDir.Length = 0 Then
                If Not DefaultSetup.SetupAppDefaultValues(Me) Then
                    mnu_Schemas.Visible = False
                    mnu_Queries.Visible = False
                    Return False
                End If
            End If

            ' Only the Custom engine reads the individual dialect settings; any other type is
            ' handed to cSchema as it is.
            If DBType = DatabaseEngineTypes.CustomDatabase Then
                LoadCustomDBMSProperties()
            Else
                cSchema.DatabaseEngineType = DBType
            End If
            mnu_Schemas.Visible = True
            mnu_Queries.Visible = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' These are class-level cSchema settings, so they are not tied to the schema currently loaded.
    ''' </summary>
    Private Sub LoadCustomDBMSProperties()
        ' pull Custom DBMS properties from config file and apply to current schema configuration.
        Try
            ' CBool accepts "True", "False" or a number; any other value throws, and the
            ' properties assigned before the failing line stay applied.
            cSchema.DatabaseUsesASInColumnAlias = CBool(cas.GetSetting("DatabaseUsesASInColumnAlias"))

            cSchema.DatabaseEscapeChar = cas.GetSetting("DatabaseEscapeChar").ToCharArray
            cSchema.DatabaseDateDelimiterChar = CChar(cas.GetSetting("DatabaseDateDelimiterChar"))
            cSchema.DatabaseTokenDelimiterCharLeft = CChar(cas.GetSetting("DatabaseTokenDelimiterCharLeft"))
            cSchema.DatabaseTokenDelimiterCharRight = CChar(cas.GetSetting("DatabaseTokenDelimiterCharRight"))
            cSchema.DatabasePatternMatchChars = cas.GetSetting("DatabasePatternMatchChars").ToCharArray
            cSchema.DatabaseEscapableChars = cas.GetSetting("DatabaseEscapableChars").ToCharArray
            cSchema.DatabaseDateFormat = cas.GetSetting("DatabaseDateFormat")
            cSchema.DatabaseTimeFormat = cas.GetSetting("DatabaseTimeFormat")
            cSchema.DatabaseBooleanTrueFormat = cas.GetSetting("DatabaseBooleanTrueFormat")
            cSchema.DatabaseBooleanFalseFormat = cas.GetSetting("DatabaseBooleanFalseFormat")
            ' Same "0" prefix as DatabaseType: an empty setting maps to 0, and a non-numeric one
            ' throws into the Catch below.
            cSchema.DatabaseTopLimitSpecification = CType(Convert.ToInt32("0" & cas.GetSetting("DatabaseTopLimitSpecification")), TopLimitSpecificationTypes)
            cSchema.DatabaseRequiresJoinGrouping = CBool(cas.GetSetting("DatabaseRequiresJoinGrouping"))

        Catch ex As Exception
            ' IF something fails (or the config file is corrupted, reset to defaults.
            If MessageBox.Show("Warning: Not all database properties were correctly loaded. Would you like to reset sample application settings to their default ?", "Load Database Properties Failed", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                ' If the settings file is already gone, nothing is reset and the properties loaded
                ' so far remain. Otherwise LoadDBInfo runs again; it can reach this method again
                ' and repeat the prompt, and the application exits if that reload fails.
                If File.Exists(Path.Combine(Path.GetDirectoryName(Application.LocalUserAppDataPath), "Settings.xml")) Then
                    File.Delete(Path.Combine(Path.GetDirectoryName(Application.LocalUserAppDataPath), "Settings.xml"))

                    If Not LoadDBInfo() Then Application.Exit()

                End If
            End If
        End Try
    End Sub


    Private Sub LoadSchemaList()
        Dim di As New DirectoryInfo(DataDir)
        Dim fis() As FileInfo = di.GetFiles("*.xds")
        Dim sr As StreamReader = Nothing
        Dim SchemaString As String
        Dim SchemaNameStart, SchemaNameEnd As Integer


        ' With no .xds files GetUpperBound returns -1 and this makes an empty array, not Nothing,
        ' so SchemaMenu can still loop over it.
        ReDim _SchemaItems(fis.GetUpperBound(0))

        mnu_SchemaEdit.MenuItems.Clear()
        mnu_QueryNew.MenuItems.Clear()

        For iSchema As Integer = 0 To fis.GetUpperBound(0)
            ' There is no Catch: an unreadable file still has its reader closed in Finally, but
            ' the exception leaves this method and later files are not listed.
            Try
                sr = fis(iSchema).OpenText
                SchemaString = sr.ReadToEnd.ToString
                ' The name starts 11 characters after the marker: 10 for "schema id=" plus its
                ' opening quote. Example: in text holding schema id="Sales", the start lands on
                ' "S", the next double quote ends it, and the substring length is 5. The file must
                ' contain the marker exactly as written here.
                SchemaNameStart = SchemaString.IndexOf("schema id=") + 11
                SchemaNameEnd = SchemaString.IndexOf("""", SchemaNameStart)
                ' The GUID is 36 characters long, so read the 36 characters following the marker text 'SchemaGUID=' and its quote.

                '
                ' Read Schema GUID from file.
                ' NOTE: Ideally, an application might store this information in a configuration
                ' XML file.  In this design, schema info is stored in a diff-gram XML, so the
                ' schema GUID is one node deeper than it needs to be.
                ' For convenience, we just open the file to retreive this info.  To read the
                ' schema GUID another way, just get it from the cSchema object.
                '
                _SchemaItems(iSchema) = New SchemaMenuItem(XmlConvert.DecodeName(SchemaString.Substring(SchemaNameStart, SchemaNameEnd - SchemaNameStart)), fis(iSchema).FullName, XmlConvert.DecodeName(SchemaString.Substring(SchemaString.IndexOf("SchemaGUID=") + 12, 36)), SchemaMenuItem.SchemaMenuItemContexts.EditSchemaContext)
                mnu_SchemaEdit.MenuItems.Add(_SchemaItems(iSchema))
                mnu_QueryNew.MenuItems.Add(New SchemaMenuItem(_SchemaItems(iSchema).Text, Nothing, _SchemaItems(iSchema).SchemaGUID, SchemaMenuItem.SchemaMenuItemContexts.NewQueryContext))
            Finally
                If Not sr Is Nothing Then sr.Close()
                sr = Nothing
            End Try
        Next
    End Sub
    Private Sub LoadQueryList()
        Dim SchemaGUID, QueryGUID As String
        Dim di As New DirectoryInfo(cas.GetSetting("DataDirectory", DataDir))
        Dim fis() As FileInfo = di.GetFiles("*.xdq")

        lst_QueryList.Items.Clear()
        For Each fi As FileInfo In fis
            Try
                ' load query XML into XML object to E-check it and read the schemaGUID
                Dim QueryDoc As XmlDocument
                Dim QueryNodeAttr As XmlAttributeCollection

                QueryDoc = New XmlDocument
                QueryDoc.Load(fi.FullName)

                ' The first child of the document must be the query element itself. If the file
                ' begins with an XML declaration or a comment, that node has no attributes, the
                ' lines below throw, and the file is offered for deletion as corrupt.
                QueryNodeAttr = QueryDoc.ChildNodes(0).Attributes
                If Not (QueryNodeAttr.GetNamedItem("QueryGUID") Is Nothing) Then
                    QueryGUID = QueryNodeAttr.GetNamedItem("QueryGUID").Value
                Else
                    QueryGUID = String.Empty
                End If

                ' SchemaGUID is required: a missing attribute throws here and sends the file to
                ' the corrupt-file prompt. QueryGUID is optional and becomes an empty string.
                lst_QueryList.Items.Add(New ListBoxMember(QueryNodeAttr.GetNamedItem("SchemaGUID").Value, Path.GetFileNameWithoutExtension(fi.FullName), QueryGUID))

            Catch ex As Exception
                ' The prompt defaults to No (Button2), so pressing Enter keeps the file.
                Dim msgresult As DialogResult
                ' the file is corrupt ! ask if the file should be deleted.
                msgresult = MessageBox.Show(String.Format("The Query '{0}' cannot be loaded.  The query definition may be corrupt. Delete the Query Definition File ?", fi.FullName), "Invalid Query Definition", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                If msgresult = DialogResult.Yes Then
                    Try

                        fi.Delete()
                    Catch Ex2 As Exception
                        MessageBox.Show(String.Format("Sorry, it seems that the file '{0}' cannot be deleted at this time." & ControlChars.NewLine & Ex2.Message, fi.FullName))
                    End Try
                End If
            End Try
        Next

    End Sub

    Private Sub lst_QueryList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_QueryList.SelectedIndexChanged
        btn_LoadQuery.Enabled = lst_QueryList.SelectedIndex >= 0
        mnu_QueryLoad.Enabled = lst_QueryList.SelectedIndex >= 0
        mnu_QueryProperties.Enabled = lst_QueryList.SelectedIndex >= 0

    End Sub

    Private Sub mnu_Quit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Quit.Click
        Application.Exit()
    End Sub

    Private Sub mnu_About_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_About.Click
        Dim f As New fAbout

        _HelpOverride = 2
        f.ShowDialog(Me)
        _HelpOverride = 0
        f.Close()
        f.Dispose()
    End Sub

    Private Sub mnu_GlobalSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_GlobalSettings.Click
        Dim f As New fSettings

        _HelpOverride = 6
        f.ShowDialog(Me)
        _HelpOverride = 0
        f.Dispose()
    End Sub

    Private Sub mnu_DatabaseFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_DatabaseFile.Click
        ShowDBConfig(fDBSelector.DBMSModes.FileDatabase)
    End Sub

    Private Sub mnu_DatabaseConnString_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_DatabaseConnString.Click
        ShowDBConfig(fDBSelector.DBMSModes.ConnectionString)
    End Sub

    Private Sub ShowDBConfig(ByVal DBMSMode As fDBSelector.DBMSModes)
        Dim f As New fDBSelector

        f.DBMSMode = DBMSMode
        f.cas = cas
        _HelpOverride = 7
        f.ShowDialog(Me)
        _HelpOverride = 0
        If f.DialogResult = DialogResult.OK Then
            If LoadDBInfo() Then
                LoadSchemaList()
                LoadQueryList()
            End If
        End If
    End Sub

    Private Sub ckb_FailInvalidCriteria_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckb_FailInvalidCriteria.CheckedChanged
        ' The flag is read through the class, so it applies to every cQuery, including nested
        ' queries loaded in SchemaQueryObjectNeeded. QueryInvalidDefinitition reads it to decide
        ' whether to report non-fatal errors.
        cQuery.IgnoreInvalidQueryElements = Not ckb_FailInvalidCriteria.Checked
    End Sub

    Private Sub fSample_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The query is checked before the schema, and Cancel in either prompt keeps the form open.
        If Not SaveQueryCheck() Then
            e.Cancel = True
        ElseIf Not SaveSchemaCheck(String.Empty) Then
            e.Cancel = True
        End If
    End Sub


    Private Sub mnu_SQLDesignerHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SQLDesignerHelp.Click
        FormHelpRequested(Nothing, Nothing)
    End Sub

    Private Sub mnu_SQLDesignerReference_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SQLDesignerReference.Click
        If File.Exists(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "SQLDesigner Developer Reference.chm")) Then
            Process.Start(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "SQLDesigner Developer Reference.chm"))
        Else
            MessageBox.Show("SQLDesigner Developer Reference.chm help file was not found", "Help File Not Found")
        End If
    End Sub

    ''' <summary>
    ''' Uses the active control's help settings, or, when _HelpOverride is non-zero, treats that
    ''' value as a custom-help topic id. Callers set the override before showing a dialog and reset
    ''' it to 0 afterwards; left non-zero, every later help request here opens that topic. hlpevent
    ''' is Nothing when called from the Help menu.
    ''' </summary>
    Private Sub FormHelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Dim HelpMode As HelpInfoProvider.HelpModes
        Dim NavMode As HelpInfoProvider.HelpContext
        Dim FormatNum As Integer
        Dim WorkingFolder As String

        If Not hlpevent Is Nothing Then
            ' Marking the event handled stops Windows Forms from passing the request on to the
            ' parent control.
            hlpevent.Handled = True
        End If
        ' A "Help Override" is used if the menu is selected and the Active Control is not the
        ' item we want help on.
        If _HelpOverride = 0 Then
            HelpMode = HelpInfo.GetHelpMode(Me.ActiveControl)
            FormatNum = HelpInfo.GetHelpTopicNum(Me.ActiveControl)
            NavMode = HelpInfo.GetHelpNavigator(Me.ActiveControl)
        Else
            HelpMode = HelpInfoProvider.HelpModes.OffLineMode
            FormatNum = _HelpOverride
            NavMode = HelpInfoProvider.HelpContext.Context
        End If

        ' Bypass locating the help file if we plan to go online !

        WorkingFolder = Path.GetDirectoryName(Application.ExecutablePath)

        ' The folder search follows the active control's help mode, not the override, so an
        ' override alone does not start it.
        If HelpInfo.GetHelpMode(Me.ActiveControl) = HelpInfoProvider.HelpModes.OffLineMode Then
            ' Walks up one folder per pass until the help file is found or the path is a drive
            ' root (3 characters, such as "C:\"). Example: from "C:\Apps\Sample\bin" it tries bin,
            ' then "C:\Apps\Sample", then "C:\Apps", and stops at "C:\".
            While Not File.Exists(Path.Combine(WorkingFolder, HelpInfo.GetHelpNameSpaceOffLine(Me.ActiveControl))) AndAlso WorkingFolder.Length > 3
                WorkingFolder = Path.GetDirectoryName(WorkingFolder)
            End While
        End If

        ' if WorkingFolder = 'C:\' then we didn't find the help file in the directory structure,
        ' If HelpInfo.GetHelpMode(Me.ActiveControl) is not 'OffLineMode', then this code will be 
        ' skipped entirely, so the check for "OffLineMode" is a good way to put in an early error catch.

        If WorkingFolder.Length <= 3 Then
            MessageBox.Show(String.Format("The Help File '{0}' was not found.", HelpInfo.GetHelpNameSpaceOffLine(Me.ActiveControl)), "Help File Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        End If

        HelpHelper.LaunchHelp(HelpMode, NavMode, FormatNum, HelpInfo.GetHelpOnLineFormat(Me.ActiveControl), HelpInfo.GetHelpOffLineFormat(Me.ActiveControl), HelpInfo.GetHelpNameSpaceOnLine(Me.ActiveControl), Path.Combine(WorkingFolder, HelpInfo.GetHelpNameSpaceOffLine(Me.ActiveControl)))
    End Sub

    ''' <summary>
    ''' F1 in this window or a dialog it owns raises HelpRequested here, and F1 in the schema
    ''' designer the designer's, as Windows does through WM_HELP, which passes from a window to its
    ''' owner.
    ''' </summary>
    Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        ' &H100 is WM_KEYDOWN.
        If m.Msg <> &H100 OrElse m.WParam.ToInt32 <> Keys.F1 Then Return False
        ' Once a dialog has closed, Mono with no window manager leaves no window with the focus; the
        ' key is then this window's, as Windows gives the focus back to the owner.
        Dim f As Form = If(Control.FromChildHandle(m.HWnd), Me).FindForm()
        While f IsNot Nothing AndAlso f IsNot Me AndAlso f IsNot _SchemaDesigner
            ' On Windows a dialog shown with no owner is owned by the active window.
            f = If(f.Owner, If(f.Modal, Me, Nothing))
        End While
        If f Is Me Then
            OnHelpRequested(New HelpEventArgs(MousePosition))
        ElseIf f IsNot Nothing Then
            SchemaDesignerHelpRequested(f, New HelpEventArgs(MousePosition))
        End If
        Return f IsNot Nothing
    End Function

    Private Sub btn_QuerySave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_QuerySave.Click
        SaveQuery(False)
    End Sub

    Private Sub btn_QuerySaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_QuerySaveAs.Click
        SaveQuery(True)
    End Sub

    Private Sub lst_QueryList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_QueryList.DoubleClick
        LoadQuery()
    End Sub

    Private Sub mnu_QueryLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_QueryLoad.Click
        LoadQuery()
    End Sub

    Private Sub btn_LoadQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_LoadQuery.Click
        LoadQuery()
    End Sub


#Region "Edit Schema"
    Private Sub llbl_QuerySchema_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbl_QuerySchema.LinkClicked
        EditSchema(Query.Schema.SchemaGUID)
    End Sub


#End Region

    Private Sub mnu_QueryProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_QueryProperties.Click
        If Not Query Is Nothing Then cQueryPropertyEditor.Display(Query, Me)
    End Sub

    Private Sub mnu_Purchase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_Purchase.Click
        Process.Start("http://www.vendor.example")
    End Sub

    Private Sub mnu_InstallLicense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_InstallLicense.Click
        ' Not Available in Eval Version
        If File.Exists(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Licensing\SQLDesignerActivator.exe")) Then
            Process.Start(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Licensing\SQLDesignerActivator.exe"))
        End If
    End Sub

    ''' <summary>
    ''' Assigning both panels shows the query in them, and Clear Panels releases them through
    ''' CloseGUI. This button starts disabled and is enabled only by Clear Panels.
    ''' </summary>
    Private Sub btn_BindPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_BindPanels.Click
        btn_BindPanels.Enabled = False
        If Not Query Is Nothing Then
            Query.CriteriaGUI = qp_Criteria
            Query.ReturnSetGUI = qp_ReturnSet
            btn_UnBindPanels.Enabled = True
        End If
    End Sub

    Private Sub btn_UnBindPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_UnBindPanels.Click
        btn_UnBindPanels.Enabled = False
        If Not Query Is Nothing Then
            Query.CloseGUI()
            btn_BindPanels.Enabled = True
        End If
    End Sub

    ' return a schema menu item if available
    Friend Function SchemaMenu(ByVal SchemaGUID As String) As SchemaMenuItem
        Dim smi As SchemaMenuItem

        ' _SchemaItems is Nothing until LoadSchemaList has run, and For Each over Nothing throws,
        ' so this must not be called before the schema list loads. Matching is a case-sensitive
        ' string comparison.
        For Each smi In _SchemaItems
            If smi.SchemaGUID = SchemaGUID Then Return smi
        Next
        Return Nothing
    End Function

    Friend Function QueryMenu(ByVal SchemaGUID As String) As SchemaMenuItem
        For Each smi As SchemaMenuItem In mnu_QueryNew.MenuItems
            If smi.SchemaGUID = SchemaGUID Then Return smi
        Next
        Return Nothing
    End Function

    Private Sub QPFieldHover(ByVal sender As Object, ByVal e As uQueryPanel.FieldHoverEventArgs) Handles qp_Criteria.FieldHover, qp_ReturnSet.FieldHover
        If Not (e.Field Is Nothing) Then
            lbl_FieldDescription.Text = e.Field.DisplayName & ": " & e.Field.Description
        Else
            lbl_FieldDescription.Text = String.Empty
        End If
    End Sub

#Region "Schema Handling"

    Friend Property Schema() As cSchema
        Get
            Return _Schema
        End Get
        Set(ByVal Value As cSchema)
            ' The new schema is hooked before the old one is unhooked, so assigning the instance
            ' that is already current leaves it with exactly one subscription to each event.
            If Not Value Is Nothing Then
                AddHandler Value.SchemaQueryObjectNeeded, AddressOf SchemaQueryObjectNeeded
                AddHandler Value.SchemaQueryExecutionNeeded, AddressOf SchemaQueryExecutionNeeded
            End If
            If Not _Schema Is Nothing Then
                RemoveHandler _Schema.SchemaQueryObjectNeeded, AddressOf SchemaQueryObjectNeeded
                RemoveHandler _Schema.SchemaQueryExecutionNeeded, AddressOf SchemaQueryExecutionNeeded
                _Schema = Nothing
            End If
            _Schema = Value
        End Set
    End Property

    Friend ReadOnly Property Query() As cQuery
        Get
            Return _Query
        End Get
    End Property

    Friend Sub QuerySet(ByVal FileName As String, ByVal Value As cQuery)
        ' used to set or clear the Query object along with necessary interface adjustments.

        'Adds handlers to the query object if it is not null
        If Not Value Is Nothing Then
            ' Handlers go on before the query is used anywhere, so events raised during
            ' LoadQueryDefinition in LoadQuery already reach this form.
            AddQueryEventHandlers(Value)
        Else
            grp_QueryDefinition.Text = "No Query Loaded"
        End If

        ' handles clean up if the Query object is not null.
        If Not _Query Is Nothing Then
            _Query.Close()
            _Query = Nothing
        End If

        ' sets Private object either to what ever is passed in, or null'
        _Query = Value
        ' Must follow the assignment above: the QueryFileName setter reads Query to default its
        ' name and to build the schema link label.
        QueryFileName = FileName



        btn_RunQuery.Enabled = Not _Query Is Nothing
        btn_ViewSQL.Enabled = Not _Query Is Nothing
        btn_QuerySaveAs.Enabled = Not _Query Is Nothing

    End Sub

    Private Property QueryFileName() As String
        Get
            If _QueryFileName Is Nothing Then Return String.Empty Else Return _QueryFileName
        End Get
        Set(ByVal Value As String)
            _QueryFileName = Value
            Dim SchemaNameInfo As String
            Dim SchemaLabelLA As LinkArea

            If Not Query Is Nothing Then
                If Query.QueryName.Length = 0 Then Query.QueryName = Path.GetFileNameWithoutExtension(_QueryFileName)
                SchemaNameInfo = " (edit)"
                If Not Query.Schema Is Nothing Then

                    llbl_QuerySchema.Text = "Based on Schema: " & Query.Schema.SchemaName & SchemaNameInfo
                    ' Worked example: for schema "Sales" the text is "Based on Schema: Sales
                    ' (edit)", 29 characters. Start = 29 - 7 + 2 = 24 and length = 7 - 3 = 4, so
                    ' only the word "edit" becomes the link; the space, the opening parenthesis
                    ' and the closing one are left out.
                    SchemaLabelLA = New LinkArea(llbl_QuerySchema.Text.Length - SchemaNameInfo.Length + 2, SchemaNameInfo.Length - 3)
                    llbl_QuerySchema.LinkArea = SchemaLabelLA
                End If
                llbl_QuerySchema.Enabled = True
            Else
                llbl_QuerySchema.Text = String.Empty
                SchemaLabelLA = New LinkArea(0, 0)
                llbl_QuerySchema.LinkArea = SchemaLabelLA
                ' Mono's LinkLabel keeps no link list for an empty text and fails on the next mouse
                ' move over it; a disabled label gets none.
                llbl_QuerySchema.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the caller may replace the loaded schema with the one whose GUID is given;
    ''' a matching GUID keeps the schema as it is. Otherwise an edited schema is offered for saving
    ''' and the query is checked too. On Yes the schema is saved but stays assigned; on No, or with
    ''' no edits, it is released only after the query check passes. Cancel in either prompt returns
    ''' False.
    ''' </summary>
    Private Function SaveSchemaCheck(ByVal SchemaGUID As String) As Boolean
        If Not Schema Is Nothing AndAlso Schema.SchemaGUID.ToString <> SchemaGUID AndAlso Schema.NeedsSaving Then
            Select Case MessageBox.Show("The currently loaded schema has been edited. Do you wish to save it first ?", "Save Schema", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                Case DialogResult.Yes
                    Schema.SchemaToXMLFile(Schema.SchemaFileName, String.Empty)
                    Return SaveQueryCheck()
                Case DialogResult.No
                    Dim ret As Boolean

                    ret = SaveQueryCheck()
                    ' Exit Function returns False here and leaves the edited schema loaded.
                    If Not ret Then Exit Function
                    ' Cascade delete.
                    Schema = Nothing

                    Return ret
                Case DialogResult.Cancel
                    Return False
                Case Else
            End Select
        ElseIf Not Schema Is Nothing AndAlso Schema.SchemaGUID.ToString = SchemaGUID Then
            ' Need to hook up Schema GUID change.
            Return True
        ElseIf Not Schema Is Nothing AndAlso Schema.SchemaGUID.ToString <> SchemaGUID Then
            Dim ret As Boolean

            ret = SaveQueryCheck()
            If ret Then Schema = Nothing

            Return ret
        Else
            Return True
        End If
    End Function

    ' Called by Schema Load Logic
    Private Function LoadSchema(ByVal SchemaGUID As String) As Boolean
        If Not SaveSchemaCheck(SchemaGUID) Then Return False

        Try
            ' Rebuilds only when a different GUID is requested, so the edited instance stays in
            ' use for its own GUID.
            If Schema Is Nothing OrElse Schema.SchemaGUID.ToString <> SchemaGUID Then
                ' SchemaMenu returns Nothing for an unknown GUID; the resulting exception is
                ' caught below and reported like any other load failure.
                Schema = New cSchema(SchemaMenu(SchemaGUID).SchemaFileName, DataDir)
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show("Error Loading Schema. " & ControlChars.NewLine & ex.ToString, "Error Loading Schema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    Private Sub EditSchema(ByVal SchemaGUID As String)
        If Not LoadSchema(SchemaGUID) Then Exit Sub

        ' Only one designer window is kept: a closed or disposed one is replaced, and an open one
        ' is brought to the front.
        If _SchemaDesigner Is Nothing OrElse _SchemaDesigner.IsDisposed Then
            _SchemaDesigner = New fSchema
            _SchemaDesigner.Schema = Schema

            AddHandler _SchemaDesigner.Closed, AddressOf SchemaDesignerClosed
            AddHandler _SchemaDesigner.HelpRequested, AddressOf SchemaDesignerHelpRequested

            _SchemaDesigner.Show()
        Else
            _SchemaDesigner.Activate()
        End If
    End Sub

    Private Sub SchemaDesignerHelpRequested(ByVal sender As Object, ByVal e As System.Windows.Forms.HelpEventArgs)
        ' when schema help is required, we want to get help on
        ' "Schema related"
        _HelpOverride = 2
        FormHelpRequested(sender, e)
        _HelpOverride = 0
    End Sub

    Private Sub SchemaDesignerClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim SchGUID As String

        RemoveHandler _SchemaDesigner.Closed, AddressOf SchemaDesignerClosed
        RemoveHandler _SchemaDesigner.HelpRequested, AddressOf SchemaDesignerHelpRequested
        _SchemaDesigner = Nothing


        ' Both menu entries are copied from the schema as it stands when the designer closes, so
        ' changes made there show in the menus. Both must exist for this GUID; LoadSchemaList and
        ' mnu_SchemaNew_Click create them in pairs.
        SchGUID = Schema.SchemaGUID
        ' Save As with a new GUID makes a schema the menus do not hold yet.
        If SchemaMenu(SchGUID) Is Nothing Then AddSchemaMenus()
        SchemaMenu(SchGUID).SchemaFileName = Schema.SchemaFileName
        SchemaMenu(SchGUID).Text = Schema.SchemaName
        SchemaMenu(SchGUID).SchemaGUID = SchGUID

        QueryMenu(SchGUID).SchemaFileName = Schema.SchemaFileName
        QueryMenu(SchGUID).Text = Schema.SchemaName
        QueryMenu(SchGUID).SchemaGUID = SchGUID


    End Sub

    Private Sub SchemaMenuItem_Click(ByVal smi As SchemaMenuItem)
        ' Menu Items are hooked to this event handler when they are dynamically created.
        Select Case smi.SchemaMenuItemContext
            Case SchemaMenuItem.SchemaMenuItemContexts.EditSchemaContext
                EditSchema(smi.SchemaGUID)
            Case SchemaMenuItem.SchemaMenuItemContexts.NewQueryContext
                CreateNewQuery(smi.SchemaGUID)
        End Select
    End Sub

    Private Sub mnu_SchemaNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_SchemaNew.Click
        Dim SchemaName As String
        Dim f As fPrompt

        ' first assure that this isn't a duplicate schema menu.
        If Not SaveSchemaCheck("NewSchema") Then Exit Sub


        f = New fPrompt
        f.lbl.Text = "Please name your Schema:"

        _HelpOverride = 2
        f.ShowDialog(Me)
        _HelpOverride = 0

        If f.DialogResult = DialogResult.OK Then
            ' create schema.
            SchemaName = f.txt.Text
            ' The schema starts from an empty DataSet. Its file name is built in DataDir with the
            ' .xds extension, so LoadSchemaList picks it up on the next listing.
            Schema = New cSchema(New DataSet("New Schema"), Nothing)

            Schema.SchemaFileName = Path.Combine(DataDir, SchemaName + ".xds")
            Schema.SchemaName = SchemaName
            AddSchemaMenus()
            EditSchema(Schema.SchemaGUID)

        End If
        f.Dispose()


    End Sub

    ''' <summary>
    ''' Adds the schema's entries to the Edit Schema and New Query menus.
    ''' </summary>
    Private Sub AddSchemaMenus()
        Dim ThisSchemaItem As Integer

        ' Create a menu item for this schema
        If Not _SchemaItems Is Nothing Then
            ' Grows the array by one and keeps the existing items; the Nothing branch applies
            ' only if LoadSchemaList never ran.
            ThisSchemaItem = _SchemaItems.GetUpperBound(0) + 1
            ReDim Preserve _SchemaItems(ThisSchemaItem)
        Else
            ThisSchemaItem = 0
            ReDim _SchemaItems(ThisSchemaItem)
        End If

        _SchemaItems(ThisSchemaItem) = New SchemaMenuItem(Schema.SchemaName, Schema.SchemaFileName, Schema.SchemaGUID, SchemaMenuItem.SchemaMenuItemContexts.EditSchemaContext)
        mnu_SchemaEdit.MenuItems.Add(_SchemaItems(ThisSchemaItem))

        ' Add a new menu Item for the new Schema
        mnu_QueryNew.MenuItems.Add(New SchemaMenuItem(Schema.SchemaName, Schema.SchemaFileName, Schema.SchemaGUID, SchemaMenuItem.SchemaMenuItemContexts.NewQueryContext))
    End Sub
#End Region

#Region "Query Handling"
    ''' <summary>
    ''' Returns True when the selected query is loaded or was already loaded. Returns False when
    ''' nothing is selected, the save prompt is cancelled, or loading fails.
    ''' </summary>
    Private Function LoadQuery() As Boolean
        ' QueryName is the ListBoxMember.DisplayMember + ".xdq" (to add the filename),

        Dim QueryName As String
        Dim LoadOK As Boolean = False

        If lst_QueryList.SelectedIndex >= 0 Then
            QueryName = CType(lst_QueryList.Items(lst_QueryList.SelectedIndex), ListBoxMember).DisplayMember & ".xdq"
            ' if QueryName = the already loaded query, there is nothing to do.
            If Path.GetFileName(QueryFileName) <> QueryName Then
                If SaveQueryCheck() Then
                    QuerySet(Nothing, Nothing)

                    ' The query becomes current before LoadQueryDefinition runs. QueryNeedsSchema
                    ' then sees it as Me.Query and loads its schema into the form's shared Schema
                    ' rather than a private copy.
                    QuerySet(QueryName, New cQuery)
                    Try

                        Query.LoadQueryDefinition(QueryName, DataDir)
                        ' Set again after loading because the schema link label can only be built
                        ' once the loaded query has a Schema.
                        QueryFileName = QueryName
                        btn_QuerySaveAs.Enabled = True

                        LoadOK = True
                    Catch ex As Exception
                        QuerySet(Nothing, Nothing)
                        MessageBox.Show("Error Loading Query" & ControlChars.NewLine & ex.Message, "Error Loading Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        LoadOK = False
                    End Try

                    If Not Query Is Nothing Then
                        Query.CriteriaGUI = qp_Criteria
                        Query.ReturnSetGUI = qp_ReturnSet
                        btn_UnBindPanels.Enabled = True
                    End If
                Else
                    LoadOK = False
                End If
            Else
                LoadOK = True
            End If
        Else
            LoadOK = False
        End If
        Return LoadOK
    End Function

    ''' <summary>
    ''' Returns True when the caller may drop the current query. After Yes or No the query is
    ''' already cleared; a query with no edits stays loaded. Any other answer returns False.
    ''' </summary>
    Private Function SaveQueryCheck() As Boolean
        If Not Query Is Nothing AndAlso Query.NeedsSaving Then
            Select Case MessageBox.Show("The currently loaded query has been edited. Do you wish to save it first ?", "Save Query", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                Case DialogResult.Yes
                    Query.SaveQueryDefinition(_QueryFileName, DataDir)
                    QuerySet(Nothing, Nothing)
                    Return True
                Case DialogResult.No
                    QuerySet(Nothing, Nothing)
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return True
        End If
    End Function

    Public Sub SaveQuery(ByVal SaveAs As Boolean)
        Dim result As DialogResult

        If Not Query Is Nothing Then
            If SaveAs OrElse Query.NeedsSaving Then
                ' The definition group stays disabled while the save dialog is open and is
                ' re-enabled on every exit path below.
                grp_QueryDefinition.Enabled = False
                ' Queries made by CreateNewQuery already carry "<name>.xdq", so a plain Save
                ' writes without asking. The dialog appears only for Save As or an empty file
                ' name.
                If SaveAs OrElse QueryFileName.Length = 0 Then
                    sfd_Query.InitialDirectory = DataDir
                    _HelpOverride = 5
                    result = sfd_Query.ShowDialog()
                    _HelpOverride = 0
                    If Not result = DialogResult.OK Then
                        grp_QueryDefinition.Enabled = True
                        Exit Sub
                    Else
                        QueryFileName = sfd_Query.FileName
                        Query.QueryName = Path.GetFileNameWithoutExtension(QueryFileName)

                    End If
                End If
                ' Save As drops the GUID held in memory before writing. SchemaQueryObjectNeeded
                ' picks the first list entry whose Reference matches a requested GUID, so copies
                ' sharing one GUID could not be told apart.
                If SaveAs Then Query.QueryGUID = Nothing
                Query.SaveQueryDefinition(QueryFileName, DataDir)
                ' Reloading the list shows a newly named file; it also clears the list's
                ' selection.
                LoadQueryList()
                grp_QueryDefinition.Enabled = True
            End If
        End If
    End Sub


    Private Sub CreateNewQuery(ByVal SchemaGUID As String)
        Dim QueryName As String
        Dim f As fPrompt

        ' LoadSchema may first prompt to save the current schema and query; if it returns False,
        ' nothing is created.
        If LoadSchema(SchemaGUID) Then
            f = New fPrompt
            f.lbl.Text = "Please name your Query:"
            _HelpOverride = 5
            f.ShowDialog(Me)
            _HelpOverride = 0
            If f.DialogResult = DialogResult.OK Then
                QueryName = f.txt.Text
                QuerySet(QueryName & ".xdq", New cQuery(Schema))
                Query.QueryName = QueryName

                btn_QuerySaveAs.Enabled = True

                If Not Query Is Nothing Then
                    Query.CriteriaGUI = qp_Criteria
                    Query.ReturnSetGUI = qp_ReturnSet
                End If
            End If
            f.Dispose()
        Else
            MessageBox.Show("Could not load the specified Schema for the new query.", "Error Loading Schema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub btn_ViewSQL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ViewSQL.Click
        Dim txt As String
        Dim f As fViewSQL

        txt = Query.SQL
        If Not txt Is Nothing AndAlso txt.Length > 0 Then
            f = New fViewSQL
            Try
                f.txt_SQL.Text = txt
                _HelpOverride = 1
                f.ShowDialog()
                _HelpOverride = 0

                f.Close()
                f.Dispose()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error Building Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    Private Sub btn_RunQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_RunQuery.Click
        Dim dv As DataView
        Dim f_ViewDataGrid As fQueryResult

        dv = GetDataView(Query.SQL)
        If Not dv Is Nothing Then
            f_ViewDataGrid = New fQueryResult
            f_ViewDataGrid.dg.DataSource = dv
            _HelpOverride = 1
            f_ViewDataGrid.ShowDialog(Me)
            _HelpOverride = 0
            f_ViewDataGrid.Close()
            f_ViewDataGrid.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Returns Nothing for empty SQL, or after showing a message on any error, so callers only need
    ''' to test for Nothing.
    ''' </summary>
    Private Function GetDataView(ByVal SQLToRetreive As String) As DataView

        If Not SQLToRetreive Is Nothing AndAlso SQLToRetreive.Length > 0 Then
            Dim cn As OleDbConnection = New OleDbConnection(ConnStr)


            Try

                Dim da As OleDbDataAdapter
                Dim dt As DataTable

                cn.Open()
                dt = New DataTable
                da = New OleDbDataAdapter(SQLToRetreive, cn)
                da.Fill(dt)
                ' The table is filled in memory, so the view stays usable after the connection is
                ' closed in Finally.
                Return dt.DefaultView
            Catch ex As System.Data.InvalidExpressionException
                MessageBox.Show("Unable to generate valid SQL. Query Failed." & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "Invalid SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            Catch ex As Exception
                MessageBox.Show("Unable to connect to database." & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "Connection Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            Finally
                If Not cn Is Nothing Then
                    cn.Close()
                    cn.Dispose()
                End If
            End Try
        End If
        Return Nothing

    End Function


    ' Add Event Handlers to a Query object, setts up the user selecred schema object.

    Private Sub AddQueryEventHandlers(ByVal QueryToHandle As cQuery)
        If Not QueryToHandle Is Nothing Then
            AddHandler QueryToHandle.QueryNeedsSavingChanged, AddressOf QuerySaveStateChange
            AddHandler QueryToHandle.QueryNameChanged, AddressOf QueryNameChange
            AddHandler QueryToHandle.QuerySchemaNeeded, AddressOf QueryNeedsSchema
            AddHandler QueryToHandle.QueryNeedsOptionsList, AddressOf QueryNeedsOptionsList
            AddHandler QueryToHandle.QueryNeedsFunctionList, AddressOf QueryNeedsFunctionList
            AddHandler QueryToHandle.QueryNeedsFunctionResult, AddressOf QueryNeedsFunctionResult
            AddHandler QueryToHandle.QueryNeedsUserInput, AddressOf QueryNeedsUserInput
            AddHandler QueryToHandle.QueryNeedsCustomEditor, AddressOf QueryNeedsCustomEditor

            AddHandler QueryToHandle.QueryDisplayMessage, AddressOf DisplayQueryMessage
            AddHandler QueryToHandle.QueryInvalidDefinition, AddressOf QueryInvalidDefinitition

        End If
    End Sub

    ' Used for optional validation during QuerySet(), called after the QuerySet function
    ' disposes working connections

    Public Sub QueryInvalidDefinitition(ByVal Query As cQuery, ByRef e As QueryInvalidDefinitionEventArgs)
        ' A cancelled prompt only informs the user. Otherwise errors are listed when they are
        ' fatal, or when the Fail option has set IgnoreInvalidQueryElements to False.
        If Not e.PromptWasCancelled Then
            If e.ErrorsAreFatal OrElse Not cQuery.IgnoreInvalidQueryElements Then
                Dim ErrorText As String
                Dim ErrorSet As DialogResult

                If e.ErrorsAreFatal Then ErrorText = "Fatal Errors" Else ErrorText = "Invalid Items"
                ErrorSet = MessageBox.Show(String.Format("The {0} query encountered {1} while generating SQL text." & ControlChars.NewLine & "Would you like to see a list of issues ?", Query.QueryName, ErrorText), "Invalid Query Definition", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                If ErrorSet = DialogResult.Yes Then
                    Dim f As fViewSQL
                    f = New fViewSQL
                    f.txt_SQL.Text = e.ToString
                    f.Text = "SQL Generation Error Report"
                    _HelpOverride = 1
                    f.ShowDialog()
                    _HelpOverride = 0
                    f.Close()
                    f.Dispose()
                End If

            End If
        Else
            MessageBox.Show("User prompt was canceled, the query has been aborted.", "User prompt canceld", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ' Handles notification that the "Save" status has changed.
    Public Sub QuerySaveStateChange(ByVal Query As cQuery, ByVal NeedsSaving As Boolean)
        btn_QuerySave.Enabled = NeedsSaving
    End Sub

    ' Handles notification when the query name property has changed.

    Public Sub QueryNameChange(ByVal Query As cQuery, ByVal NewName As String)
        If Query.QueryName.Length = 0 Then
            grp_QueryDefinition.Text = String.Format("Loaded Query: '{0}'.", QueryFileName)
        Else
            grp_QueryDefinition.Text = String.Format("Loaded Query: '{0}'.", Query.QueryName)
        End If
    End Sub


    ' Handles when a Query opject needs additional table information
    ' or (more often) the query is accessing a schema object

    Public Sub QueryNeedsSchema(ByVal Query As cQuery, ByRef e As QuerySchemaEventInfo)


        ' Don't need to handle NeedsSchema if;
        ' 1) schema is already defined, or the _SchemaItems collection is not available.
        ' however, if a query needs a schema we do not have (GUID not in _SchemaItems), cancel it
        Dim TheOneIWant As SchemaMenuItem

        ' Unknown GUIDs cancel the request. The current query shares the form's Schema, which
        ' LoadSchema may first offer to save. Any other query, such as a nested one, gets its own
        ' cSchema hooked to the same subquery and execution handlers.
        TheOneIWant = SchemaMenu(e.SchemaGUIDRequested)
        If Not TheOneIWant Is Nothing Then
            If Query Is Me.Query Then
                ' if this query is the one currently in the FrmHost Object               
                If LoadSchema(e.SchemaGUIDRequested) Then
                    e.Schema = Schema
                End If
            Else
                'need to define a different schema object for the use of this query alone
                e.Schema = New cSchema(SchemaMenu(e.SchemaGUIDRequested).SchemaFileName, DataDir)

                AddHandler e.Schema.SchemaQueryObjectNeeded, AddressOf SchemaQueryObjectNeeded
                AddHandler e.Schema.SchemaQueryExecutionNeeded, AddressOf SchemaQueryExecutionNeeded

            End If
        Else
            e.Cancel = True

        End If
    End Sub

    ' Need a list of Options.  The selected value is stored in the individual criterion.
    Public Sub QueryNeedsOptionsList(ByVal Query As cQuery, ByRef e As QueryNeedsOptionListEventArgs)
        Dim dt As DataTable
        Dim iItem As Integer

        ' For SchemaQuery the definition is SQL text and is run as it is; a failure leaves
        ' OptionsList as Nothing after the error message.
        Select Case e.ValueData.ValueDataType
            Case ValueDataTypes.QueryResultList
                e.OptionsList = GetDataView(e.ValueData.ValueDataDefinition)
            Case ValueDataTypes.DataTableList
                Select Case e.ValueData.ValueDataDefinition
                    ' Builds ten rows: Key "1" to "10", with Display "Value = 1" to "Value = 10".
                    ' The two column names are returned so the editor can tell the stored key
                    ' column from the shown text column.
                    Case "List1To10"
                        dt = New DataTable
                        dt.Columns.Add("Key", GetType(String))
                        dt.Columns.Add("Display", GetType(String))
                        For iItem = 1 To 10
                            dt.Rows.Add(New String() {iItem.ToString, "Value = " & iItem.ToString})
                        Next
                        e.OptionsList = dt.DefaultView
                        e.ValueData.ValueDataValueID = "Key"
                        e.ValueData.ValueDataValueDisp = "Display"
                    Case Else
                        MessageBox.Show("You need to implement handling of this case before you can reference it in a schema design")
                End Select

            Case Else

        End Select
    End Sub


    ' Must provide a list of functions that apply to the specifed field.
    Public Sub QueryNeedsFunctionList(ByVal Query As cQuery, ByRef e As QueryNeedsFunctionListEventArgs)

        Select Case e.Field.FieldDataType
            Case fieldDataTypes.DateType
                ' This token is matched in QueryNeedsFunctionResult against a lowercased value, so
                ' it must stay all lower case.
                e.FunctionList.Add("decade of 1990", "The 1990's", New String() {"is between", "is not between"}, New String() {"was in", "was not in"})
            Case Else

        End Select
    End Sub

    ' Must provide the result to one of the functions defined in the above sub 
    Public Sub QueryNeedsFunctionResult(ByVal Query As cQuery, ByRef e As QueryFunctionResultEventArgs)
        Dim FunctionResult() As String

        Select Case e.FunctionToken.ToLower
            Case "decade of 1990"
                'handle by SQL
                FunctionResult = New String() {"1990-01-01", "1999-12-31"}

                ' The pair holds the first and last day of the decade as text dates. Unknown
                ' tokens leave ValuesArray unset.
                e.ValuesArray = FunctionResult
            Case Else

        End Select
    End Sub

    ' We cancel the request if the user clicked 'Cancel' in the input form.  In this situation,
    ' cancelling the input is actually a vaid response.

    Public Sub QueryNeedsUserInput(ByVal Query As cQuery, ByRef e As QueryUserInputEventArgs)
        e.Handled = True
        ' Cancel is set exactly when fUserPrompt.Display returns False.
        e.Cancel = Not fUserPrompt.Display(e.ConditionGroup)
    End Sub

    ' Query needs a custom control, and needs to know where to find it.
    Public Sub QueryNeedsCustomEditor(ByVal Query As cQuery, ByVal e As QueryNeedsCustomEditorEventArgs)
        ' These names must match the strings offered in cSchema.AvailableListEditors and
        ' AvailableSingleEditors in fSample_Load; an unmatched name leaves Editor unset.
        If e.ListMode Then
            ' This section loads controls for custom list editors.  Compare to the single item
            ' Editors setup sub, but it is slightly easier because the control must inherit
            ' from a base class to be used as a list editor.
            Select Case e.CustomControlName
                Case "Multi Text Box"
                    e.Editor = GetType(SampleMultiTextboxEditorGB)
            End Select
        Else
            ' This section loads controls for single column editing
            Select Case e.CustomControlName
                Case "Sample Textbox"
                    e.Editor = GetType(SampleTextboxEditor)
            End Select

        End If
    End Sub

    Public Sub DisplayQueryMessage(ByVal Query As cQuery, ByVal e As String)
        MessageBox.Show(e, "Sample Application Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ' if we want to implement a Subquery, we must define this
    Public Sub SchemaQueryObjectNeeded(ByVal Schema As cSchema, ByRef e As SchemaQueryObjectNeededEventInfo)
        ' Only queries shown in the list can be nested, and the first entry whose Reference
        ' matches wins.
        For Each li As ListBoxMember In lst_QueryList.Items
            If li.Reference = e.QueryGUIDRequested Then
                ' Found Nested Query
                e.NestedQuery = New cQuery
                ' Handlers go on before loading so events raised during LoadQueryDefinition reach
                ' this form. A load failure is not caught here.
                AddQueryEventHandlers(e.NestedQuery)
                e.NestedQuery.LoadQueryDefinition(li.DisplayMember & ".xdq", DataDir)
                Exit For
            End If
        Next
        If e.NestedQuery Is Nothing Then
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub

    Public Sub SchemaQueryExecutionNeeded(ByVal Schema As cSchema, ByRef e As SchemaQueryExecutionEventInfo)
        Dim dv As DataView

        dv = GetDataView(e.SQLToExecute)
        If Not dv Is Nothing Then
            ' Returns the view's underlying table. On failure the message has already been shown
            ' and the request is cancelled.
            e.TableResult = dv.Table
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

#End Region

End Class
