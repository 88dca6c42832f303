' Presents a schema design window that hosts a schema panel, a field view and a property window,
' and routes each menu command either to the panel or to the current schema object. Callers assign
' the Schema property before the form is shown, because the Load handler reads that schema's save
' state and host-import support without checking for Nothing. The form tracks unsaved changes
' through the schema's SchemaNeedsSavingChanged event and shows them as an asterisk in the
' caption. Window bounds and the property window width are restored on load and stored on close
' through UISettings.
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.WinUI

Public Class fSchemaExample
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the schema panel through its interface. It is assigned once in the constructor and
    ''' read by the menu handlers, which reach the current schema through it.
    ''' </summary>
    Private _SchemaGUI As ISQLDesignerGUI
    ''' <summary>
    ''' Mirrors the schema's NeedsSaving flag. Load seeds it and CatchSchemaSaveEvent updates it,
    ''' and UpdateCaption reads it to decide whether to add "*".
    ''' </summary>
    Private _schemaNeedsSave As Boolean

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' SchemaPanel exists only after InitializeComponent has run, so this assignment has to
        ' come after that call.
        _SchemaGUI = Me.SchemaPanel

        ' Starts the menu check in step with the panel, because the click handler toggles the
        ' check and then copies it back to the panel.
        mi_DisplayFriendlyNames.Checked = Me.SchemaPanel.UseFriendlyNamesInPanel

    End Sub

#End Region

#Region " Schema Interface "

    Public ReadOnly Property SchemaGUI() As ISQLDesignerGUI
        Get
            Return _SchemaGUI
        End Get
    End Property

    Public Property Schema() As cSchema
        Get
            Return _schema
        End Get
        Set(ByVal value As cSchema)
            ' Assigning the WithEvents field moves the SchemaNeedsSavingChanged handler from the
            ' old schema to the new one.
            Me._schema = value
            Me._schema.GUI = Me.SchemaPanel
            Me.FieldView.Schema = value
            Me.UpdateCaption()

            ' Save is enabled only when the schema already has a file name. For example, a schema
            ' with an empty SchemaFileName leaves Save disabled, so it can only be written through
            ' Save As.
            Me.mi_File_Save.Enabled = ((Not value Is Nothing) AndAlso Len(value.SchemaFileName) > 0)
        End Set
    End Property

    Private Sub mi_Schema_EditCT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi_Schema_EditCT.Click
        ' The two flags are the reverse of those in the global comparison-type handler below, and
        ' the panel decides what each one means.
        Me.SchemaPanel.EditComparisonTypes(True, False)

    End Sub

    Private Sub mi_Global_CT_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Global_CT_Edit.Click
        Me.SchemaPanel.EditComparisonTypes(False, True)

    End Sub

#End Region

#Region " Form Item Interface "

    Private Sub mi_Global_SettingsSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mi_Global_SettingsSave.Click
        ' Does nothing when there is no panel interface or no loaded schema. Failures while saving
        ' are reported in a message box rather than thrown.
        If Not Me.SchemaGUI Is Nothing AndAlso Not Me.SchemaGUI.Schema Is Nothing Then
            Try
                Me.SchemaGUI.Schema.SaveGlobalSettings()
            Catch ex As Exception
                MessageBox.Show("Error saving global settings information." & vbCrLf & vbCrLf & ex.Message, "Error Saving Global Settings", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    Private Sub mi_Schema_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_File_Save.Click
        ' Requires a non-empty file name, which matches the rule that enables this menu item in
        ' the Schema setter.
        If Not Me.SchemaGUI Is Nothing AndAlso Not Me.SchemaGUI.Schema Is Nothing AndAlso Len(Me.SchemaGUI.Schema.SchemaFileName) > 0 Then
            Try
                Me.SchemaGUI.Schema.SchemaToXMLFile(_schema.SchemaFileName, String.Empty)
            Catch ex As Exception
                MessageBox.Show("Error saving Schema." & vbCrLf & vbCrLf & ex.Message, "Error Saving Schema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Optionally gives the copy a new GUID before asking for a location. The original GUID is put
    ''' back if the user cancels the file dialog or the write fails, so the in-memory schema keeps
    ''' its identity.
    ''' </summary>
    Private Sub mi_File_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_File_SaveAs.Click
        If Not Me.SchemaGUI Is Nothing AndAlso Not Me.SchemaGUI.Schema Is Nothing Then
            Dim dr As DialogResult
            Dim exportDlg As SaveFileDialog = Nothing
            ' Captured before any change so that both the cancel path and the error path can
            ' restore it.
            Dim originalGUID As String = Me.SchemaGUI.Schema.SchemaGUID
            Dim newGUID As System.Guid

            dr = MessageBox.Show("Do you want to generate a new GUID Identifier " & _
                                 "for the New Schema ? (If so, the newly saved schema " & _
                                 "will only support new queries associated with it)", _
                                  "New Identifier for New Schema", _
                                  MessageBoxButtons.YesNoCancel, _
                                  MessageBoxIcon.Question, _
                                  MessageBoxDefaultButton.Button3)
            Select Case dr
                Case DialogResult.Yes
                    newGUID = Guid.NewGuid
                    Me.SchemaGUI.Schema.SchemaGUID = newGUID.ToString
                Case DialogResult.No
                    MessageBox.Show("Consider saving this schema in a different location " & _
                                    "from the original to avoid confusion with multiple " & _
                                    "files containing the same Schema GUID Identifier " & _
                                    "in the same location.", _
                                    "Save As Warning", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
                Case DialogResult.Cancel
                    ' Leaves before any dialog is created, with the GUID still unchanged.
                    Exit Sub
            End Select

            Try
                exportDlg = New SaveFileDialog
                With exportDlg
                    .Title = "Select location to save Schema File:"
                    .Filter = "Schema Files|*.xds|All Files|*.*"
                    .FilterIndex = 1
                    .DefaultExt = "xds"
                    .RestoreDirectory = True
                    If .ShowDialog() = DialogResult.OK Then
                        ' The schema keeps the new GUID only when this write succeeds.
                        Me.SchemaGUI.Schema.SchemaToXMLFile(.FileName, String.Empty)
                    Else
                        'restore original schema GUID to avoid confusion with
                        'the original schema file.
                        Me.SchemaGUI.Schema.SchemaGUID = originalGUID
                    End If
                End With
            Catch ex As Exception
                ' Undoes a GUID change made under the Yes answer when writing the file throws.
                Me.SchemaGUI.Schema.SchemaGUID = originalGUID
                MessageBox.Show("Error saving Schema." & vbCrLf & vbCrLf & ex.Message, "Error Saving Schema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                exportDlg.Dispose()
            End Try
        End If
    End Sub

    Private Sub CatchSchemaSaveEvent(ByVal sender As cSchema, ByVal NeedsSaving As Boolean) Handles _schema.SchemaNeedsSavingChanged
        ' Ignores notifications from any schema other than the one currently assigned to the form.
        If Me._schema Is sender Then
            Me._schemaNeedsSave = NeedsSaving
            Me.UpdateCaption()
        End If
    End Sub

    Private Sub mi_DisplayFriendlyNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_DisplayFriendlyNames.Click
        ' The check state is flipped here by hand and then pushed to the panel, so the menu and
        ' the panel stay matched.
        Me.mi_DisplayFriendlyNames.Checked = Not Me.mi_DisplayFriendlyNames.Checked
        If Not Me.SchemaPanel Is Nothing Then
            Me.SchemaPanel.UseFriendlyNamesInPanel = Me.mi_DisplayFriendlyNames.Checked
        End If
    End Sub

    Private Sub mi_Schema_Properties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_Properties.Click
        Me.SchemaPanel.EditSchemaProperties()
        ' The properties dialog may rename the schema, so the caption is rebuilt afterwards.
        Me.UpdateCaption()
    End Sub

    Private Sub mi_File_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_File_Close.Click
        ' Hides the form instead of closing it, so the schema and panel stay in memory. The
        ' Closing handler does not run on this path.
        Me.Hide()
    End Sub

    Private Sub mi_Schema_NewDBObjectsDirect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_NewDBObjectsDirect.Click
        Me.SchemaPanel.AddNewDatabaseObjects()
    End Sub

    ''' <summary>
    ''' Loads the table definitions from a chosen .xsd file into a DataSet, then imports each table
    ''' into the schema in order.
    ''' </summary>
    Private Sub mi_Schema_NewDBObjectsImportXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_NewDBObjectsImportXML.Click
        Dim importFile As OpenFileDialog = New OpenFileDialog
        Dim stream As IO.Stream = Nothing

        With importFile
            .Title = "Select Dataset Schema File"
            .Filter = "DataSet Schema (*.xsd)|*.xsd|All Files (*.*)|*.*"

            If .ShowDialog = DialogResult.OK Then
                Dim importDataset As DataSet = New DataSet

                Try
                    If .CheckFileExists Then
                        stream = .OpenFile
                        importDataset.ReadXmlSchema(stream)
                    Else
                        MessageBox.Show("The specified file does not exist.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Catch ex As Exception
                    ' A null stream means the file could not be opened. Otherwise the file opened
                    ' but failed to parse as a dataset schema.
                    If stream Is Nothing Then
                        MessageBox.Show(ex.Message, "Unable to open file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show("The file does not appear to be a valid dataset xml schema", "Invalid file format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Finally
                    ' Disposes the dialog here because the With block no longer needs it once the
                    ' file has been chosen.
                    If Not importFile Is Nothing Then importFile.Dispose()
                    If Not stream Is Nothing Then
                        stream.Close()
                    End If
                End Try

                ' An empty dataset, as left when reading failed, makes this loop import nothing. A
                ' table that throws stops the loop, and the tables imported before it stay in the
                ' schema.
                Try
                    Dim counter As Integer
                    For counter = 0 To importDataset.Tables.Count - 1
                        Me._schema.ImportTable(importDataset.Tables(counter))
                    Next
                Catch ex As Exception
                    MessageBox.Show("Unable to add all tables to the schema, the error was." & Environment.NewLine & ex.Message)
                Finally
                    If Not importDataset Is Nothing Then importDataset.Dispose()
                End Try
            Else
                importFile.Dispose()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Lets the user pick a stored query by GUID, builds its SQL, runs it, and imports the result
    ''' set as a new table in the schema.
    ''' </summary>
    Private Sub mi_Schema_NewDBObjectsSQLDesigner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_NewDBObjectsSQLDesigner.Click
        Dim selectDlg As fSelectSQLDesignerQuery = Nothing
        Dim queryGUID As String

        Try
            selectDlg = New fSelectSQLDesignerQuery
            selectDlg.QueryGUID = String.Empty

            If selectDlg.ShowDialog(Me) = DialogResult.OK Then
                queryGUID = selectDlg.QueryGUID

                ' An empty or missing GUID from the dialog counts as no selection.
                If Not queryGUID Is Nothing AndAlso queryGUID.Length > 0 Then
                    Dim resultSQL As String
                    Dim resultObject As SchemaQueryExecutionEventInfo

                    Try
                        resultSQL = Me._schema.ObtainQuerySQL(queryGUID, True)
                        resultObject = Me._schema.ObtainSQLResult(resultSQL)

                        ' A cancelled execution or a missing result table imports nothing.
                        If Not resultObject.Cancel AndAlso Not resultObject.TableResult Is Nothing Then
                            Dim resultTable As cTable

                            resultTable = Me._schema.ImportTable(resultObject.TableResult)
                            ' Marks the table as query-sourced and stores the query GUID in
                            ' TableSourceSQL rather than SQL text, which links the table back to
                            ' its query.
                            resultTable.TableType = tableTypes.SQLDesignerQuery
                            resultTable.TableSourceSQL = queryGUID
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Could not execute the SQL Designer Query Definition to populate the Schema Design." + vbCrLf + ex.Message, "Error Executing SQL Designer Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try

                End If
            End If
        Finally
            If Not selectDlg Is Nothing Then selectDlg.Dispose()
        End Try
    End Sub

    Private Sub mi_Schema_ConnString_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_ConnString.Click
        Me.SchemaPanel.PromptForConnectionString(True)
    End Sub

    Private Sub mi_Global_ValueFunctionEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Global_ValueFunctionEdit.Click
        Me.SchemaPanel.EditValueFunctions()
    End Sub

    Private Sub mi_ClearSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_ClearSchema.Click
        ' The second button, No, is the default, so a stray Enter keeps the design intact.
        If MessageBox.Show("Clear all objects from this design ?", "Clear Schema Design", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Me.SchemaPanel.ClearSchemaObjects()
        End If
    End Sub

    Private Sub mi_RegexRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_RegexRules.Click
        ' The permission message is also shown when no schema is loaded, because the one Else
        ' branch covers every failed condition.
        If Not Me.SchemaGUI Is Nothing AndAlso Not Me.SchemaGUI.Schema Is Nothing AndAlso cSchema.GlobalSettingsChangesAllowed Then
            Dim regexDlg As fRegexEditor = New fRegexEditor(Me.Schema)

            regexDlg.ShowDialog(Me)
            regexDlg.Dispose()
            regexDlg = Nothing

        Else
            MessageBox.Show("Sorry, you do not have permissions to edit global settings.", "Insufficient Permission", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Private Sub mi_Schema_NewDBObjectsFromHost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_Schema_NewDBObjectsFromHost.Click
        ' Asks the schema to raise its add-objects request so the host can supply the objects.
        ' Load shows this menu item only when the schema reports support for it.
        Me._schema.RaiseSchemaAddDBObjects()
    End Sub

    Private Sub fSchema_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim propWdwWidth As Integer

        ' Restores bounds from settings, or uses the default rectangle when nothing has been
        ' stored.
        Me.Bounds = Me.SavedFormGeom

        ' The "0" prefix turns an empty setting into 0, which keeps the designer width. For
        ' example, a stored "250" becomes "0250", which converts to 250.
        propWdwWidth = CInt(("0" & Dalteno.SQLDesigner.WinUI.UISettings.GetSetting("PropertyWindowWidth")))
        If propWdwWidth > 0 Then
            Me.PropertyWindow.Width = propWdwWidth
        End If

        ' Seeds the caption flag from the schema, because change events before this point were not
        ' recorded.
        _schemaNeedsSave = Me._schema.NeedsSaving

        Me.mi_Schema_NewDBObjectsFromHost.Visible = Me._schema.IsAddDBObjectFromHostSupported
    End Sub


    Private Sub fSchema_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' CloseUI runs only when the form was shown modally.
        If Me.Modal = True Then Me.SchemaPanel.CloseUI()
        Me.SavedFormGeom = Me.Bounds
    End Sub

    Private Sub fSchema_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.UpdateCaption()
    End Sub

    Private Sub fSchemaMerge_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Redraws the panel on every paint of the form.
        Me.SchemaPanel.Redraw()
    End Sub

    ''' <summary>
    ''' For example, a schema named Orders with unsaved changes gives "SQLDesigner - Schema
    ''' (Orders*)".
    ''' </summary>
    Private Sub UpdateCaption()
        Dim unsavedStr As String = String.Empty

        If Me._schemaNeedsSave = True Then
            unsavedStr = "*"
        End If

        If Me._schema Is Nothing Then
            Me.Text = "SQLDesigner - Schema"
        Else
            Me.Text = "SQLDesigner - Schema (" & Me._schema.SchemaName & unsavedStr & ")"
        End If
    End Sub

    ''' <summary>
    ''' Stored as "left,top,right,bottom" and rebuilt with FromLTRB. For example, "10,20,810,620"
    ''' gives an 800x600 window at (10,20). The default rectangle uses X, Y, Width, Height instead.
    ''' </summary>
    Private Property SavedFormGeom() As System.Drawing.Rectangle
        Get
            Dim savedGeom As String
            Dim stringDim As String()

            savedGeom = Dalteno.SQLDesigner.WinUI.UISettings.GetSetting("fSchemaGeom")

            If Len(savedGeom) > 0 Then
                stringDim = Split(savedGeom, ",")
                Return Rectangle.FromLTRB(CInt(stringDim(0)), _
                                          CInt(stringDim(1)), _
                                          CInt(stringDim(2)), _
                                          CInt(stringDim(3)))
            Else
                Return New Rectangle(50, 50, 700, 500)
            End If
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            Dim geom As Rectangle
            Dim newGeom As String()

            geom = Value
            ' Reads the stored value again and writes the setting only when the bounds have
            ' actually changed.
            If Me.SavedFormGeom.Equals(Value) = False Then
                ReDim newGeom(3)
                newGeom(0) = geom.Left.ToString
                newGeom(1) = geom.Top.ToString
                newGeom(2) = geom.Right.ToString
                newGeom(3) = geom.Bottom.ToString
                Dalteno.SQLDesigner.WinUI.UISettings.SetSetting("fSchemaGeom", Join(newGeom, ","))
            Else
                'do nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on CatchSchemaSaveEvent can bind to whichever
    ''' schema is currently assigned.
    ''' </summary>
    Private WithEvents _schema As cSchema

#End Region


End Class
