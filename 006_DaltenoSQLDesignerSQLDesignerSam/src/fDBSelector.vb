' Dialog for choosing the database engine and either a database file or a connection string, with
' an editable set of SQL dialect properties for the custom engine. On load it caches the dialect
' properties held by the shared cSchema, fills three combo boxes from enums, and restores the last
' session's choices from cas. Changing the engine rewrites cSchema at once. Closing with OK
' validates the input and writes it to cas and to the global UISettings. Every other close puts
' the cached values back into cSchema. The cas property must be assigned before the form loads,
' since Load reads from it.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.WinUI.CommonUI
Imports Dalteno.SQLDesigner.WinUI.UISettings
Imports System.IO

Partial Public Class fDBSelector

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Private Members "

    ''' <summary>
    ''' Backing field for DBMSMode; it decides which branch of the Closing handler stores the
    ''' settings. Until the property is set it holds FileDatabase, the enum's first value.
    ''' </summary>
    Private _DBMSMode As DBMSModes
    ''' <summary>
    ''' Settings store supplied by the caller through the cas property; Load reads it and Closing
    ''' writes to it.
    ''' </summary>
    Private _cas As cAppSettings

    'Cached DB Properties
    Private __initialDatabaseType As Engine.Common.DatabaseEngineTypes
    ''' <summary>
    ''' The fields from here down hold a snapshot of cSchema taken in Load, so
    ''' RestoreDatabasePropertiesFromCache can undo any live changes when the dialog is not
    ''' confirmed.
    ''' </summary>
    Private __databaseUsesASInColumnAlias As Boolean
    Private __DatabaseEscapeChar() As Char
    Private __DatabaseDateDelimiterChar As Char
    ''' <summary>
    ''' The token delimiters are cached as one-character strings, and CChar turns them back into
    ''' chars on restore.
    ''' </summary>
    Private __DatabaseTokenDelimiterCharLeft As String
    Private __DatabaseTokenDelimiterCharRight As String
    Private __DatabasePatternMatchChars As String
    Private __DatabaseEscapableChars As String
    Private __DatabaseDateFormat As String
    Private __DatabaseTimeFormat As String
    Private __DatabaseBooleanTrueFormat As String
    Private __DatabaseBooleanFalseFormat As String
    ''' <summary>
    ''' Kept as the enum's integer value; restore casts it back to TopLimitSpecificationTypes.
    ''' </summary>
    Private __DatabaseTopLimitSpecification As Integer
    Private __DatabaseRequiresJoinGrouping As Boolean
    Private __DatabaseEscapeCharType As Engine.Common.DatabaseEscapeCharTypes

#End Region

#Region " Event Handlers "

    Private Sub llbl_DBCS_Title_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbl_DBCS_Title.LinkClicked
        ' Hands the address to the shell, which opens it with the user's default handler for web
        ' links.
        System.Diagnostics.Process.Start("http://www.connectionstrings.com")
    End Sub

    Private Sub fDBSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Get / Get 'n Cache DatabaseEngineType
        __initialDatabaseType = cSchema.DatabaseEngineType
        __databaseUsesASInColumnAlias = cSchema.DatabaseUsesASInColumnAlias
        __DatabaseEscapeChar = cSchema.DatabaseEscapeChar
        __DatabaseDateDelimiterChar = cSchema.DatabaseDateDelimiterChar
        __DatabaseTokenDelimiterCharLeft = New String(cSchema.DatabaseTokenDelimiterCharLeft, 1)
        __DatabaseTokenDelimiterCharRight = New String(cSchema.DatabaseTokenDelimiterCharRight, 1)
        __DatabasePatternMatchChars = New String(cSchema.DatabasePatternMatchChars)
        __DatabaseEscapableChars = New String(cSchema.DatabaseEscapableChars)
        __DatabaseDateFormat = cSchema.DatabaseDateFormat
        __DatabaseTimeFormat = cSchema.DatabaseTimeFormat
        __DatabaseBooleanTrueFormat = cSchema.DatabaseBooleanTrueFormat
        __DatabaseBooleanFalseFormat = cSchema.DatabaseBooleanFalseFormat
        __DatabaseTopLimitSpecification = Convert.ToInt32(cSchema.DatabaseTopLimitSpecification)
        __DatabaseRequiresJoinGrouping = cSchema.DatabaseRequiresJoinGrouping
        __DatabaseEscapeCharType = cSchema.DatabaseEscapeCharType

        'Populate Databse Type List Box
        Dim m() As String = GetEnumNames(GetType(Engine.Common.DatabaseEngineTypes))
        Dim i As Integer
        While [Enum].IsDefined(GetType(Engine.Common.DatabaseEngineTypes), i)
            ' The loop adds one item per defined value, counting up from 0, and stops at the first
            ' gap. For values 0, 1 and 2 it adds three items and stops at i = 3. So list position
            ' equals enum value, which every SelectedIndex comparison and cast in this form relies
            ' on.
            cbo_DBMSType.Items.Add(New ListBoxMember(CType(i, Engine.Common.DatabaseEngineTypes), m(i)))
            i += 1
        End While

        'Populate 'TopLimitSpecification Type' List Box
        m = GetEnumNames(GetType(Engine.Common.TopLimitSpecificationTypes))
        i = 0
        While [Enum].IsDefined(GetType(Engine.Common.TopLimitSpecificationTypes), i)
            DatabaseTopLimitSpecification.Items.Add(New ListBoxMember(CType(i, Engine.Common.TopLimitSpecificationTypes), m(i)))
            i += 1
        End While

        'Populate 'Escape Character Type' List Box
        m = GetEnumNames(GetType(Engine.Common.DatabaseEscapeCharTypes))
        i = 0
        While [Enum].IsDefined(GetType(Engine.Common.DatabaseEscapeCharTypes), i)
            DatabaseEscapeCharType.Items.Add(New ListBoxMember(CType(i, Engine.Common.DatabaseEscapeCharTypes), m(i)))
            i += 1
        End While

        'Select the current DatabaseEngineType in UI
        cbo_DBMSType.SelectedIndex = Convert.ToInt32(cSchema.DatabaseEngineType)

        'Initialise 'Database Properties' User Interface
        LoadUIWithDatabaseProperties()

        'Fetch DBMSMode from last sessions cAppSettings 
        cbo_DBMSType.SelectedIndex = CInt("0" & cas.GetSetting("DatabaseType"))
        ' The file path is rebuilt from the directory and file name that Closing stores separately
        ' in file mode.
        txt_DBFile_Name.Text = Path.Combine(cas.GetSetting("DataDirectory"), cas.GetSetting("DatabaseName"))
        txt_DBConnStrDataDir.Text = cas.GetSetting("DataDirectory")
        txt_DBCS_ConnString.Text = cas.GetSetting("ConnectionString")

        'Show the full form view when starting in ODBC Generic mode
        FormModeMore = (__initialDatabaseType = Engine.Common.DatabaseEngineTypes.CustomDatabase)
    End Sub

    Private Sub cbo_DBMSType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_DBMSType.SelectedIndexChanged
        ' The index is compared with the enum value directly, which is valid because Load adds the
        ' items in value order starting at 0.
        If cbo_DBMSType.SelectedIndex = Engine.Common.DatabaseEngineTypes.CustomDatabase Then
            'Turn 'More' on for ODBC Mode
            FormModeMore = True
            ' Only the custom engine lets the user edit the property panel. Its cSchema values are
            ' written later, by SaveDatabasePropertiesFromUI when OK is pressed.
            pnl_Properties.Enabled = True
        Else
            'Otherwise, turn 'Database Propeties' to new DBMS QueryLanguage
            cSchema.DatabaseEngineType = CType(cbo_DBMSType.SelectedIndex, Engine.Common.DatabaseEngineTypes)
            ' Assigning the engine type to cSchema comes before reloading the UI, so the controls
            ' show the properties cSchema reports for the newly chosen engine.
            LoadUIWithDatabaseProperties()
            pnl_Properties.Enabled = False
        End If
    End Sub

    Private Sub fDBSelector_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If DialogResult = DialogResult.OK Then
            If cbo_DBMSType.SelectedIndex >= 0 Then
                ' The custom engine needs non-empty delimiter boxes, because
                ' SaveDatabasePropertiesFromUI converts each one with Convert.ToChar. Cancelling
                ' the close keeps the dialog open so the user can correct them.
                If cbo_DBMSType.SelectedIndex = Engine.Common.DatabaseEngineTypes.CustomDatabase AndAlso (DatabaseDateDelimiterChar.Text.Length = 0 OrElse DatabaseTokenDelimiterCharLeft.Text.Length = 0 OrElse DatabaseTokenDelimiterCharRight.Text.Length = 0) Then
                    MessageBox.Show("The delimiter characters must each contain one character.", "Database Properties", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                    Return
                End If
                'Store
                Select Case _DBMSMode
                    Case DBMSModes.FileDatabase
                        Dim ad As DialogResult
                        '                                         - Parse out the database file type from extension 8.3
                        Dim DatabaseFileType As String = Path.GetExtension(txt_DBFile_Name.Text).ToLower.Replace(".", "")
                        Select Case DatabaseFileType
                            Case "mdb"
                                '   MS Access (*.mdb)
                                cas.SetSetting(True, "ConnectionString", "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & txt_DBFile_Name.Text & ";User Id=admin;" & "Password=;")
                            Case Else
                                '   Error: Unrecognised File DatabaseFileType
                                '           - Prompts User to Select "Connection String" DBMS Mode
                                ad = MessageBox.Show("The selected 'Database File Type' is not recognised. To access this database, you will need to specify the connection string manually.  Would you like to change to 'Connection String' mode ?", "DBMS File Type Not Recognised", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                                If ad = DialogResult.Yes Then
                                    ' Setting the property swaps the visible panels. The close is
                                    ' still cancelled below either way, so the user stays in the
                                    ' dialog.
                                    DBMSMode = DBMSModes.ConnectionString 'Connection String DBMS Mode
                                End If
                                '           - Aborts the close of the form
                                e.Cancel = True
                                Return
                        End Select
                        ' The path is stored split into file name and directory, matching how Load
                        ' recombines them with Path.Combine.
                        cas.SetSetting(True, "DatabaseName", Path.GetFileName(txt_DBFile_Name.Text))
                        cas.SetSetting(True, "DataDirectory", Path.GetDirectoryName(txt_DBFile_Name.Text))
                        cas.SetSetting(False, "DatabaseType", cbo_DBMSType.SelectedIndex.ToString)
                    Case DBMSModes.ConnectionString
                        cas.SetSetting(True, "DataDirectory", txt_DBConnStrDataDir.Text)
                        cas.SetSetting(True, "ConnectionString", txt_DBCS_ConnString.Text)
                        ' Clears the stored file name, since this mode has no database file.
                        cas.SetSetting(True, "DatabaseName", Nothing)
                        cas.SetSetting(False, "DatabaseType", cbo_DBMSType.SelectedIndex.ToString)
                End Select
                ' Seeds the global connection setting only if it is empty. The later write at the
                ' end of this branch replaces it in every case.
                If WinUI.UISettings.GetSetting("DatabaseConnection").Length = 0 Then
                    WinUI.UISettings.SetSetting("DatabaseConnection", txt_DBCS_ConnString.Text)
                End If
                'Store db properties
                If cbo_DBMSType.SelectedIndex = Engine.Common.DatabaseEngineTypes.CustomDatabase Then
                    'ODBCGeneric db's properties
                    'Warning: the DatabaseEngineType::Properties settings reside in the "Client" application's cAppsettings
                    SaveDatabasePropertiesFromUI()
                Else
                    'Delete all references to previous DatabaseEngineType::Properties
                    cas.SetSetting(True, "DatabaseBeginSetChar", Nothing)
                    cas.SetSetting(True, "DatabaseEndSetChar", Nothing)
                    cas.SetSetting(True, "DatabaseEscapeChar", Nothing)
                    cas.SetSetting(True, "DatabaseDateDelimiterChar", Nothing)
                    cas.SetSetting(True, "DatabaseTokenDelimiterCharLeft", Nothing)
                    cas.SetSetting(True, "DatabaseTokenDelimiterCharRight", Nothing)
                    cas.SetSetting(True, "DatabasePatternMatchChars", Nothing)
                    cas.SetSetting(True, "DatabaseEscapableChars", Nothing)
                    cas.SetSetting(True, "DatabaseDateFormat", Nothing)
                    cas.SetSetting(True, "DatabaseTimeFormat", Nothing)
                    cas.SetSetting(True, "DatabaseBooleanTrueFormat", Nothing)
                    cas.SetSetting(True, "DatabaseBooleanFalseFormat", Nothing)
                    cas.SetSetting(True, "DatabaseTopLimitSpecification", Nothing)
                    cas.SetSetting(True, "DatabaseRequiresJoinGrouping", Nothing)
                    cas.SetSetting(False, "DatabaseEscapeCharType", Nothing)
                End If
                'Transfer new connection string to 'Global' DatabaseConnection string
                WinUI.UISettings.SettingsPersistence = True
                ' Copies whichever connection string now sits in cas: the built Jet string in file
                ' mode, or the text box contents in connection string mode. Flush follows so the
                ' value is written out.
                WinUI.UISettings.SetSetting("DatabaseConnection", cas.GetSetting("ConnectionString"))
                WinUI.UISettings.Flush()
            Else
                'Error: DBMS engine not selected
                '       Choose a DBMS engine to assign the query-language to the vocabulary dictionary
                MessageBox.Show("The 'DBMS Engine Type' is not valid. Please choose a DBMS engine type.", "DBMS Engine Selection", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Without a selected engine the close is refused and nothing is stored.
                e.Cancel = True
            End If
        Else
            ' Any close other than OK, including the window's close box, undoes the live cSchema
            ' changes made by engine selection.
            RestoreDatabasePropertiesFromCache()
        End If
    End Sub

    Private Sub btn_DBFile_Name_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DBFile_Name.Click
        'Open dbfile Dialog
        ofd_DBFile_Name.InitialDirectory = System.IO.Path.GetDirectoryName(Application.LocalUserAppDataPath)
        Dim dr As DialogResult = ofd_DBFile_Name.ShowDialog()
        If dr = DialogResult.OK Then
            ' The chosen file's extension then picks the matching engine in the combo box, which
            ' fires the change handler.
            txt_DBFile_Name.Text = ofd_DBFile_Name.FileName
            ' Parse out the database file type from extension 8.3
            Dim DatabaseFileType As String = System.IO.Path.GetExtension(txt_DBFile_Name.Text).ToLower.Replace(".", "")
            ' Select the DBMS engine type matching the file type
            Select Case DatabaseFileType
                Case "mdb"
                    ' MS Access (*.mdb)
                    cbo_DBMSType.SelectedIndex = 2
                Case Else
                    ' Error: Unrecognised File DatabaseFileType
                    cbo_DBMSType.SelectedIndex = 0
            End Select
        End If
    End Sub

    Private Sub btn_DBConnStrDataDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DBConnStrDataDir.Click
        Dim dr As DialogResult = fbd_DBConnString.ShowDialog()
        If dr = DialogResult.OK Then
            ' Only a confirmed folder choice replaces the text. A cancelled dialog leaves the
            ' current directory as it was.
            txt_DBConnStrDataDir.Text = fbd_DBConnString.SelectedPath
        End If
    End Sub

    Private Sub btn_More_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_More.Click
        ' The property stores its state in btn_More.Tag, so toggling reads and rewrites that tag.
        FormModeMore = Not FormModeMore
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Setting DialogResult closes the dialog, unless Closing keeps it open for the user.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        ' The cache is restored before hiding, so the shared cSchema never keeps an unconfirmed
        ' engine choice.
        DialogResult = DialogResult.Cancel
        RestoreDatabasePropertiesFromCache()
        Me.Hide()
    End Sub

    Private Sub btn_BuildConnStr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_BuildConnStr.Click
        ' The connection object only carries a connection string into and out of the Data Link
        ' dialog; it is never opened here.
        Dim g_connConnection As ADODB.Connection
        Dim blnOpenconnection As Boolean

        ' Create MSDASC DataLink object.
        Dim g_objDataLink As New MSDASC.DataLinks()

        ' If there is no connection string yet, prompt for a new one;
        ' otherwise edit the existing connection string.
        If txt_DBCS_ConnString.Text.Length = 0 Then
            ' The PromptNew method returns the new Connection object,
            ' or Nothing if the user cancelled the Data Link Properties dialog box.
            g_connConnection = g_objDataLink.PromptNew
            ' A cancelled dialog returns Nothing, so the text box is left unchanged.
            blnOpenconnection = g_connConnection IsNot Nothing
        Else
            ' Create a Connection object holding the current connection string.
            g_connConnection = New ADODB.Connection
            g_connConnection.ConnectionString = txt_DBCS_ConnString.Text
            ' The PromptEdit method returns TRUE if the user
            ' doesn't close the dialog box or click the Cancel button.
            blnOpenconnection = g_objDataLink.PromptEdit(CObj(g_connConnection))

        End If

        ' Populate the text box with the new connection string.
        If blnOpenconnection = True Then txt_DBCS_ConnString.Text = g_connConnection.ConnectionString


    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Copies cSchema's current dialect properties into the property controls. Character arrays are
    ''' shown as strings, and single characters become one-character strings. The two combo boxes
    ''' are selected by enum value, which works because Load added their items in value order. It is
    ''' called from Load and on every switch to a built-in engine.
    ''' </summary>
    Private Sub LoadUIWithDatabaseProperties()
        DatabaseUsesASInColumnAlias.Checked = cSchema.DatabaseUsesASInColumnAlias
        DatabaseEscapeChar.Text = New String(cSchema.DatabaseEscapeChar)
        DatabaseDateDelimiterChar.Text = New String(cSchema.DatabaseDateDelimiterChar, 1)
        DatabaseTokenDelimiterCharLeft.Text = New String(cSchema.DatabaseTokenDelimiterCharLeft, 1)
        DatabaseTokenDelimiterCharRight.Text = New String(cSchema.DatabaseTokenDelimiterCharRight, 1)
        DatabasePatternMatchChars.Text = New String(cSchema.DatabasePatternMatchChars)
        DatabaseEscapableChars.Text = New String(cSchema.DatabaseEscapableChars)
        DatabaseDateFormat.Text = cSchema.DatabaseDateFormat
        DatabaseTimeFormat.Text = cSchema.DatabaseTimeFormat
        DatabaseBooleanTrueFormat.Text = cSchema.DatabaseBooleanTrueFormat
        DatabaseBooleanFalseFormat.Text = cSchema.DatabaseBooleanFalseFormat
        DatabaseTopLimitSpecification.SelectedIndex = Convert.ToInt32(cSchema.DatabaseTopLimitSpecification)
        DatabaseRequiresJoinGrouping.Checked = cSchema.DatabaseRequiresJoinGrouping
        DatabaseEscapeCharType.SelectedIndex = Convert.ToInt32(cSchema.DatabaseEscapeCharType)
    End Sub

    ''' <summary>
    ''' Works in two stages. First it pushes the control values into cSchema, so the current session
    ''' uses them. Then it writes the same values to cas as text, so later sessions can read them.
    ''' It is called only when OK is pressed with the custom engine, after Closing has checked the
    ''' delimiter boxes.
    ''' </summary>
    Private Sub SaveDatabasePropertiesFromUI()
        cSchema.DatabaseUsesASInColumnAlias = DatabaseUsesASInColumnAlias.Checked
        cSchema.DatabaseEscapeChar = DatabaseEscapeChar.Text.ToCharArray
        ' Convert.ToChar needs a one-character string, which is why Closing rejects empty
        ' delimiter boxes first.
        cSchema.DatabaseDateDelimiterChar = Convert.ToChar(DatabaseDateDelimiterChar.Text)
        cSchema.DatabaseTokenDelimiterCharLeft = Convert.ToChar(DatabaseTokenDelimiterCharLeft.Text)
        cSchema.DatabaseTokenDelimiterCharRight = Convert.ToChar(DatabaseTokenDelimiterCharRight.Text)
        cSchema.DatabasePatternMatchChars = DatabasePatternMatchChars.Text.ToCharArray
        cSchema.DatabaseEscapableChars = DatabaseEscapableChars.Text.ToCharArray
        cSchema.DatabaseDateFormat = DatabaseDateFormat.Text
        cSchema.DatabaseTimeFormat = DatabaseTimeFormat.Text
        cSchema.DatabaseBooleanTrueFormat = DatabaseBooleanTrueFormat.Text
        cSchema.DatabaseBooleanFalseFormat = DatabaseBooleanFalseFormat.Text
        ' The list position is cast straight to the enum, relying on the item order built in Load.
        cSchema.DatabaseTopLimitSpecification = CType(DatabaseTopLimitSpecification.SelectedIndex, Engine.Common.TopLimitSpecificationTypes)
        cSchema.DatabaseRequiresJoinGrouping = DatabaseRequiresJoinGrouping.Checked
        cSchema.DatabaseEscapeCharType = CType(DatabaseEscapeCharType.SelectedIndex, Engine.Common.DatabaseEscapeCharTypes)

        'Now Save these settings to the application settings
        cas.SetSetting(True, "DatabaseUsesASInColumnAlias", cSchema.DatabaseUsesASInColumnAlias.ToString)
        cas.SetSetting(True, "DatabaseEscapeChar", New String(cSchema.DatabaseEscapeChar))
        cas.SetSetting(True, "DatabaseDateDelimiterChar", New String(cSchema.DatabaseDateDelimiterChar, 1))
        cas.SetSetting(True, "DatabaseTokenDelimiterCharLeft", New String(cSchema.DatabaseTokenDelimiterCharLeft, 1))
        cas.SetSetting(True, "DatabaseTokenDelimiterCharRight", New String(cSchema.DatabaseTokenDelimiterCharRight, 1))
        cas.SetSetting(True, "DatabasePatternMatchChars", New String(cSchema.DatabasePatternMatchChars))
        cas.SetSetting(True, "DatabaseEscapableChars", New String(cSchema.DatabaseEscapableChars))
        cas.SetSetting(True, "DatabaseDateFormat", cSchema.DatabaseDateFormat)
        cas.SetSetting(True, "DatabaseTimeFormat", cSchema.DatabaseTimeFormat)
        cas.SetSetting(True, "DatabaseBooleanTrueFormat", cSchema.DatabaseBooleanTrueFormat)
        cas.SetSetting(True, "DatabaseBooleanFalseFormat", cSchema.DatabaseBooleanFalseFormat)
        ' Enums are stored as their integer value in text. For example, a value of 1 is stored as
        ' "1".
        cas.SetSetting(True, "DatabaseTopLimitSpecification", Convert.ToString(Convert.ToInt32(cSchema.DatabaseTopLimitSpecification)))
        cas.SetSetting(False, "DatabaseRequiresJoinGrouping", cSchema.DatabaseRequiresJoinGrouping.ToString)
        cas.SetSetting(False, "DatabaseEscapeCharType", Convert.ToString(Convert.ToInt32(cSchema.DatabaseEscapeCharType)))
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' The expanded state lives only in btn_More.Tag. A tag that was never set reads as False, the
    ''' collapsed state.
    ''' </summary>
    Private Property FormModeMore() As Boolean
        Get
            If Not btn_More.Tag Is Nothing AndAlso CType(btn_More.Tag, Boolean) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ' The expanded height shows the property panel. The collapsed height of 198 hides
                ' it behind the lower edge of the form.
                Me.Height = 500
                btn_More.Tag = True
                btn_More.Text = "Less <<<"
            Else
                Me.Height = 198
                btn_More.Tag = False
                btn_More.Text = "More >>>"
            End If
        End Set
    End Property

    Public Enum DBMSModes
        FileDatabase
        ConnectionString
    End Enum

    ''' <summary>
    ''' Setting the mode shows exactly one of the two input panels and records the mode that Closing
    ''' uses to decide what to store.
    ''' </summary>
    Public Property DBMSMode() As DBMSModes
        Get
            Return _DBMSMode
        End Get
        Set(ByVal Value As DBMSModes)
            _DBMSMode = Value
            Select Case Value
                Case DBMSModes.ConnectionString
                    pnl_DBFile.Visible = False
                    pnl_ConnectionString.Visible = True

                Case DBMSModes.FileDatabase
                    pnl_DBFile.Visible = True
                    pnl_ConnectionString.Visible = False

            End Select
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the form loads. Load, Closing and SaveDatabasePropertiesFromUI all
    ''' call it without checking for Nothing.
    ''' </summary>
    Public Property cas() As cAppSettings
        Get
            Return _cas
        End Get
        Set(ByVal Value As cAppSettings)
            _cas = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Writes the snapshot taken in Load back into cSchema, engine type included. It relies on Load
    ''' having filled the cache, so calling it before Load would write empty values. The
    ''' string-cached characters are converted back with CChar and ToCharArray.
    ''' </summary>
    Private Sub RestoreDatabasePropertiesFromCache()
        cSchema.DatabaseEngineType = __initialDatabaseType
        cSchema.DatabaseUsesASInColumnAlias = __databaseUsesASInColumnAlias
        cSchema.DatabaseEscapeChar = __DatabaseEscapeChar
        cSchema.DatabaseDateDelimiterChar = __DatabaseDateDelimiterChar
        cSchema.DatabaseTokenDelimiterCharLeft = CChar(__DatabaseTokenDelimiterCharLeft)
        cSchema.DatabaseTokenDelimiterCharRight = CChar(__DatabaseTokenDelimiterCharRight)
        cSchema.DatabasePatternMatchChars = __DatabasePatternMatchChars.ToCharArray
        cSchema.DatabaseEscapableChars = __DatabaseEscapableChars.ToCharArray
        cSchema.DatabaseDateFormat = __DatabaseDateFormat
        cSchema.DatabaseTimeFormat = __DatabaseTimeFormat
        cSchema.DatabaseBooleanTrueFormat = __DatabaseBooleanTrueFormat
        cSchema.DatabaseBooleanFalseFormat = __DatabaseBooleanFalseFormat
        ' Casts the cached integer back to the enum, reversing the Convert.ToInt32 applied in
        ' Load.
        cSchema.DatabaseTopLimitSpecification = CType(__DatabaseTopLimitSpecification, Engine.Common.TopLimitSpecificationTypes)
        cSchema.DatabaseRequiresJoinGrouping = __DatabaseRequiresJoinGrouping
        cSchema.DatabaseEscapeCharType = __DatabaseEscapeCharType

    End Sub

#End Region


End Class
