' Hosts one schema design in a window: the SchemaPanel control does the editing, and the menu
' handlers route each command either to that panel or to the cSchema it holds. Assigning the
' Schema property links the schema to the panel and the field view, refreshes the caption and
' enables Save only when the schema already has a file name. That assignment must happen before
' the form loads, because Load reads the schema's save state and host support. The asterisk in the
' caption starts from NeedsSaving at load and then follows the schema's SchemaNeedsSavingChanged
' event, while window bounds and the property window width persist through UISettings.
Imports Dalteno.SQLDesigner.Engine

Public Class fSchema

  ''' <summary>
  ''' Declared WithEvents so CatchSchemaSaveEvent receives this schema's notifications; assigning a
  ''' new instance through Schema moves the subscription to it.
  ''' </summary>
  Private WithEvents _schema As Engine.Schema.cSchema

  ''' <summary>
  ''' Set once in the constructor to the form's own panel; the save and settings handlers reach the
  ''' schema through it.
  ''' </summary>
  Private _SchemaGUI As Engine.Common.ISQLDesignerGUI
  ''' <summary>
  ''' Cached copy of the schema's unsaved-changes state, read by UpdateCaption to decide whether to
  ''' append the asterisk.
  ''' </summary>
  Private _schemaNeedsSave As Boolean

#Region "Construction / Destruction"
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()
    _SchemaGUI = SchemaPanel
    ' Starts the menu check in step with the panel's current setting, since the click handler only
    ' toggles the check and copies it across.
    mi_DisplayFriendlyNames.Checked = SchemaPanel.UseFriendlyNamesInPanel
  End Sub
#End Region

#Region "GUI Handlers"

#Region "GUI Handler Functions"

  Private Sub mi_Schema_EditCT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_EditCT.Click
    ' This handler and the next differ only in the pair of flags passed to the same panel method.
    Me.SchemaPanel.EditComparisonTypes(True, False)
  End Sub

  Private Sub mi_Global_CT_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Global_CT_Edit.Click
    Me.SchemaPanel.EditComparisonTypes(False, True)
  End Sub

  Private Sub mi_Global_SettingsSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Global_SettingsSave.Click
    ' Save the global settings for this application:
    If Not Me.SchemaGUI Is Nothing Then
      If Not Me.SchemaGUI.Schema Is Nothing Then
        Try
          ' A failure is reported to the user and not rethrown, so the form stays open.
          Me.SchemaGUI.Schema.SaveGlobalSettings()
        Catch ex As Exception
          MsgBox("Error saving global settings information." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try
      End If
    End If

  End Sub

  Private Sub mi_Schema_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_File_Save.Click
    ' Save Schema:

    If Not Me.SchemaGUI Is Nothing Then
      If Not Me.SchemaGUI.Schema Is Nothing Then
        ' A schema never written to disk has no file name, so Save does nothing for it; the Schema
        ' setter also disables this item then, leaving Save As to assign one.
        If Len(Me.SchemaGUI.Schema.SchemaFileName) > 0 Then
          Try
            Me.SchemaGUI.Schema.SchemaToXMLFile(Me._schema.SchemaFileName, String.Empty)
          Catch ex As Exception
            MsgBox("Error saving Schema." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
          End Try
        End If
      End If
    End If


  End Sub


  Private Sub mi_Schema_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_File_SaveAs.Click
    ' Save Schema As:


    If Not Me.SchemaGUI Is Nothing Then
      If Not Me.SchemaGUI.Schema Is Nothing Then


        Dim openFile As SaveFileDialog
        Dim strInitialGUID As String
        Dim dr As DialogResult

        Dim uid As System.Guid

        ' Kept so that cancelling the file dialog can put the original identifier back.
        strInitialGUID = Me.SchemaGUI.Schema.SchemaGUID

        ' Prompt if they want to make a new GUID
        dr = MessageBox.Show("Do you want to generate a new GUID Identifier for the New Schema ? (If so, the newly saved schema will only support new queries associated with it)", "New Identifier for New Schema", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
        ' Cancel leaves before anything changes; Yes replaces the GUID before the dialog so the
        ' new file is written with it; No keeps the GUID and only warns.
        Select Case dr

          Case Windows.Forms.DialogResult.Cancel
            ' Do nothing
            Exit Sub

          Case Windows.Forms.DialogResult.Yes
            uid = System.Guid.NewGuid()
            Me.SchemaGUI.Schema.SchemaGUID = uid.ToString()

          Case Windows.Forms.DialogResult.No
            MessageBox.Show("Consider saving this schema in a different location from the original to avoid confusion with multiple files containing the same Schema GUID Identifier in the same location.", "Save As Warning", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Select

        openFile = Nothing
        Try

          openFile = New SaveFileDialog
          openFile.Title = "Select location to save Schema File:"
          openFile.Filter = "Schema Files|*.xds|All Files|*.*"
          openFile.FilterIndex = 1
          openFile.DefaultExt = "xds"
          openFile.RestoreDirectory = True
          If openFile.ShowDialog = DialogResult.OK Then
            ' The file name is recorded only after the write returns, so a failed write leaves the
            ' earlier name in place.
            Me.SchemaGUI.Schema.SchemaToXMLFile(openFile.FileName, String.Empty)
            Me.SchemaGUI.Schema.SchemaFileName = openFile.FileName
          Else
            ' Dialog cancelled after answering Yes: undo the GUID change so the open schema keeps
            ' its identity.
            Me.SchemaGUI.Schema.SchemaGUID = strInitialGUID
          End If
        Catch ex As Exception
          MsgBox("Error saving Schema." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        Finally
          ' Disposed in Finally so the dialog is released on success, cancel and error alike.
          If Not openFile Is Nothing Then openFile.Dispose()

        End Try


      End If
    End If

  End Sub

  Private Sub mi_Schema_Properties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_Properties.Click
    ' Edit schema properties:
    Me.SchemaPanel.EditSchemaProperties()
    UpdateCaption()
  End Sub

  Private Sub mi_DisplayFriendlyNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_DisplayFriendlyNames.Click

    Me.mi_DisplayFriendlyNames.Checked = Not Me.mi_DisplayFriendlyNames.Checked
    If Not Me.SchemaPanel Is Nothing Then
      Me.SchemaPanel.UseFriendlyNamesInPanel = Me.mi_DisplayFriendlyNames.Checked
    End If


  End Sub


  Private Sub mi_File_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_File_Close.Click
    ' Close Schema:
    Me.Close()
  End Sub

  Private Sub mi_Schema_NewDBObjectsDirect_Click(sender As Object, e As EventArgs) Handles mi_Schema_NewDBObjectsDirect.Click

    Me.SchemaPanel.AddNewDatabaseObjects()

  End Sub

  Private Sub mi_Schema_NewDBObjectsImportXML_Click(sender As Object, e As EventArgs) Handles mi_Schema_NewDBObjectsImportXML.Click


    Dim ofd As OpenFileDialog

    ofd = New OpenFileDialog
    ofd.Title = "Select Dataset Schema File"
    ofd.Filter = "DataSet Schema (*.xsd)|*.xsd|All Files (*.*)|*.*"
    If ofd.ShowDialog() = DialogResult.OK Then
      ' Read and use the dataset to load tables:

      Dim ds As DataSet
      Dim stmXML As IO.Stream = Nothing


      ' A fresh DataSet starts with no tables, so if the file cannot be opened the import loop
      ' below runs zero times.
      ds = New DataSet

      Try

        If ofd.CheckFileExists Then
          stmXML = ofd.OpenFile
          ds.ReadXmlSchema(stmXML)
        Else
          MessageBox.Show("The specified file does not exist.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End If

      Catch ex As Exception
        ' A null stream means the failure came while opening the file; otherwise the file opened
        ' but could not be read as a dataset schema.
        If stmXML Is Nothing Then
          MessageBox.Show(ex.Message, "Unable to open file", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Else
          MessageBox.Show("The file does not appear to be a valid dataset xml schema", "Invalid file format", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End If
      Finally
        If Not ofd Is Nothing Then ofd.Dispose()
        ' The stream is closed here, before the import, because only the parsed tables are needed
        ' from now on.
        If Not stmXML Is Nothing Then stmXML.Close()
      End Try


      Try
        ' Import the tables to the schema:
        Dim inx As Integer

        ' Tables are imported in order; the first failure stops the loop, and the tables already
        ' imported stay in the schema.
        For inx = 0 To ds.Tables.Count - 1
          Me._schema.ImportTable(ds.Tables(inx))
        Next inx

      Catch ex As Exception
        MessageBox.Show("Unable to add all tables to the schema, the error was." _
                        & Environment.NewLine() & ex.Message)
      Finally
        If Not ds Is Nothing Then ds.Dispose()
      End Try

    Else
      ' The cancel path disposes the dialog here, because the Finally above only runs when a file
      ' was chosen.
      ofd.Dispose()
    End If


  End Sub

  Private Sub mi_Schema_NewDBObjectsSQLDesigner_Click(sender As Object, e As EventArgs) Handles mi_Schema_NewDBObjectsSQLDesigner.Click


    Dim fsr As fSelectSQLDesignerQuery = Nothing

    Try
      fsr = New fSelectSQLDesignerQuery
      ' Cleared so that a dialog closed with OK but no selection yields an empty id, which the
      ' check below skips.
      fsr.QueryGUID = String.Empty

      If fsr.ShowDialog(Me) = DialogResult.OK Then
        Dim sQID As String
        sQID = fsr.QueryGUID
        If Not sQID Is Nothing AndAlso sQID.Length > 0 Then

          ' Get then 'run' the query to use to import to schema:
          Try

            Dim sqlresult As Engine.Common.SchemaQueryExecutionEventInfo
            Dim sSQL As String
            Dim newTable As Engine.Schema.cTable
            ' The query's SQL is fetched by its id and then executed; a Cancel flag on the result
            ' or a missing table leaves the schema unchanged.
            sSQL = Me._schema.ObtainQuerySQL(sQID, True)

            sqlresult = Me._schema.ObtainSQLResult(sSQL)

            If sqlresult.Cancel = False Then
              If sqlresult.TableResult IsNot Nothing Then
                newTable = Me._schema.ImportTable(sqlresult.TableResult)
                ' Set the table type to 'from sub query' as we are specifying the sub-query:
                newTable.TableType = Engine.Common.tableTypes.SQLDesignerQuery
                ' Stores the query id rather than SQL text as the table source, together with the
                ' type set just above.
                newTable.TableSourceSQL = sQID
              End If
            End If

          Catch ex As Exception
            Windows.Forms.MessageBox.Show("Could not execute the SQL Designer Query Definition to populate the Schema Design." _
                                         & vbNewLine & ex.Message, "Error Executing SQL Designer Query", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
          End Try

        End If

      End If

    Finally
      If fsr IsNot Nothing Then
        ' Closed and disposed in Finally so the dialog is released even when the query fails.
        fsr.Close()
        fsr.Dispose()
      End If
    End Try

  End Sub

  Private Sub mi_Schema_ConnString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_ConnString.Click

    ' Edit the connection string to be used to import any subsequent new tables to the schema panel.
    Me.SchemaPanel.PromptForConnectionString(True)

  End Sub

  Private Sub mi_Global_ValueFunctionEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Global_ValueFunctionEdit.Click
    ' Edit the global listing of Value Function Types:
    Me.SchemaPanel.EditValueFunctions()
  End Sub

  Private Sub mi_ClearSchema_Click(sender As Object, e As EventArgs) Handles mi_ClearSchema.Click

    If MessageBox.Show("Clear all objects from this design ?", "Clear Schema Design", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
      Me.SchemaPanel.ClearSchemaObjects()
    End If
  End Sub

  Private Sub mi_RegexRules_Click(sender As Object, e As EventArgs) Handles mi_RegexRules.Click

    ' Any failed condition, including having no schema loaded, ends in the permission message.
    If Not Me.SchemaGUI Is Nothing AndAlso Not Me.SchemaGUI.Schema Is Nothing AndAlso Engine.Schema.cSchema.GlobalSettingsChangesAllowed Then
      Dim fre As fRegexEditor
      fre = New fRegexEditor(Me.Schema)
      fre.ShowDialog(Me)
      fre.Dispose()
      fre = Nothing
    Else
      MessageBox.Show("Sorry, you do not have permissions to edit global settings.", "Insufficient Permission", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End If

  End Sub

  Private Sub mi_Schema_NewDBObjectsFromHost_Click(sender As Object, e As EventArgs) Handles mi_Schema_NewDBObjectsFromHost.Click
    ' This menu item is shown only when the schema reports host support, which Load decides.
    Me._schema.RaiseSchemaAddDBObjects()

  End Sub

#End Region


  Private Sub fSchema_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.Bounds = Me.SavedFormGeom
    ' Prefixing "0" makes a missing setting parse as 0 and leaves a stored "250" as "0250", which
    ' is 250; a non-numeric value would throw here.
    Dim i As Integer = CInt("0" & UISettings.GetSetting("PropertyWindowWidth"))
    ' A zero width, including the missing-setting case, keeps the designer's width.
    If i > 0 Then Me.PropertyWindow.Width = i
    ' Reads the schema directly, so Schema must be assigned before the form is shown.
    Me._schemaNeedsSave = Me._schema.NeedsSaving
    ' Control the visibility of this if the host application does not allow it:
    Me.mi_Schema_NewDBObjectsFromHost.Visible = Me._schema.IsAddDBObjectFromHostSupported

  End Sub

  Private Sub fSchema_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    ' Only a modal session shuts the panel's UI down here. A modeless form is disposed once
    ' closed, and Dispose also calls CloseUI.
    If Me.Modal Then
      Me.SchemaPanel.CloseUI()
    End If
    ' Stored on every close so the next form opens at the same place and size through Load.
    Me.SavedFormGeom = Me.Bounds
  End Sub

  Private Sub fSchema_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    Me.UpdateCaption()
  End Sub

  Private Sub fSchemaMerge_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
    ' The panel is redrawn on every paint of the form.
    Me.SchemaPanel.Redraw()
  End Sub

#End Region

  ''' <summary>
  ''' For a schema named Sales with unsaved changes the caption becomes "SQLDesigner - Schema
  ''' (Sales*)"; with no schema it has no name part.
  ''' </summary>
  Private Sub UpdateCaption()
    Dim sDirty As String
    sDirty = String.Empty
    If Me._schemaNeedsSave Then sDirty = "*"
    If Me._schema Is Nothing Then
      Me.Text = "SQLDesigner - Schema"
    Else
      Me.Text = "SQLDesigner - Schema (" & Me._schema.SchemaName & sDirty & ")"
    End If

  End Sub
  Private Sub CatchSchemaSaveEvent(ByVal sender As Engine.Schema.cSchema, ByVal NeedsSaving As Boolean) Handles _schema.SchemaNeedsSavingChanged

    ' Ignores notifications from any schema other than the one currently held.
    If Me._schema Is sender Then
      Me._schemaNeedsSave = NeedsSaving
      Me.UpdateCaption()
    End If

  End Sub


#Region "GUI Properties"

  ''' <summary>
  ''' Stored as "left,top,right,bottom"; for example "50,50,750,550" gives a 700 by 500 window at
  ''' 50,50, which equals the default used when nothing is stored.
  ''' </summary>
  Private Property SavedFormGeom() As Rectangle
    Get
      Dim strGeom As String
      Dim rGeom As Rectangle

      strGeom = UISettings.GetSetting("fSchemaGeom")
      If Len(strGeom) > 0 Then
        Dim astrGeom() As String
        astrGeom = Split(strGeom, ",")
        rGeom = Rectangle.FromLTRB(CInt(astrGeom(0)), CInt(astrGeom(1)), CInt(astrGeom(2)), CInt(astrGeom(3)))
      Else
        rGeom = New Rectangle(50, 50, 700, 500)
      End If

      Return rGeom
    End Get
    Set(ByVal Value As Rectangle)
      ' The getter reads the setting again here, so unchanged bounds cause no write.
      If Not SavedFormGeom.Equals(Value) Then
        Dim astrGeom(3) As String
        ' The integer edges are converted to strings by assignment, then joined with commas in the
        ' same order the getter splits them.
        astrGeom(0) = Value.Left
        astrGeom(1) = Value.Top
        astrGeom(2) = Value.Right
        astrGeom(3) = Value.Bottom
        UISettings.SetSetting("fSchemaGeom", Join(astrGeom, ","))
      End If
    End Set
  End Property

#End Region

#Region "Public Properties"
  Public ReadOnly Property SchemaGUI() As Engine.Common.ISQLDesignerGUI
    Get
      Return Me._SchemaGUI
    End Get
  End Property
  Public Property Schema() As Engine.Schema.cSchema
    Get
      Return Me._schema
    End Get
    Set(ByVal Value As Engine.Schema.cSchema)
      Me._schema = Value
      ' The panel is linked only to a real schema, while the field view is given the value even
      ' when it is Nothing.
      If Value IsNot Nothing Then Me._schema.GUI = Me.SchemaPanel

      Me.FieldView.Schema = Value
      Me.UpdateCaption()
      ' A schema without a file name can only be written through Save As.
      Me.mi_File_Save.Enabled = Not Value Is Nothing AndAlso Len(Value.SchemaFileName) > 0
    End Set
  End Property
#End Region

  Private Sub SchemaPanel_ActiveObjectChanged(sender As Object, e As System.EventArgs) Handles SchemaPanel.ActiveObjectChanged
    ' A selected table control gives its table, a selected field gives its owning table, and
    ' anything else clears the selection used by Copy Table.
    If TypeOf Me.SchemaPanel.ActiveObject Is uTable Then
      Me._activeTable = CType(Me.SchemaPanel.ActiveObject, uTable).Table
    ElseIf TypeOf Me.SchemaPanel.ActiveObject Is Engine.Schema.cField Then
      Me._activeTable = CType(Me.SchemaPanel.ActiveObject, Engine.Schema.cField).Table
    Else
      Me._activeTable = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Table of the panel's current selection, or Nothing; it decides whether Copy Table is enabled.
  ''' </summary>
  Dim _activeTable As Engine.Schema.cTable

  Private Sub mi_Schema_Popup(sender As Object, e As EventArgs) Handles mi_Schema.Popup
    ' Enabled state is worked out each time the menu opens, so it reflects the current selection
    ' and clipboard.
    Me.mi_SchemaCopyTable.Enabled = (Not _activeTable Is Nothing)
    Me.mi_SchemaPasteTable.Enabled = Me.SchemaPanel.IsTableInClipboard()
  End Sub

  Private Sub mi_SchemaCopyTable_Click(sender As Object, e As EventArgs) Handles mi_SchemaCopyTable.Click
    Me.SchemaPanel.CopyTable(_activeTable)
  End Sub

  Private Sub mi_SchemaPasteTable_Click(sender As Object, e As EventArgs) Handles mi_SchemaPasteTable.Click
    Me.SchemaPanel.PasteTable()
  End Sub
End Class
