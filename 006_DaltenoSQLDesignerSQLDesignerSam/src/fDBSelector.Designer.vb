Partial Public Class fDBSelector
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
    Friend WithEvents grp As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_DBFile_Name As System.Windows.Forms.Label
    Friend WithEvents txt_DBFile_Name As System.Windows.Forms.TextBox
    Friend WithEvents btn_DBFile_Name As System.Windows.Forms.Button
    Friend WithEvents ofd_DBFile_Name As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnl_DBFile As System.Windows.Forms.Panel
    Friend WithEvents pnl_ConnectionString As System.Windows.Forms.Panel
    Friend WithEvents txt_DBCS_ConnString As System.Windows.Forms.TextBox
    Friend WithEvents llbl_DBCS_Title As System.Windows.Forms.LinkLabel
    Friend WithEvents cbo_DBMSType As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_DBMSType As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents DatabaseEscapeChar As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseDateDelimiterChar As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseTokenDelimiterCharLeft As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseTokenDelimiterCharRight As System.Windows.Forms.TextBox
    Friend WithEvents DatabasePatternMatchChars As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseEscapableChars As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseDateFormat As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseTimeFormat As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseBooleanTrueFormat As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseBooleanFalseFormat As System.Windows.Forms.TextBox
    Friend WithEvents DatabaseRequiresJoinGrouping As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DatabaseTopLimitSpecification As System.Windows.Forms.ComboBox
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents fbd_DBConnString As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btn_DBConnStrDataDir As System.Windows.Forms.Button
    Friend WithEvents txt_DBConnStrDataDir As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DBConnStrDataDir As System.Windows.Forms.Label
    Friend WithEvents btn_More As System.Windows.Forms.Button
    Friend WithEvents pnl_Properties As System.Windows.Forms.Panel
    Friend WithEvents btn_BuildConnStr As System.Windows.Forms.Button
    Friend WithEvents lbl_EscapeChars As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DatabaseEscapeCharType As System.Windows.Forms.ComboBox
    Friend WithEvents lblBuild As System.Windows.Forms.Label
    Friend WithEvents DatabaseUsesASInColumnAlias As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grp = New System.Windows.Forms.GroupBox()
        Me.pnl_ConnectionString = New System.Windows.Forms.Panel()
        Me.lblBuild = New System.Windows.Forms.Label()
        Me.btn_DBConnStrDataDir = New System.Windows.Forms.Button()
        Me.txt_DBConnStrDataDir = New System.Windows.Forms.TextBox()
        Me.lbl_DBConnStrDataDir = New System.Windows.Forms.Label()
        Me.llbl_DBCS_Title = New System.Windows.Forms.LinkLabel()
        Me.txt_DBCS_ConnString = New System.Windows.Forms.TextBox()
        Me.btn_BuildConnStr = New System.Windows.Forms.Button()
        Me.pnl_Properties = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.DatabaseBooleanFalseFormat = New System.Windows.Forms.TextBox()
        Me.DatabaseTokenDelimiterCharLeft = New System.Windows.Forms.TextBox()
        Me.DatabaseTopLimitSpecification = New System.Windows.Forms.ComboBox()
        Me.DatabaseRequiresJoinGrouping = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DatabaseBooleanTrueFormat = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DatabaseTimeFormat = New System.Windows.Forms.TextBox()
        Me.DatabaseDateDelimiterChar = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DatabaseDateFormat = New System.Windows.Forms.TextBox()
        Me.DatabaseEscapeChar = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DatabaseEscapableChars = New System.Windows.Forms.TextBox()
        Me.lbl_EscapeChars = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DatabasePatternMatchChars = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DatabaseTokenDelimiterCharRight = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DatabaseEscapeCharType = New System.Windows.Forms.ComboBox()
        Me.DatabaseUsesASInColumnAlias = New System.Windows.Forms.CheckBox()
        Me.pnl_DBFile = New System.Windows.Forms.Panel()
        Me.btn_DBFile_Name = New System.Windows.Forms.Button()
        Me.txt_DBFile_Name = New System.Windows.Forms.TextBox()
        Me.lbl_DBFile_Name = New System.Windows.Forms.Label()
        Me.lbl_DBMSType = New System.Windows.Forms.Label()
        Me.cbo_DBMSType = New System.Windows.Forms.ComboBox()
        Me.ofd_DBFile_Name = New System.Windows.Forms.OpenFileDialog()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.fbd_DBConnString = New System.Windows.Forms.FolderBrowserDialog()
        Me.btn_More = New System.Windows.Forms.Button()
        Me.grp.SuspendLayout()
        Me.pnl_ConnectionString.SuspendLayout()
        Me.pnl_Properties.SuspendLayout()
        Me.pnl_DBFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp
        '
        Me.grp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.grp.Controls.Add(Me.pnl_ConnectionString)
        Me.grp.Controls.Add(Me.pnl_Properties)
        Me.grp.Controls.Add(Me.pnl_DBFile)
        Me.grp.Controls.Add(Me.lbl_DBMSType)
        Me.grp.Controls.Add(Me.cbo_DBMSType)
        Me.grp.Location = New System.Drawing.Point(4, 2)
        Me.grp.Name = "grp"
        Me.grp.Size = New System.Drawing.Size(432, 430)
        Me.grp.TabIndex = 0
        Me.grp.TabStop = False
        '
        'pnl_ConnectionString
        '
        Me.pnl_ConnectionString.Controls.Add(Me.lblBuild)
        Me.pnl_ConnectionString.Controls.Add(Me.btn_DBConnStrDataDir)
        Me.pnl_ConnectionString.Controls.Add(Me.txt_DBConnStrDataDir)
        Me.pnl_ConnectionString.Controls.Add(Me.lbl_DBConnStrDataDir)
        Me.pnl_ConnectionString.Controls.Add(Me.llbl_DBCS_Title)
        Me.pnl_ConnectionString.Controls.Add(Me.txt_DBCS_ConnString)
        Me.pnl_ConnectionString.Controls.Add(Me.btn_BuildConnStr)
        Me.pnl_ConnectionString.Location = New System.Drawing.Point(4, 8)
        Me.pnl_ConnectionString.Name = "pnl_ConnectionString"
        Me.pnl_ConnectionString.Size = New System.Drawing.Size(424, 88)
        Me.pnl_ConnectionString.TabIndex = 0
        '
        'lblBuild
        '
        Me.lblBuild.Location = New System.Drawing.Point(388, 16)
        Me.lblBuild.Name = "lblBuild"
        Me.lblBuild.Size = New System.Drawing.Size(32, 16)
        Me.lblBuild.TabIndex = 6
        Me.lblBuild.Text = "Build"
        Me.lblBuild.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btn_DBConnStrDataDir
        '
        Me.btn_DBConnStrDataDir.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_DBConnStrDataDir.Location = New System.Drawing.Point(392, 68)
        Me.btn_DBConnStrDataDir.Name = "btn_DBConnStrDataDir"
        Me.btn_DBConnStrDataDir.Size = New System.Drawing.Size(30, 20)
        Me.btn_DBConnStrDataDir.TabIndex = 3
        Me.btn_DBConnStrDataDir.Text = "..."
        Me.btn_DBConnStrDataDir.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txt_DBConnStrDataDir
        '
        Me.txt_DBConnStrDataDir.Location = New System.Drawing.Point(88, 64)
        Me.txt_DBConnStrDataDir.Name = "txt_DBConnStrDataDir"
        Me.txt_DBConnStrDataDir.Size = New System.Drawing.Size(300, 20)
        Me.txt_DBConnStrDataDir.TabIndex = 2
        Me.txt_DBConnStrDataDir.Text = ""
        '
        'lbl_DBConnStrDataDir
        '
        Me.lbl_DBConnStrDataDir.Location = New System.Drawing.Point(4, 68)
        Me.lbl_DBConnStrDataDir.Name = "lbl_DBConnStrDataDir"
        Me.lbl_DBConnStrDataDir.Size = New System.Drawing.Size(80, 16)
        Me.lbl_DBConnStrDataDir.TabIndex = 5
        Me.lbl_DBConnStrDataDir.Text = "Data Directory"
        '
        'llbl_DBCS_Title
        '
        Me.llbl_DBCS_Title.Location = New System.Drawing.Point(4, 0)
        Me.llbl_DBCS_Title.Name = "llbl_DBCS_Title"
        Me.llbl_DBCS_Title.Size = New System.Drawing.Size(124, 16)
        Me.llbl_DBCS_Title.TabIndex = 4
        Me.llbl_DBCS_Title.TabStop = True
        Me.llbl_DBCS_Title.Text = "Connection String"
        '
        'txt_DBCS_ConnString
        '
        Me.txt_DBCS_ConnString.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_DBCS_ConnString.Location = New System.Drawing.Point(4, 16)
        Me.txt_DBCS_ConnString.Multiline = True
        Me.txt_DBCS_ConnString.Name = "txt_DBCS_ConnString"
        Me.txt_DBCS_ConnString.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_DBCS_ConnString.Size = New System.Drawing.Size(384, 44)
        Me.txt_DBCS_ConnString.TabIndex = 0
        Me.txt_DBCS_ConnString.Text = ""
        '
        'btn_BuildConnStr
        '
        Me.btn_BuildConnStr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_BuildConnStr.Location = New System.Drawing.Point(392, 40)
        Me.btn_BuildConnStr.Name = "btn_BuildConnStr"
        Me.btn_BuildConnStr.Size = New System.Drawing.Size(30, 20)
        Me.btn_BuildConnStr.TabIndex = 1
        Me.btn_BuildConnStr.Text = "..."
        Me.btn_BuildConnStr.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnl_Properties
        '
        Me.pnl_Properties.Controls.Add(Me.Label13)
        Me.pnl_Properties.Controls.Add(Me.DatabaseBooleanFalseFormat)
        Me.pnl_Properties.Controls.Add(Me.DatabaseTokenDelimiterCharLeft)
        Me.pnl_Properties.Controls.Add(Me.DatabaseTopLimitSpecification)
        Me.pnl_Properties.Controls.Add(Me.DatabaseRequiresJoinGrouping)
        Me.pnl_Properties.Controls.Add(Me.Label10)
        Me.pnl_Properties.Controls.Add(Me.DatabaseBooleanTrueFormat)
        Me.pnl_Properties.Controls.Add(Me.Label5)
        Me.pnl_Properties.Controls.Add(Me.Label11)
        Me.pnl_Properties.Controls.Add(Me.DatabaseTimeFormat)
        Me.pnl_Properties.Controls.Add(Me.DatabaseDateDelimiterChar)
        Me.pnl_Properties.Controls.Add(Me.Label12)
        Me.pnl_Properties.Controls.Add(Me.DatabaseDateFormat)
        Me.pnl_Properties.Controls.Add(Me.DatabaseEscapeChar)
        Me.pnl_Properties.Controls.Add(Me.Label7)
        Me.pnl_Properties.Controls.Add(Me.DatabaseEscapableChars)
        Me.pnl_Properties.Controls.Add(Me.lbl_EscapeChars)
        Me.pnl_Properties.Controls.Add(Me.Label8)
        Me.pnl_Properties.Controls.Add(Me.DatabasePatternMatchChars)
        Me.pnl_Properties.Controls.Add(Me.Label9)
        Me.pnl_Properties.Controls.Add(Me.DatabaseTokenDelimiterCharRight)
        Me.pnl_Properties.Controls.Add(Me.Label6)
        Me.pnl_Properties.Controls.Add(Me.Label2)
        Me.pnl_Properties.Controls.Add(Me.DatabaseEscapeCharType)
        Me.pnl_Properties.Controls.Add(Me.DatabaseUsesASInColumnAlias)
        Me.pnl_Properties.Location = New System.Drawing.Point(4, 128)
        Me.pnl_Properties.Name = "pnl_Properties"
        Me.pnl_Properties.Size = New System.Drawing.Size(424, 296)
        Me.pnl_Properties.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(4, 272)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(164, 16)
        Me.Label13.TabIndex = 27
        Me.Label13.Text = "Top/Limit Specification Type"
        '
        'DatabaseBooleanFalseFormat
        '
        Me.DatabaseBooleanFalseFormat.Location = New System.Drawing.Point(256, 220)
        Me.DatabaseBooleanFalseFormat.MaxLength = 10
        Me.DatabaseBooleanFalseFormat.Name = "DatabaseBooleanFalseFormat"
        Me.DatabaseBooleanFalseFormat.Size = New System.Drawing.Size(48, 20)
        Me.DatabaseBooleanFalseFormat.TabIndex = 11
        Me.DatabaseBooleanFalseFormat.Text = ""
        '
        'DatabaseTokenDelimiterCharLeft
        '
        Me.DatabaseTokenDelimiterCharLeft.Location = New System.Drawing.Point(168, 28)
        Me.DatabaseTokenDelimiterCharLeft.MaxLength = 1
        Me.DatabaseTokenDelimiterCharLeft.Name = "DatabaseTokenDelimiterCharLeft"
        Me.DatabaseTokenDelimiterCharLeft.Size = New System.Drawing.Size(20, 20)
        Me.DatabaseTokenDelimiterCharLeft.TabIndex = 1
        Me.DatabaseTokenDelimiterCharLeft.Text = ""
        '
        'DatabaseTopLimitSpecification
        '
        Me.DatabaseTopLimitSpecification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatabaseTopLimitSpecification.Location = New System.Drawing.Point(168, 264)
        Me.DatabaseTopLimitSpecification.Name = "DatabaseTopLimitSpecification"
        Me.DatabaseTopLimitSpecification.Size = New System.Drawing.Size(160, 21)
        Me.DatabaseTopLimitSpecification.TabIndex = 13
        '
        'DatabaseRequiresJoinGrouping
        '
        Me.DatabaseRequiresJoinGrouping.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DatabaseRequiresJoinGrouping.Location = New System.Drawing.Point(3, 244)
        Me.DatabaseRequiresJoinGrouping.Name = "DatabaseRequiresJoinGrouping"
        Me.DatabaseRequiresJoinGrouping.Size = New System.Drawing.Size(179, 16)
        Me.DatabaseRequiresJoinGrouping.TabIndex = 12
        Me.DatabaseRequiresJoinGrouping.Text = "SQL Requires Join Grouping"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(220, 220)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 16)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "False"
        '
        'DatabaseBooleanTrueFormat
        '
        Me.DatabaseBooleanTrueFormat.Location = New System.Drawing.Point(168, 220)
        Me.DatabaseBooleanTrueFormat.MaxLength = 10
        Me.DatabaseBooleanTrueFormat.Name = "DatabaseBooleanTrueFormat"
        Me.DatabaseBooleanTrueFormat.Size = New System.Drawing.Size(48, 20)
        Me.DatabaseBooleanTrueFormat.TabIndex = 10
        Me.DatabaseBooleanTrueFormat.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(164, 16)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "DBMS Object Delimiter Chars."
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(4, 224)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(164, 16)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "Boolean Representation - True"
        '
        'DatabaseTimeFormat
        '
        Me.DatabaseTimeFormat.Location = New System.Drawing.Point(168, 196)
        Me.DatabaseTimeFormat.MaxLength = 20
        Me.DatabaseTimeFormat.Name = "DatabaseTimeFormat"
        Me.DatabaseTimeFormat.Size = New System.Drawing.Size(92, 20)
        Me.DatabaseTimeFormat.TabIndex = 9
        Me.DatabaseTimeFormat.Text = ""
        '
        'DatabaseDateDelimiterChar
        '
        Me.DatabaseDateDelimiterChar.Location = New System.Drawing.Point(168, 100)
        Me.DatabaseDateDelimiterChar.MaxLength = 1
        Me.DatabaseDateDelimiterChar.Name = "DatabaseDateDelimiterChar"
        Me.DatabaseDateDelimiterChar.Size = New System.Drawing.Size(20, 20)
        Me.DatabaseDateDelimiterChar.TabIndex = 5
        Me.DatabaseDateDelimiterChar.Text = ""
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(4, 200)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(164, 16)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "Database Time Format"
        '
        'DatabaseDateFormat
        '
        Me.DatabaseDateFormat.Location = New System.Drawing.Point(168, 172)
        Me.DatabaseDateFormat.MaxLength = 20
        Me.DatabaseDateFormat.Name = "DatabaseDateFormat"
        Me.DatabaseDateFormat.Size = New System.Drawing.Size(92, 20)
        Me.DatabaseDateFormat.TabIndex = 8
        Me.DatabaseDateFormat.Text = ""
        '
        'DatabaseEscapeChar
        '
        Me.DatabaseEscapeChar.Location = New System.Drawing.Point(168, 52)
        Me.DatabaseEscapeChar.MaxLength = 2
        Me.DatabaseEscapeChar.Name = "DatabaseEscapeChar"
        Me.DatabaseEscapeChar.Size = New System.Drawing.Size(28, 20)
        Me.DatabaseEscapeChar.TabIndex = 3
        Me.DatabaseEscapeChar.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 176)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(164, 16)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Database Date Format"
        '
        'DatabaseEscapableChars
        '
        Me.DatabaseEscapableChars.Location = New System.Drawing.Point(168, 148)
        Me.DatabaseEscapableChars.MaxLength = 20
        Me.DatabaseEscapableChars.Name = "DatabaseEscapableChars"
        Me.DatabaseEscapableChars.Size = New System.Drawing.Size(92, 20)
        Me.DatabaseEscapableChars.TabIndex = 7
        Me.DatabaseEscapableChars.Text = ""
        '
        'lbl_EscapeChars
        '
        Me.lbl_EscapeChars.Location = New System.Drawing.Point(4, 56)
        Me.lbl_EscapeChars.Name = "lbl_EscapeChars"
        Me.lbl_EscapeChars.Size = New System.Drawing.Size(164, 16)
        Me.lbl_EscapeChars.TabIndex = 11
        Me.lbl_EscapeChars.Text = "Escape Character or Delimiters"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(4, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(164, 16)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "All Escapable Characters"
        '
        'DatabasePatternMatchChars
        '
        Me.DatabasePatternMatchChars.Location = New System.Drawing.Point(168, 124)
        Me.DatabasePatternMatchChars.MaxLength = 10
        Me.DatabasePatternMatchChars.Name = "DatabasePatternMatchChars"
        Me.DatabasePatternMatchChars.Size = New System.Drawing.Size(48, 20)
        Me.DatabasePatternMatchChars.TabIndex = 6
        Me.DatabasePatternMatchChars.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 128)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(164, 16)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Pattern Match Characters"
        '
        'DatabaseTokenDelimiterCharRight
        '
        Me.DatabaseTokenDelimiterCharRight.Location = New System.Drawing.Point(192, 28)
        Me.DatabaseTokenDelimiterCharRight.MaxLength = 1
        Me.DatabaseTokenDelimiterCharRight.Name = "DatabaseTokenDelimiterCharRight"
        Me.DatabaseTokenDelimiterCharRight.Size = New System.Drawing.Size(20, 20)
        Me.DatabaseTokenDelimiterCharRight.TabIndex = 2
        Me.DatabaseTokenDelimiterCharRight.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(164, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Date Delimiter Character"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(164, 16)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Escape Character Modality"
        '
        'DatabaseEscapeCharType
        '
        Me.DatabaseEscapeCharType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatabaseEscapeCharType.Location = New System.Drawing.Point(168, 76)
        Me.DatabaseEscapeCharType.Name = "DatabaseEscapeCharType"
        Me.DatabaseEscapeCharType.Size = New System.Drawing.Size(160, 21)
        Me.DatabaseEscapeCharType.TabIndex = 4
        '
        'DatabaseUsesASInColumnAlias
        '
        Me.DatabaseUsesASInColumnAlias.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DatabaseUsesASInColumnAlias.Location = New System.Drawing.Point(4, 8)
        Me.DatabaseUsesASInColumnAlias.Name = "DatabaseUsesASInColumnAlias"
        Me.DatabaseUsesASInColumnAlias.Size = New System.Drawing.Size(179, 16)
        Me.DatabaseUsesASInColumnAlias.TabIndex = 0
        Me.DatabaseUsesASInColumnAlias.Text = "Use 'AS' in Column Alias"
        '
        'pnl_DBFile
        '
        Me.pnl_DBFile.Controls.Add(Me.btn_DBFile_Name)
        Me.pnl_DBFile.Controls.Add(Me.txt_DBFile_Name)
        Me.pnl_DBFile.Controls.Add(Me.lbl_DBFile_Name)
        Me.pnl_DBFile.Location = New System.Drawing.Point(4, 20)
        Me.pnl_DBFile.Name = "pnl_DBFile"
        Me.pnl_DBFile.Size = New System.Drawing.Size(424, 68)
        Me.pnl_DBFile.TabIndex = 0
        '
        'btn_DBFile_Name
        '
        Me.btn_DBFile_Name.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_DBFile_Name.Location = New System.Drawing.Point(396, 28)
        Me.btn_DBFile_Name.Name = "btn_DBFile_Name"
        Me.btn_DBFile_Name.Size = New System.Drawing.Size(24, 20)
        Me.btn_DBFile_Name.TabIndex = 1
        Me.btn_DBFile_Name.Text = "..."
        Me.btn_DBFile_Name.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txt_DBFile_Name
        '
        Me.txt_DBFile_Name.Location = New System.Drawing.Point(4, 28)
        Me.txt_DBFile_Name.Name = "txt_DBFile_Name"
        Me.txt_DBFile_Name.Size = New System.Drawing.Size(388, 20)
        Me.txt_DBFile_Name.TabIndex = 0
        Me.txt_DBFile_Name.Text = ""
        '
        'lbl_DBFile_Name
        '
        Me.lbl_DBFile_Name.Location = New System.Drawing.Point(4, 8)
        Me.lbl_DBFile_Name.Name = "lbl_DBFile_Name"
        Me.lbl_DBFile_Name.Size = New System.Drawing.Size(256, 16)
        Me.lbl_DBFile_Name.TabIndex = 0
        Me.lbl_DBFile_Name.Text = "Database Path && File Name"
        '
        'lbl_DBMSType
        '
        Me.lbl_DBMSType.Location = New System.Drawing.Point(8, 104)
        Me.lbl_DBMSType.Name = "lbl_DBMSType"
        Me.lbl_DBMSType.Size = New System.Drawing.Size(164, 16)
        Me.lbl_DBMSType.TabIndex = 6
        Me.lbl_DBMSType.Text = "Select DBMS Engine Type"
        '
        'cbo_DBMSType
        '
        Me.cbo_DBMSType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_DBMSType.Location = New System.Drawing.Point(172, 100)
        Me.cbo_DBMSType.Name = "cbo_DBMSType"
        Me.cbo_DBMSType.Size = New System.Drawing.Size(164, 21)
        Me.cbo_DBMSType.TabIndex = 0
        '
        'ofd_DBFile_Name
        '
        Me.ofd_DBFile_Name.DefaultExt = "mdb"
        Me.ofd_DBFile_Name.Filter = "MS Access|*.mdb|All Files|*.*"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(344, 440)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(88, 23)
        Me.btn_Cancel.TabIndex = 3
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.Location = New System.Drawing.Point(248, 440)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(88, 23)
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "OK"
        '
        'btn_More
        '
        Me.btn_More.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_More.Location = New System.Drawing.Point(8, 442)
        Me.btn_More.Name = "btn_More"
        Me.btn_More.Size = New System.Drawing.Size(88, 23)
        Me.btn_More.TabIndex = 1
        Me.btn_More.Text = "More >>>"
        '
        'fDBSelector
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(438, 468)
        Me.Controls.Add(Me.grp)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_More)
        Me.DockPadding.Bottom = 5
        Me.DockPadding.Left = 5
        Me.DockPadding.Right = 5
        Me.DockPadding.Top = 2
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fDBSelector"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database Selector"
        Me.grp.ResumeLayout(False)
        Me.pnl_ConnectionString.ResumeLayout(False)
        Me.pnl_Properties.ResumeLayout(False)
        Me.pnl_DBFile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
