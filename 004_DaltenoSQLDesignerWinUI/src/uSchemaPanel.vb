Imports System.ComponentModel
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows.Forms
Imports Dalteno.SQLDesigner.Engine.Common

<ToolboxBitmap(GetType(uSchemaPanel), "uSchemaPanel.bmp")>
Public Class uSchemaPanel
    Inherits UserControl
    Implements Engine.Common.ISQLDesignerGUI

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        ' This pairs with the UISettings.CloseSurface call in Dispose.
        UISettings.OpenSurface(True)
        ' The VB Trim function returns an empty string for Nothing, so _conStr is never Nothing
        ' after construction.
        Me._conStr = Trim(UISettings.GetSetting("DatabaseConnection"))

    End Sub

    Private _Refreshing As Boolean
    Private _ActiveObject As Object
    Private _Schema As Engine.Schema.cSchema
    Private _PropertyWindow As uPropertyWindow
    Private _InternalPropertyWindow As Boolean
    Private _schemaPropertyBag As cSchemaPropertyBag

    Private _conStr As String

    ''' <summary>
    ''' This is the size used for new tables without a valid DrawLocation, for tiling, and for
    ''' minimizing.
    ''' </summary>
    Public ReadOnly DefaultTableSize As New Size(152, 176)

    Private _TableUISettings As New TableUISettings

    <Description("This event is raised whenever the selected object is changed")> _
    Public Event ActiveObjectChanged As EventHandler

    ''' <summary>
    ''' This event is raised whenever a field in the Table UI object is right clicked.
    ''' </summary>
    <Description("This event is raised whenever a field in the Table UI object is right clicked."), Obsolete("There is a new SchemaElementContextMenuRequest event that has added functionality")> _
    Public Event FieldContextMenuRequest As FieldContextMenuRequestEventHandler

    ''' <summary>
    ''' This event is raised whenever a schema UI elemnt is (right) clicked.  Handle this event to supply a context menu.
    ''' </summary>
    <Description("This event is raised whenever a schema UI element is right clicked.")> _
    Public Event SchemaElementContextMenuRequest As SchemaElementContextMenuRequestEventHandler

    ''' <summary>
    ''' This event is raised whenever a schema UI element is hovered over with the mouse.  Handle this event to supply tooltip text.
    ''' </summary>
    <Description("This event is raised whenever a schema UI element is hovered over with the mouse.")> _
    Public Event SchemaElementMouseHover As SchemaElementMouseHoverEventHandler

    ''' <summary>
    ''' Content visibility makes the designer serialize the inner settings, because the property
    ''' itself is read-only.
    ''' </summary>
    <Description("Specifies UI settings for the table UI element."), Category("Properties"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property TableUIProperties As TableUISettings
        Get
            Return _TableUISettings
        End Get
    End Property

    ''' <summary>
    ''' Redraws the join lines between objects
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pnl_Surface_Paint(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.PaintEventArgs) _
                                  Handles pnl_Surface.Paint
        ' Refresh inside this handler repaints the panel at once and raises Paint again. The
        ' _Refreshing flag turns that nested call into a no-op, so painting does not recurse.
        If Me._Refreshing = False Then
            Try
                Me._Refreshing = True
                ' The surface is refreshed first and the join lines drawn second, so the lines end
                ' up on top of the freshly painted panel. Mono paints the transparent tables
                ' later, each raising this Paint again, so a Refresh there never stops; the
                ' lines are drawn with the surface as it is.
                If Type.GetType("Mono.Runtime") Is Nothing Then Me.pnl_Surface.Refresh()
                Me.DrawRelations()
            Finally
                Me._Refreshing = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Redraws after the modal editor closes, so the join lines reflect any edits.
    ''' </summary>
    Private Sub _ShowRelationsEditor(ByVal fEditor As fRelationships)
        fEditor.ShowDialog(Me)
        Me.Redraw()
    End Sub

    ''' <summary>
    ''' Draws the join lines between objects
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DrawRelations()
        Dim surfGraphics As Graphics = Nothing

        Try

            'if we are designing the property grid will crash out, so don't draw
            If Not Me.Schema Is Nothing AndAlso Not Me.Schema.GUI Is Nothing Then

                ' A new Graphics object is created on every call and disposed in Finally.
                surfGraphics = pnl_Surface.CreateGraphics()
                Dim c As Control
                For Each c In Me.pnl_Surface.Controls
                    ' Only join controls draw here. Table controls paint themselves.
                    If TypeOf c Is uJoin Then
                        CType(c, uJoin).Draw(surfGraphics)
                    End If
                Next
            End If
        Finally
            If Not surfGraphics Is Nothing Then
                surfGraphics.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fired when the active object in the UI is changed
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnActiveObjectChanged()
        If Me.SchemaPropertyBag IsNot Nothing Then
            If TypeOf Me.ActiveObject Is uTable Then
                ' A selected field takes precedence over its table as the property bag target.
                If CType(Me.ActiveObject, uTable).SelectedField Is Nothing Then
                    Me._schemaPropertyBag.ActiveEngineObject = CType(Me.ActiveObject, uTable).Table
                Else
                    Me._schemaPropertyBag.ActiveEngineObject = CType(Me.ActiveObject, uTable).SelectedField
                End If

            ElseIf TypeOf Me.ActiveObject Is uJoin Then
                Me._schemaPropertyBag.ActiveEngineObject = CType(Me.ActiveObject, uJoin).Relation

            ElseIf Me.ActiveObject Is Nothing Then
                Me._schemaPropertyBag.ActiveEngineObject = Nothing
            End If
        End If
        ' The event is raised even when no property bag is linked. Handlers receive Nothing as the
        ' EventArgs.
        RaiseEvent ActiveObjectChanged(Me, Nothing)
    End Sub

#Region "Exposed Methods"

    ''' <summary>
    ''' Redraws the UI
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Redraw()
        ' triggers the pnl_Surface.Paint event
        Using g As Graphics = pnl_Surface.CreateGraphics()
            pnl_Surface_Paint(Me.pnl_Surface, New PaintEventArgs(g, pnl_Surface.Bounds))
        End Using
    End Sub

    ' Force props to refresh
    Public Sub RefreshNames()
        If Not (Schema Is Nothing) Then
            If Schema.Tables.Count > 0 Then
                For Each thisTable As Engine.Schema.cTable In Schema.Tables
                    thisTable.TableUI.RefreshNames()
                Next
            End If
        End If
    End Sub

    Public Sub MinimizeTables()

        Dim ui As uTable = Nothing

        For i As Integer = 0 To Schema.Tables.Count - 1
            ui = CType(Schema.Tables(i).TableUI, uTable)

            If ui IsNot Nothing Then ui.Minimize()

            Me.Schema.Tables(i).DrawLocation = New Rectangle(Me.Location, Me.DefaultTableSize)
        Next i

    End Sub

    Public Sub RestoreTables()

        Dim ui As uTable = Nothing

        For i As Integer = 0 To Schema.Tables.Count - 1

            ui = CType(Schema.Tables(i).TableUI, uTable)

            If ui IsNot Nothing Then
                ui.RestoreHeight()
            End If

        Next i

    End Sub

    Public Sub EditComparisonTypes(ByVal SchemaTypes As Boolean, ByVal GlobalTypes As Boolean)
        Dim f As New fComparisonType(Me._Schema, SchemaTypes, GlobalTypes)
        f.ShowDialog()
        f.Dispose()
    End Sub

    Public Sub EditValueFunctions()
        Dim f = New fValueFunctionEditor(Me._Schema)
        f.ShowDialog()
        f.Dispose()
    End Sub

    Public Sub EditSchemaProperties()

        Dim fEDit As New fSchemaProperties

        'prime the form
        fEDit.txt_SchemaName.Text = Me._Schema.SchemaName
        fEDit.txt_SchemaGUID.Text = Me._Schema.SchemaGUID
        fEDit.txt_SchemaVersion.Text = CStr(Me._Schema.SchemaVersion)
        ' A mode that matches no case leaves all three radio buttons unchecked.
        Select Case Me._Schema.SchemaPresentationMode
            Case SchemaPresentationModes.CascadingElements : fEDit.rad_FieldsCascade.Checked = True
            Case SchemaPresentationModes.FlatListElements : fEDit.rad_FlatList.Checked = True
            Case SchemaPresentationModes.GroupedElements : fEDit.rad_GroupList.Checked = True
        End Select
        ' Any preference other than UseDisplayName is shown as the actual-name option, and that
        ' option saves as UseSearchName.
        If _Schema.AliasPreference = AliasDefaultPreferences.DisplayName Then
            fEDit.rad_Alias_UseDisplay.Checked = True
        Else
            fEDit.rad_Alias_UseActual.Checked = True
        End If
        fEDit.chk_SchemaForceUnicode.Checked = _Schema.SchemaForceEnableUnicodeStrings

        'show the editor
        fEDit.ShowDialog(Me)

        'if the user clicked ok then reset the data
        If fEDit.DialogResult = Windows.Forms.DialogResult.OK Then

            'store the values
            Me._Schema.SchemaName = fEDit.txt_SchemaName.Text
            Me._Schema.SchemaGUID = fEDit.txt_SchemaGUID.Text
            ' The "0" prefix makes an empty box give 0, and "12" becomes "012", which gives 12.
            ' Non-numeric text makes CInt throw.
            Me._Schema.SchemaVersion = CInt("0" & fEDit.txt_SchemaVersion.Text)

            ' Anything other than cascade or flat list is saved as Grouped, including the case
            ' where no radio button is checked.
            If fEDit.rad_FieldsCascade.Checked = True Then
                Me._Schema.SchemaPresentationMode = Engine.Common.SchemaPresentationModes.CascadingElements
            ElseIf fEDit.rad_FlatList.Checked = True Then
                Me._Schema.SchemaPresentationMode = Engine.Common.SchemaPresentationModes.FlatListElements
            Else
                Me._Schema.SchemaPresentationMode = Engine.Common.SchemaPresentationModes.GroupedElements
            End If

            If fEDit.rad_Alias_UseDisplay.Checked Then
                _Schema.AliasPreference = AliasDefaultPreferences.DisplayName
            Else
                _Schema.AliasPreference = AliasDefaultPreferences.NoAlias
            End If

            _Schema.SchemaForceEnableUnicodeStrings = fEDit.chk_SchemaForceUnicode.Checked

        End If

        'clean up
        fEDit.Dispose()
        fEDit = Nothing

    End Sub

    ''' <summary>
    ''' Clears out the table objects from the schema.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearSchemaObjects()
        'simply clear out the collection
        Me._Schema.Tables.Clear()
    End Sub

    ''' <summary>
    ''' Closes the UI, and clears tables based on the removal event for each table
    ''' </summary>
    Public Sub CloseUI() Implements Engine.Common.ISQLDesignerGUI.CloseUI
        CloseUI(True)
    End Sub

    Private _PreventControlRemovedEvent As Boolean

    ''' <summary>
    ''' Closes the UI
    ''' </summary>
    ''' <param name="dontRaiseRemovedEvent">Flag to indicate if UI controls removal events should be suppressed</param>
    Public Sub CloseUI(ByVal dontRaiseRemovedEvent As Boolean)

        Dim Tbl As Engine.Schema.cTable
        Dim tblUI As uTable

        Try
            ' While set, pnl_Surface_ControlRemoved does not forward removals, so hosts see no
            ' ControlRemoved for controls closed here. The Finally block always resets the flag.
            _PreventControlRemovedEvent = dontRaiseRemovedEvent

            If Me.Schema IsNot Nothing AndAlso Me.Schema.Tables IsNot Nothing Then
                'for each table in the schema
                For TblCount As Integer = 0 To Me.Schema.Tables.Count - 1
                    Tbl = Me.Schema.Tables.Item(TblCount)
                    'remove the relationship lines
                    For RelCount As Integer = 0 To Tbl.ChildRelations.Count - 1
                        ' Each table's child relation lines are closed before the table itself.
                        If Not Tbl.ChildRelations.Item(RelCount).RelationUI Is Nothing Then _
                            CType(Tbl.ChildRelations.Item(RelCount).RelationUI, uJoin).CloseUI()
                    Next RelCount
                    'remove the table
                    tblUI = CType(Tbl.TableUI, uTable)
                    If tblUI IsNot Nothing Then
                        If (tblUI IsNot Nothing) Then tblUI.CloseUI()
                    End If
                Next TblCount
            End If

        Finally
            _PreventControlRemovedEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the relationship editor for the specified relationship
    ''' </summary>
    ''' <param name="relationship"></param>
    ''' <remarks></remarks>
    Public Sub ShowRelationsEditor(ByVal relationship As Engine.Schema.cRelation)
        Dim f As fRelationships

        f = New fRelationships(relationship)
        _ShowRelationsEditor(f)

    End Sub

    ''' <summary>
    ''' Shows the relationship editor for the specified parent and child field
    ''' </summary>
    ''' <param name="ParentField"></param>
    ''' <param name="ChildTable"></param>
    ''' <remarks></remarks>
    Public Sub ShowRelationsEditor(ByVal ParentField As Engine.Schema.cField, ByVal ChildTable As Engine.Schema.cTable)
        Dim f As fRelationships = Nothing

        f = New fRelationships(ParentField, ChildTable)
        _ShowRelationsEditor(f)

    End Sub

    ''' <summary>
    ''' Shows the relationship editor for the specified parent and child table
    ''' </summary>
    ''' <param name="ParentTable"></param>
    ''' <param name="ChildTable"></param>
    ''' <remarks></remarks>
    Public Sub ShowRelationsEditor(ByVal ParentTable As Engine.Schema.cTable, ByVal ChildTable As Engine.Schema.cTable)
        Dim f As fRelationships = Nothing

        f = New fRelationships(ParentTable, ChildTable)
        _ShowRelationsEditor(f)

    End Sub

    Public ReadOnly Property ConnectionString As String
        Get
            ' This fallback applies only when ConnectionStringSet was given Nothing. It reloads
            ' the setting without trimming it.
            If Me._conStr Is Nothing Then
                Me._conStr = UISettings.GetSetting("DatabaseConnection")
            End If
            Return Me._conStr
        End Get
    End Property

    Public Sub ConnectionStringSet(ByVal ConnectionString As String, ByVal Persist As Boolean)
        Me._conStr = ConnectionString
        ' Without Persist, the string lasts only for the lifetime of this control.
        If Persist = True Then
            UISettings.SetSetting("DatabaseConnection", Me._conStr)
            UISettings.Flush()
        End If
    End Sub

    Public Function PromptForConnectionString(ByVal OfferToPersist As Boolean) As System.Windows.Forms.DialogResult
        Dim eReturn As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK
        Dim sCon As String = Me.ConnectionString

        eReturn = fInput.GetTextInput("Database Connection String", "http://www.connectionstrings.com/", sCon, "Connection String", "Save in UI Settings File", OfferToPersist)

        If eReturn = Windows.Forms.DialogResult.OK Then
            Me.ConnectionStringSet(sCon, OfferToPersist)
        End If

        ' The SaveDatabaseConnection choice is written and flushed even when the user cancels. The
        ' connection string itself is stored only on OK.
        If OfferToPersist = True Then
            UISettings.SetSetting("SaveDatabaseConnection", "1")
        Else
            UISettings.SetSetting("SaveDatabaseConnection", "0")
        End If
        UISettings.Flush()

        'all done
        Return eReturn

    End Function

    ''' <summary>
    ''' Prompts the user to add data from a database
    ''' </summary>
    Public Sub AddNewDatabaseObjects()

        Dim fDB As fDBSelect
        Dim Conn As OleDbConnection = Nothing
        Dim eReturn As DialogResult = Windows.Forms.DialogResult.OK
        Dim bLoaded, bPromptForConnect As Boolean
        Dim bOfferToPersist As Boolean = True

        ' The loop repeats only while no connection has opened and the user has not cancelled the
        ' prompt.
        While bLoaded = False And eReturn <> Windows.Forms.DialogResult.Cancel

            If Len(Me.ConnectionString) = 0 Or bPromptForConnect = True Then
                eReturn = PromptForConnectionString(bOfferToPersist)
                bPromptForConnect = False
            End If

            If eReturn = Windows.Forms.DialogResult.OK Then
                'create a connection
                Try
                    Conn = New OleDbConnection(Me._conStr)
                    ' bLoaded is set as soon as Open succeeds. A later failure still shows a
                    ' message, but it ends the loop instead of prompting again.
                    Conn.Open()

                    'we are successful
                    bLoaded = True

                    'generates an array of views for the database, in order of table, view and procedure
                    Dim Views() As DataView = Nothing
                    Views = GetDBObjectLists(Conn)
                    ' The connection stays closed while the user picks objects, and
                    ' GetDataSetsFromDB reopens it.
                    Conn.Close()

                    'prompt the user with the objects from the database
                    fDB = New fDBSelect
                    fDB.SetDataSource(Views)
                    fDB.ShowDialog(Me)

                    If fDB.DialogResult = Windows.Forms.DialogResult.OK Then
                        'create recordsets for selected objects and import into the schema
                        GetDataSetsFromDB(fDB, Conn)
                    End If
                    fDB.Dispose()

                Catch ex As Exception
                    ' A failed open clears the way for the prompt on the next pass, so the user
                    ' can correct the connection string.
                    bPromptForConnect = True
                    System.Windows.Forms.MessageBox.Show("Unable to connect to specified database. Please check the connection string and try again." & vbCrLf & vbCrLf & ex.Message, "Connection Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    If Conn IsNot Nothing Then
                        Conn.Dispose()
                    End If
                End Try

            End If

        End While

    End Sub


    ''' <summary>
    ''' WriteXmlSchema writes the column layout only, without data. The SQLDesignerTable format name
    ''' must match the one in PasteTable and IsTableInClipboard.
    ''' </summary>
    Public Sub CopyTable(ByVal tbl As Engine.Schema.cTable)

        If Not (tbl Is Nothing) Then
            'get the table XML
            Dim objSWOut As New System.IO.StringWriter

            'convert the table data into XML
            tbl.DataTbl.WriteXmlSchema(objSWOut)

            'pop it onto the clipboard in our type (SQLDesignerTable)
            System.Windows.Forms.Clipboard.SetData("SQLDesignerTable", objSWOut.ToString)

        End If

    End Sub

    ''' <summary>
    ''' Does nothing unless the clipboard holds a String under the SQLDesignerTable format.
    ''' </summary>
    Public Sub PasteTable()

        Dim tblXML As Object
        Dim cTbl As Engine.Schema.cTable
        Dim objSR As System.IO.StringReader
        Dim dt As System.Data.DataTable
        'get the clipboard data
        tblXML = Clipboard.GetData("SQLDesignerTable")

        'if it is blank dont fire
        If TypeOf tblXML Is String Then

            'create the stream reader
            objSR = New System.IO.StringReader(CType(tblXML, String))

            'read without DTD processing or external resolution
            Dim xmlSettings As New System.Xml.XmlReaderSettings
            ' DtdProcessing.Prohibit makes the reader throw on any DOCTYPE in the clipboard text.
            ' A Nothing resolver means no external resource is fetched.
            xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            xmlSettings.XmlResolver = Nothing

            'make the table, and read into it
            dt = New System.Data.DataTable
            ' Only the table schema is read, and no rows. The import runs without a GUI so the
            ' table can be shifted 25 px right and down before CreateTable reads its DrawLocation.
            ' For example, 100,40 becomes 125,65.
            dt.ReadXmlSchema(System.Xml.XmlReader.Create(objSR, xmlSettings))

            'import it into the schema - without the GUI
            cTbl = Me.Schema.ImportTable(dt, False)

            'give it an offset and move it into view
            cTbl.DrawLocation = New Rectangle(cTbl.DrawLocation.X + 25, cTbl.DrawLocation.Y + 25, cTbl.DrawLocation.Width, cTbl.DrawLocation.Height)
            'draw it
            Me.Schema.GUI.CreateTable(cTbl)
        End If

    End Sub

    Public Function IsTableInClipboard() As Boolean
        Dim tblXML As Object = Clipboard.GetData("SQLDesignerTable")

        ' Only a String payload under SQLDesignerTable counts, because that is the only form
        ' PasteTable will read.
        If TypeOf tblXML Is String Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Given the dataview array generated from the database, open the selected objects to generate the schema
    ''' </summary>
    ''' <param name="fDB"></param>
    ''' <param name="Conn"></param>
    ''' <remarks></remarks>
    Private Sub GetDataSetsFromDB(ByVal fDB As fDBSelect, ByVal Conn As OleDbConnection)

        Dim ds As DataSet
        Dim bLoaded As Boolean
        Dim sErrCtx As String = String.Empty
        Dim eReturn As DialogResult

        ' The caller closed the connection before showing the selection dialog, so it is reopened
        ' here. A failure aborts the whole import with a single message.
        Try
            Conn.Open()
            bLoaded = True
        Catch ex As Exception
            MessageBox.Show("Unable to connect to database.  Schema add aborted." & vbCrLf & vbCrLf & ex.Message, "Database Connect Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bLoaded = False
        End Try

        If bLoaded = True Then

            Try
                'import for tables
                For Each lst As CommonUI.ListBoxMember In fDB.ckl_Tables.CheckedItems
                    ' After the user picks Cancel in any error box, every remaining table, view
                    ' and procedure is skipped.
                    If Not eReturn = DialogResult.Cancel Then
                        Try
                            ' The statement below ends in WHERE 1=0, so it returns the column
                            ' layout of the object without fetching any rows.
                            sErrCtx = lst.ToString
                            'get a dataset for the schema info
                            ds = GetOneDBDataSet("SELECT * FROM " & Engine.Common.DBDelim(lst.DisplayMember, True, False) & " WHERE 1=0", Conn)
                            'rename the table
                            ds.Tables(0).TableName = lst.ToString
                            'import it into the schema
                            _Schema.ImportDataSetTables(ds)
                        Catch ex As Exception
                            eReturn = MessageBox.Show(String.Format("Error loading schema for table {0}.", sErrCtx) & vbCrLf & vbCrLf & ex.Message, "Schema Retreival Failed", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        End Try
                    End If
                Next lst

                'import for views
                For Each lst As CommonUI.ListBoxMember In fDB.ckl_Views.CheckedItems
                    If Not eReturn = DialogResult.Cancel Then
                        Try
                            sErrCtx = lst.ToString
                            'get a dataset for the schema info
                            ds = GetOneDBDataSet("SELECT * FROM " & Engine.Common.DBDelim(lst.DisplayMember, True, False) & " WHERE 1=0", Conn)
                            'rename the table
                            ds.Tables(0).TableName = lst.ToString
                            'import it into the schema
                            _Schema.ImportDataSetTables(ds)
                        Catch ex As Exception
                            eReturn = MessageBox.Show(String.Format("Error loading schema from view {0}.", sErrCtx) & vbCrLf & vbCrLf & ex.Message, "Schema Retreival Failed", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        End Try
                    End If
                Next lst


                'import for procedures
                If fDB.ckl_Procedures.CheckedItems.Count > 0 Then
                    For Each lst As CommonUI.ListBoxMember In fDB.ckl_Procedures.CheckedItems
                        If Not eReturn = DialogResult.Cancel Then
                            Try
                                Dim sParams As String
                                sErrCtx = lst.ToString
                                'get the parameters required for the procedure
                                sParams = PostPendParams(CStr(CType(lst.ValueMember, System.Data.DataRowView)("PROCEDURE_NAME")), Conn)
                                'check the parameters havent been cancelled
                                If sParams <> "cancel" Then
                                    'add the stored proc, presuming defaults are used
                                    ds = GetOneDBDataSet("EXEC " & CStr(CType(lst.ValueMember, System.Data.DataRowView)("PROCEDURE_NAME")) & " " & sParams, Conn)
                                    ' A procedure with one result set keeps the SQLIfy'd item
                                    ' name. With two, the tables become that name with _0 and _1
                                    ' appended.
                                    For i As Integer = 0 To ds.Tables.Count - 1
                                        ds.Tables(i).TableName = Engine.Schema.cSchema.SQLIfy(lst.ToString)
                                        If ds.Tables.Count > 1 Then
                                            ds.Tables(i).TableName &= "_" & i
                                        End If
                                    Next
                                    'import it into the schema
                                    _Schema.ImportDataSetTables(ds)
                                End If
                            Catch ex As Exception
                                eReturn = MessageBox.Show(String.Format("Error loading schema from procedure {0}.", sErrCtx) & vbCrLf & vbCrLf & ex.Message, "Schema Retreival Failed", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End Try
                        End If
                    Next lst
                End If


                ' The free-text SQL runs even after a Cancel above, because it does not check
                ' eReturn. Text that is only whitespace is ignored.
                If Len(Trim(fDB.txt_SQL.Text)) > 0 Then
                    'get a dataset for the schema info
                    ds = GetOneDBDataSet(fDB.txt_SQL.Text, Conn)
                    'rename the table
                    ds.Tables(0).TableName = "FromSQL"
                    ' The source SQL is stored on the imported table under the TableSourceSQL key,
                    ' so the table keeps the statement it came from.
                    ds.Tables(0).ExtendedProperties.Add("TableSourceSQL", fDB.txt_SQL.Text)
                    'import it into the schema
                    _Schema.ImportDataSetTables(ds)
                End If

            Catch ex As Exception
                MessageBox.Show("Database operation failed.  Schema add is incomplete." & vbCrLf & vbCrLf & ex.Message, "Database Operation Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The connection is closed whether the imports succeeded, failed or were
                ' cancelled. The caller then disposes it.
                If Conn IsNot Nothing Then Conn.Close()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Given the object name, obtains a list of parameters and prompts the user for values
    ''' </summary>
    ''' <returns>A parameter string to be issued after the stored procedure, or "cancel" if the user clicked cancel</returns>
    ''' <remarks></remarks>
    Private Function PostPendParams(ByVal ObjectName As String, ByVal Conn As OleDbConnection) As String

        Dim dt As System.Data.DataTable
        Dim dv As DataView

        Dim fParamSpec As fDBParamSpec = Nothing

        Try

            ' The restriction array is catalog, schema and procedure name, so only this
            ' procedure's parameters come back.
            dt = Conn.GetOleDbSchemaTable(OleDbSchemaGuid.Procedure_Parameters, New Object() {Nothing, Nothing, ObjectName})
            dt.TableName = "Params"
            'add two columns to the table, which the datagrid will be bound to
            dt.Columns.Add("Value", GetType(String))
            dt.Columns.Add("Null", GetType(Boolean))
            'add an additional field, start off as database null, but if is_nullable is true for the row, set it to true
            For Each r As DataRow In dt.Rows
                ' The Null column starts as DBNull for non-nullable parameters and True for
                ' nullable ones. The user can then untick it to supply a value.
                If CType(r("IS_NULLABLE"), Boolean) = False Then
                    r("Null") = DBNull.Value
                Else
                    r("Null") = True
                End If
            Next r
            'now extract out the parameters
            dv = New DataView(dt, "PARAMETER_TYPE = 1", "ORDINAL_POSITION", DataViewRowState.CurrentRows)

            'set up the parameter form with the source table view, and prime it
            'this will allow the user to enter values for the parameters
            fParamSpec = New fDBParamSpec
            ' The grid shows only input parameters (PARAMETER_TYPE = 1, DBPARAMTYPE_INPUT), sorted
            ' by ORDINAL_POSITION. The parameter string is built from this same view, so the
            ' values follow the procedure's positional order.
            fParamSpec.SetupGrid(dv)
            fParamSpec.txt_ProcedureName.Text = ObjectName

            'if the params are prompted for, and the user clicks cancel, then drop out now
            Dim eResult As DialogResult

            'show it to the user
            eResult = fParamSpec.ShowDialog(Me)

            'if they want to cancel out then return "cancel"
            If Not eResult = Windows.Forms.DialogResult.OK Then
                ' "cancel" is the sentinel that tells GetDataSetsFromDB to skip this procedure.
                ' The error path below returns it too.
                Return "cancel"
            End If

            'otherwise satisfy the parameter requirements for the procedure
            Dim ParamReq As New StringBuilder

            'walk the parameterized grid dataview, and define the parameters from the bindsource
            For Each drv As DataRowView In dv

                'if a value is supplied and the parameter is not marked null
                If (drv("Null") Is DBNull.Value OrElse Not CType(drv("Null"), Boolean)) AndAlso Len(Trim(CType(drv("Value"), String))) > 0 Then
                    ' Values are appended exactly as typed, with no quoting. For example, entries
                    ' 5 and 'A' give "5, 'A'", so text values must be entered with their quotes.
                    ParamReq.Append(drv("Value")).Append(", ")
                Else
                    'put in a DBNull for them
                    If CType(drv("IS_NULLABLE"), Boolean) Then
                        ParamReq.Append("Null").Append(", ")
                    Else
                        ParamReq.Append("Null").Append(", ")
                    End If
                End If

            Next

            'remove the last two characters (trailing comma and space)
            If ParamReq.Length >= 2 Then
                ParamReq.Remove(ParamReq.Length - 2, 2)
            End If

            'return what the user has asked us to pass as parameters
            Return ParamReq.ToString

        Catch ex As Exception
            MessageBox.Show(String.Format("Unable to obtain Stored Procedure Parameter Information for '{0}'. This procedure's output will not be available.", ObjectName) & vbCrLf & vbCrLf & ex.Message, "Stored Procedure Add Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return "cancel"
        Finally
            If Not fParamSpec Is Nothing Then
                fParamSpec.Dispose()
            End If
        End Try

    End Function


    ''' <summary>
    ''' Given a SQL string and a connection, returns a dataset for this SQL string result
    ''' </summary>
    ''' <param name="SQL"></param>
    ''' <param name="Conn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOneDBDataSet(ByVal SQL As String, ByVal Conn As OleDbConnection) As DataSet
        Dim OleCmd As OleDbCommand = Nothing
        Dim da As OleDbDataAdapter = Nothing

        Try
            OleCmd = New OleDbCommand(SQL, Conn)
            da = New OleDbDataAdapter(OleCmd)
            ' When a statement returns several result sets, Fill adds tables named Table, Table1
            ' and so on. Callers rename them.
            GetOneDBDataSet = New DataSet
            da.Fill(GetOneDBDataSet)
        Catch ex As Exception
            MessageBox.Show(String.Format("Unable to obtain schema for statement {0}. This item will be omitted from the added objects.", SQL) & vbCrLf & vbCrLf & ex.Message, "Object Add Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On failure this shows its own message and returns Nothing, so callers cannot assume
            ' they get a DataSet.
            GetOneDBDataSet = Nothing
        Finally
            If Not da Is Nothing Then da.Dispose()
            If Not OleCmd Is Nothing Then OleCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns a three-slot array in the order table, view, procedure, which
    ''' fDBSelect.SetDataSource relies on. A slot whose list did not load is left as Nothing.
    ''' </summary>
    Private Function GetDBObjectLists(ByVal dbConn As OleDbConnection) As DataView()

        Dim bLoaded(2) As Boolean               'tracks whether the schema retrieval was successful
        Dim dtOleSch(2) As DataTable            'ole schema tables
        Dim dv(2) As DataView                   'data views for the returning table
        Dim DVQuery(2) As String                'what to query on
        Dim DVSort(2) As String                 'what to sort by

        'load up the schema collection
        Try
            dtOleSch(0) = dbConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

            For Each r As DataRow In dtOleSch(0).Rows
                If Not r("TABLE_NAME") Is DBNull.Value Then
                    ' NUL characters are stripped from table names so they do not carry into the
                    ' list or into generated SQL.
                    r("TABLE_NAME") = CType(r("TABLE_NAME"), String).Replace(Chr(0), "")
                End If
            Next
            ' AcceptChanges marks the cleaned names as unchanged rows rather than pending edits.
            dtOleSch(0).AcceptChanges()
            bLoaded(0) = True
        Catch ex As Exception

        End Try

        Try
            dtOleSch(1) = dbConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

            For i As Integer = 0 To dtOleSch(1).Rows.Count - 1
                If Not dtOleSch(1).Rows(i)("TABLE_NAME") Is DBNull.Value Then
                    dtOleSch(1).Rows(i)("TABLE_NAME") = CType(dtOleSch(1).Rows(i)("TABLE_NAME"), String).Replace(Chr(0), "")
                End If
            Next i
            dtOleSch(1).AcceptChanges()
            bLoaded(1) = True
        Catch ex As Exception

        End Try

        Try
            dtOleSch(2) = dbConn.GetOleDbSchemaTable(OleDbSchemaGuid.Procedures, Nothing)
            bLoaded(2) = True
        Catch ex As Exception

        End Try

        'set the query and sort strings, order must be in the same order above (table, view, procedure)
        'table
        DVQuery(0) = "TABLE_TYPE = 'TABLE'" : DVSort(0) = "TABLE_SCHEMA, TABLE_NAME"
        'view
        DVQuery(1) = "TABLE_TYPE = 'VIEW'" : DVSort(1) = "TABLE_SCHEMA, TABLE_NAME"
        'procedure
        DVQuery(2) = "" : DVSort(2) = "PROCEDURE_SCHEMA, PROCEDURE_NAME"

        ' Only lists that loaded get a filtered, sorted view. A retrieval failure above is
        ' swallowed, and its slot stays Nothing.
        For i As Integer = 0 To 2
            If bLoaded(i) = True Then
                dv(i) = New DataView(dtOleSch(i), DVQuery(i), DVSort(i), DataViewRowState.CurrentRows)
            End If
        Next i

        'return it back to the calling routine
        GetDBObjectLists = dv

    End Function


    ''' <summary>
    ''' Creates a visual relation between the two objects
    ''' </summary>
    ''' <param name="Relation">Engine.Schema.cRelation: The relationship to act upon.</param>
    ''' <remarks></remarks>
    Public Function CreateRelation(ByVal Relation As Engine.Schema.cRelation) As Engine.Common.IRelationObject _
                    Implements Engine.Common.ISQLDesignerGUI.CreateRelation
        Dim surfGraphics As Graphics
        Dim ui As uJoin = Nothing

        ' Check to ensure that both tables are persistent.
        If Not Relation.ChildTable.NonPersistentTable AndAlso Not Relation.ParentTable.NonPersistentTable Then

            ' A relation gets a join control only when both of its tables are persistent.
            ' Otherwise Nothing is returned.
            ui = New uJoin(Relation)

            surfGraphics = Me.pnl_Surface.CreateGraphics()

            ' The join is added to the surface before it is drawn on the surface graphics.
            Me.pnl_Surface.Controls.Add(ui)

            ui.Draw(surfGraphics)

            surfGraphics.Dispose()

        End If

        CreateRelation = ui

    End Function

    ''' <summary>
    ''' Creates a visual table on the surface based upon the details
    ''' given by the engine
    ''' </summary>
    ''' <param name="Table">Engine.Schema.cTable: The engine table information </param>
    ''' <remarks></remarks>
    Public Function CreateTable(ByVal Table As Engine.Schema.cTable) As Engine.Common.ITableObject _
            Implements Engine.Common.ISQLDesignerGUI.CreateTable
        Dim tblui As uTable = Nothing
        Dim idx As Integer

        'first check the table has been added to an engine table or not
        If Not Table.NonPersistentTable Then
            ' A table that already has a UI throws. A non-persistent table gets no UI and Nothing
            ' is returned.
            If Table.TableUI Is Nothing Then


                ' The control is added to the surface before Select and BringToFront run.
                ' Table.TableUI is assigned before RefreshNames, which is called through that
                ' property.
                tblui = New uTable(Table)

                'set the name on the table
                If UseFriendlyNamesInPanel Then
                    tblui.Text = Table.DisplayName
                Else
                    tblui.Text = Table.AliasName
                End If

                'get the sizes from the table
                Dim rect As Rectangle = Table.DrawLocation

                'if the width or height is less than zero use default size
                If rect.Equals(Rectangle.Empty) OrElse Not (rect.Top >= 0 AndAlso rect.Left >= 0 AndAlso rect.Width >= 0 AndAlso rect.Height >= 0) Then
                    'cascade the tables, offsetting each table by 30,30 from the previous one
                    idx = Table.Schema.Tables.IndexOf(Table) + 1
                    ' The index is one-based, so the first table lands at 30,30 and the third at
                    ' 90,90. A table not found in its schema gets IndexOf = -1, so idx is 0 and it
                    ' lands at 0,0.
                    tblui.Left = idx * 30
                    tblui.Top = idx * 30
                    tblui.Size = Me.DefaultTableSize

                Else
                    'set the location and size
                    tblui.Location = rect.Location
                    tblui.Size = rect.Size
                End If

                ' Images 4 and 3 of iml_Images are used for the minimized and normal states, so
                ' reordering the image list changes these icons.
                If Table.IsDrawnMinimized Then
                    tblui.Minimize()
                    tblui.pic_MinRest.Image = Me.iml_Images.Images.Item(4)
                Else
                    tblui.pic_MinRest.Image = Me.iml_Images.Images.Item(3)
                End If

                'add it to the control collection
                Me.pnl_Surface.Controls.Add(tblui)

                'activate it
                tblui.Select()

                'place in front of other tables (in case of overlapping)
                tblui.BringToFront()

                'assign it back to the engine class
                Table.TableUI = tblui

                'force the table ui to set by marking the names as required
                Table.TableUI.RefreshNames()

            Else
                Throw New InvalidOperationException("The table already has a UI assigned")
            End If
        End If

        CreateTable = tblui

    End Function

    <Browsable(False), DefaultValue(GetType(cSchemaPropertyBag), Nothing)> _
    Public Property SchemaPropertyBag As cSchemaPropertyBag
        Get
            ' The bag is taken from PropertyWindow on first read and cached. After that the cached
            ' bag is returned even if PropertyWindow changes, unless the PropertyWindow setter
            ' replaces it.
            If Me._schemaPropertyBag Is Nothing Then
                If Me.PropertyWindow IsNot Nothing Then
                    Me._schemaPropertyBag = Me.PropertyWindow.SchemaPropertyBag
                    Return Me._schemaPropertyBag
                Else
                    Return Nothing
                End If
            Else
                Return Me._schemaPropertyBag
            End If
        End Get
        Set(value As cSchemaPropertyBag)
            Me._schemaPropertyBag = value
        End Set
    End Property

    ''' <summary>
    ''' You can link an property window to the Schema Panel via either this property
    ''' or the ShowPropertyWindow property
    ''' </summary>
    <DefaultValue(GetType(uPropertyWindow), Nothing), _
     Description("If you have an external Property Window control, you can hook it up via this property")> _
    Public Property PropertyWindow() As uPropertyWindow
        Get
            Return Me._PropertyWindow
        End Get
        Set(ByVal value As uPropertyWindow)
            Me._PropertyWindow = value
            ' Assigning Nothing keeps the previously linked bag.
            If value IsNot Nothing Then
                Me.SchemaPropertyBag = Me._PropertyWindow.SchemaPropertyBag
            End If
        End Set
    End Property

    ''' <summary>
    ''' If True, the Schema Panel control will create its own property window, and handle its own
    ''' property window UI
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(True), _
     Description("Setting this to true will make the control create its own property window")> _
    Public Property ShowPropertyWindow() As Boolean
        Get
            Return _InternalPropertyWindow
        End Get
        Set(ByVal value As Boolean)
            ' Setting True a second time throws, because the window created by the first call is
            ' already assigned.
            If value = True Then
                'if no property window has yet been created then add one and receive an instance
                'of the new property window class, otherwise hold off
                If Me._PropertyWindow Is Nothing Then
                    Me._PropertyWindow = uPropertyWindow.AddInstanceTo(Me)
                Else
                    Throw New Exception("A property window has been assigned, please remove it and then set this property")
                End If
            Else
                'if an internal property window was created then...
                If Me._InternalPropertyWindow = True Then
                    'if there is currently a property window handler on the button then remove it before setting it null
                    '(so we dont cause an extra reference to prevent garbage collection
                    If Me._PropertyWindow IsNot Nothing Then
                        ' Only a window this control created for itself is removed. An external
                        ' window set through PropertyWindow is left in place.
                        Me._PropertyWindow.RemoveInstanceFrom(Me)
                        Me._PropertyWindow = Nothing 'from the button itself and from this procedure
                    End If
                End If
            End If
            'finally store the original request value
            Me._InternalPropertyWindow = value
        End Set
    End Property

    ''' <summary>
    ''' This provides a handle to the current object (table, relationship, field indicators)
    ''' within the UI context to allow cut and paste, property edits etc.
    ''' </summary>
    <Browsable(False)> _
    Public Property ActiveObject() As Object
        Get
            Return Me._ActiveObject
        End Get
        Set(ByVal Value As Object)
            ' ActiveObjectChanged is raised on every assignment, even when the same object is
            ' assigned again.
            Me._ActiveObject = Value
            Me.OnActiveObjectChanged()
        End Set
    End Property

    Public Property Schema() As Engine.Schema.cSchema Implements Engine.Common.ISQLDesignerGUI.Schema
        Get
            Return Me._Schema
        End Get
        Set(ByVal Value As Engine.Schema.cSchema)
            If Value Is Nothing Then
                If Not Me._Schema Is Nothing Then
                    ' CloseUI walks Me.Schema, so it has to run before the reference is replaced
                    ' with Nothing.
                    Me.CloseUI()
                End If
            End If
            Me._Schema = Value
        End Set
    End Property

    ''' <summary>
    ''' Defines whether the panel should use friendly names in place of alias names
    ''' when creating tables and elements. False by default.
    ''' </summary>
    ''' <remarks></remarks>
    <DefaultValue(False), Description("Determines whether table and field UI objects use display (friendly) names or alias names.")> _
    Public Property UseFriendlyNamesInPanel As Boolean
        Get
            Return Me._useFriendlyNamesInPanel
        End Get
        Set(ByVal value As Boolean)
            ' Names are refreshed only when the value actually changes.
            If Me._useFriendlyNamesInPanel <> value Then
                'set the property
                Me._useFriendlyNamesInPanel = value

                'refresh the names in the UI
                Me.RefreshNames()
            End If
        End Set
    End Property
    Private _useFriendlyNamesInPanel As Boolean

    Public Sub TileTables()
        Me.TileTables(10, 10)
    End Sub

    ''' <summary>
    ''' Tables are laid out in rows at DefaultTableSize, with ColSpacer and RowSpacer pixels between
    ''' them.
    ''' </summary>
    Public Sub TileTables(ByVal ColSpacer As Integer, ByVal RowSpacer As Integer)

        'first establish how many columns will fit the width
        Dim Cols As Integer = CInt(Math.Ceiling(pnl_Surface.Width / DefaultTableSize.Width))
        Dim SpaceLeft As Integer
        Dim ExcessWidth As Double

        'calculate how many columns will fit into the available space
        Cols = Cols - 1
        ' Worked example with the default 672 px surface and a 152 px table: Ceiling(672 / 152) =
        ' 5, less one gives 4 columns. SpaceLeft = 672 - 4 * (10 + 152) = 24. That is not
        ' negative, so 4 columns are kept.
        SpaceLeft = pnl_Surface.Width - (Cols * (ColSpacer + DefaultTableSize.Width))

        'if negative then we need to increase this back
        If SpaceLeft < 0 Then
            SpaceLeft = SpaceLeft * -1
            ExcessWidth = CDbl(SpaceLeft / DefaultTableSize.Width)
            Cols = Cols - CInt(Math.Ceiling(ExcessWidth))
        End If

        'carry out the tiling
        Dim CurCol, CurRow As Integer
        Dim ui As uTable
        Dim wasMin As Boolean

        For iIndex As Integer = 0 To _Schema.Tables.Count - 1

            ' Once a row holds Cols tables, the next table starts column 0 of a new row. Tables
            ' without a UI still take up a slot.
            If CurCol = Cols Then
                CurCol = 0
                CurRow = CurRow + 1
            End If

            ui = CType(Me._Schema.Tables.Item(iIndex).TableUI, uTable)
            If ui IsNot Nothing Then
                wasMin = ui.IsMinimized

                ' The size is applied while the table is not minimized, and the previous minimized
                ' state is put back afterwards.
                ui.IsMinimized = False

                ui.Size = DefaultTableSize

                ui.IsMinimized = wasMin
                ' The spacer is added once before each row and column as well as between them.
                ' With the defaults, column 0 sits at left 10 and column 1 at left 172. Row 1 sits
                ' at top 176 + 2 * 10 = 196.
                ui.Top = (CurRow * DefaultTableSize.Height) + ((CurRow + 1) * RowSpacer)
                ui.Left = (CurCol * DefaultTableSize.Width) + ((CurCol + 1) * ColSpacer)
            End If

            CurCol += 1

        Next

    End Sub

    Public Sub CascadeTables()
        Dim ui As uTable = Nothing
        'for each table
        For i As Integer = 0 To Me._Schema.Tables.Count - 1
            ' The previously placed table is deactivated before the next one is placed, so only
            ' one table is left active.
            If ui IsNot Nothing Then
                ui.SetInactive(False)
            End If
            ' Unlike CreateTable, the first table here goes to 0,0, the next to 30,30, and so on.
            ui = CType(Me._Schema.Tables.Item(i).TableUI, uTable)
            If ui IsNot Nothing Then
                'cascade the tables, so the first table goes at 0,0 : the next at 30,30 etc.
                ui.Left = i * 30
                ui.Top = i * 30
                ui.SetActive(False, False)
            End If
        Next
        ' The last table with a UI ends up active and focused, on top of the cascade.
        If ui IsNot Nothing Then
            ui.Focus()
        End If
    End Sub

    Public Sub RemoveTable(ByVal [Table] As Engine.Schema.cTable) Implements Engine.Common.ISQLDesignerGUI.RemoveTable

        ' The count is read before closing, so a value of 1 means this was the only table when the
        ' call began.
        Dim lastTableCount As Integer = [Table].Schema.Tables.Count

        'close the table
        [Table].TableUI.Close()

        'unset the active controls and object if it was the last table
        If lastTableCount = 1 Then
            Me.ActiveControl = Nothing
            Me.ActiveObject = Nothing
        End If

    End Sub

#End Region

    Private Sub uSchemaPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning Nothing raises ActiveObjectChanged when the control loads.
        Me.ActiveControl = Me.pnl_Surface
        Me.ActiveObject = Nothing
    End Sub

    'propagate the drag and drop events to allow the tables on to the control
    Private Sub pnl_Surface_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnl_Surface.DragEnter
        ' The surface fills the control and receives the drag events, so they are re-raised as
        ' this control's own events for the host.
        Me.OnDragEnter(e)
    End Sub
    Private Sub pnl_Surface_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnl_Surface.DragDrop
        Me.OnDragDrop(e)
    End Sub
    Private Sub pnl_Surface_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnl_Surface.DragOver
        Me.OnDragOver(e)
    End Sub
    Private Sub pnl_Surface_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl_Surface.DragLeave
        Me.OnDragLeave(e)
    End Sub

    ''' <summary>
    ''' AllowDrop is kept on the surface panel, the control that actually receives drops.
    ''' </summary>
    <DefaultValue(False)> _
    Public Overrides Property AllowDrop() As Boolean
        Get
            Return Me.pnl_Surface.AllowDrop
        End Get
        Set(ByVal value As Boolean)
            Me.pnl_Surface.AllowDrop = value
        End Set
    End Property


    Private Sub pnl_Surface_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles pnl_Surface.ControlAdded
        Me.OnControlAdded(e)
    End Sub

    Private Sub pnl_Surface_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles pnl_Surface.ControlRemoved
        ' Removal events are forwarded except while CloseUI has them suppressed.
        If Not _PreventControlRemovedEvent Then
            Me.OnControlRemoved(e)
        End If
    End Sub


    ' ReSharper disable once InconsistentNaming
    Public Function RaiseFieldContextMenuRequestEvent(tbl As Engine.Schema.cTable, ClickLocation As System.Drawing.Point) As Boolean
        ' ReSharper restore inconsistentNaming
        If FieldContextMenuRequestEvent IsNot Nothing Then
            ' FieldContextMenuRequestEvent is the delegate VB generates for the event. When it is
            ' Nothing there are no subscribers, and the method returns False.
            Dim args As New FieldContextMenuRequestMenuEventArgs(tbl, ClickLocation)
            RaiseEvent FieldContextMenuRequest(Me, args)
            Return args.Handled
        End If
        Return False
    End Function

    ''' <summary>
    ''' These are the arguments for the obsolete FieldContextMenuRequest event.
    ''' </summary>
    Public Class FieldContextMenuRequestMenuEventArgs
        Inherits EventArgs

        Private _tbl As Engine.Schema.cTable

        Private _pt As Point
        Private _handled As Boolean

        Public Sub New(tbl As Engine.Schema.cTable, ClickLocation As Point)
            _tbl = tbl
            _pt = ClickLocation
        End Sub

        Public ReadOnly Property Table As Engine.Schema.cTable
            Get
                Return _tbl
            End Get
        End Property

        Public ReadOnly Property TableUI As uTable
            Get
                If _tbl IsNot Nothing Then Return CType(_tbl.TableUI, uTable)
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Field As Engine.Schema.cField
            Get
                ' Field reads the table's currently selected field when it is accessed, not at the
                ' moment the event was raised.
                If TableUI IsNot Nothing Then Return TableUI.SelectedField
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Location As Point
            Get
                Return _pt
            End Get
        End Property

        Public Property Handled As Boolean
            Get
                Return _handled
            End Get
            Set(ByVal value As Boolean)
                _handled = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Handlers set Handled to tell the raiser that they supplied the menu. With no subscribers the
    ''' raise methods return False.
    ''' </summary>
    Public Class SchemaElementContextMenuRequestEventArgs
        Inherits SchemaElementMouseEventArgs

        Public Sub New(tbl As Engine.Schema.cTable, ClickLocation As Point)
            MyBase.New(tbl, ClickLocation)
        End Sub

        Public Sub New(fld As Engine.Schema.cField, ClickLocation As Point)
            MyBase.New(fld, ClickLocation)
        End Sub

        Public Sub New(rel As Engine.Schema.cRelation, ClickLocation As Point)
            MyBase.New(rel, ClickLocation)
        End Sub

        Private _handled As Boolean

        Public Property Handled As Boolean
            Get
                Return _handled
            End Get
            Set(ByVal value As Boolean)
                _handled = value
            End Set
        End Property
    End Class

    ' ReSharper disable once InconsistentNaming
    Public Function RaiseSchemaElementContextMenuRequestEvent(tbl As Engine.Schema.cTable, ClickLocation As System.Drawing.Point) As Boolean
        ' ReSharper restore inconsistentNaming
        Dim args As SchemaElementContextMenuRequestEventArgs
        If SchemaElementContextMenuRequestEvent IsNot Nothing Then
            args = New SchemaElementContextMenuRequestEventArgs(tbl, ClickLocation)
            RaiseEvent SchemaElementContextMenuRequest(Me, args)
            Return args.Handled
        End If
        Return False
    End Function

    ' ReSharper disable once InconsistentNaming
    Public Function RaiseSchemaElementContextMenuRequestEvent(rel As Engine.Schema.cRelation, ClickLocation As System.Drawing.Point) As Boolean
        ' ReSharper restore inconsistentNaming
        Dim args As SchemaElementContextMenuRequestEventArgs
        If SchemaElementContextMenuRequestEvent IsNot Nothing Then
            args = New SchemaElementContextMenuRequestEventArgs(rel, ClickLocation)
            RaiseEvent SchemaElementContextMenuRequest(Me, args)
            Return args.Handled
        End If
        Return False
    End Function

    Public Function RaiseSchemaElementContextMenuRequestEvent(ByVal fld As Engine.Schema.cField, ClickLocation As System.Drawing.Point) As Boolean
        Dim args As SchemaElementContextMenuRequestEventArgs
        If SchemaElementContextMenuRequestEvent IsNot Nothing Then
            args = New SchemaElementContextMenuRequestEventArgs(fld, ClickLocation)
            RaiseEvent SchemaElementContextMenuRequest(Me, args)
            Return args.Handled
        End If
        Return False
    End Function

    Public Sub RaiseSchemaElementMouseHoverEvent(Location As System.Drawing.Point)
        Dim args As SchemaElementMouseEventArgs
        If SchemaElementMouseHoverEvent IsNot Nothing Then
            args = New SchemaElementMouseEventArgs(Location)
            RaiseEvent SchemaElementMouseHover(Me, args)
        End If
    End Sub

    Public Sub RaiseSchemaElementMouseHoverEvent(tbl As Engine.Schema.cTable, Location As System.Drawing.Point)
        Dim args As SchemaElementMouseEventArgs
        If SchemaElementMouseHoverEvent IsNot Nothing Then
            args = New SchemaElementMouseEventArgs(tbl, Location)
            RaiseEvent SchemaElementMouseHover(Me, args)
        End If
    End Sub

    Public Sub RaiseSchemaElementMouseHoverEvent(rel As Engine.Schema.cRelation, Location As System.Drawing.Point)
        Dim args As SchemaElementMouseEventArgs
        If SchemaElementMouseHoverEvent IsNot Nothing Then
            args = New SchemaElementMouseEventArgs(rel, Location)
            RaiseEvent SchemaElementMouseHover(Me, args)
        End If
    End Sub

    Public Sub RaiseSchemaElementMouseHoverEvent(fld As Engine.Schema.cField, Location As System.Drawing.Point)
        Dim args As SchemaElementMouseEventArgs
        If SchemaElementMouseHoverEvent IsNot Nothing Then
            args = New SchemaElementMouseEventArgs(fld, Location)
            RaiseEvent SchemaElementMouseHover(Me, args)
        End If
    End Sub

    <Category("Behavior")>
    <Description("When true prevents editing of query, while allowing scrolling and hover events.")>
    <DefaultValue(False)>
    Public Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(value As Boolean)
            _ReadOnly = value
        End Set
    End Property

    Private _ReadOnly As Boolean

    Public Delegate Sub FieldContextMenuRequestEventHandler(sender As Object, e As FieldContextMenuRequestMenuEventArgs)

    Public Delegate Sub SchemaElementContextMenuRequestEventHandler(sender As Object, e As SchemaElementContextMenuRequestEventArgs)

    Public Delegate Sub SchemaElementMouseHoverEventHandler(sender As Object, e As SchemaElementMouseEventArgs)

    ''' <summary>
    ''' This carries at most one of a table, a field or a relation, depending on the constructor
    ''' used.
    ''' </summary>
    Public Class SchemaElementMouseEventArgs
        Inherits EventArgs

        Public ReadOnly Property Table As Engine.Schema.cTable
            Get
                Return _tbl
            End Get
        End Property

        Public ReadOnly Property TableUI As uTable
            Get
                ' For a field event, TableUI falls back to the UI of the field's own table.
                If _tbl IsNot Nothing Then Return CType(_tbl.TableUI, uTable)
                If _fld IsNot Nothing AndAlso _fld.Table IsNot Nothing Then Return CType(_fld.Table.TableUI, uTable)
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Field As Engine.Schema.cField
            Get
                Return _fld
            End Get
        End Property

        Public ReadOnly Property Relation As Engine.Schema.cRelation
            Get
                Return _rel
            End Get
        End Property


        Public ReadOnly Property RelationUI As uJoin
            Get
                If _rel IsNot Nothing Then Return CType(_rel.RelationUI, uJoin)
                Return Nothing
            End Get
        End Property


        Public ReadOnly Property ClickLocation As Point
            Get
                ' _pt holds screen coordinates. They are converted to the table's client space
                ' first, then the relation's, and are returned unchanged if there is neither.
                If TableUI IsNot Nothing Then Return TableUI.PointToClient(_pt)
                If RelationUI IsNot Nothing Then Return RelationUI.PointToClient(_pt)
                Return _pt
            End Get
        End Property

        Public ReadOnly Property ScreenClickLocation As Point
            Get
                Return _pt
            End Get
        End Property

        Private _tbl As Engine.Schema.cTable
        Private _fld As Engine.Schema.cField
        Private _rel As Engine.Schema.cRelation
        Private _pt As Point

        Public Sub New(tbl As Engine.Schema.cTable, ByVal Location As Point)
            _tbl = tbl
            _pt = Location
        End Sub

        Public Sub New(fld As Engine.Schema.cField, ByVal Location As Point)
            _fld = fld
            _pt = Location
        End Sub

        Public Sub New(rel As Engine.Schema.cRelation, ByVal Location As Point)
            _rel = rel
            _pt = Location
        End Sub

        ''' <summary>
        ''' This overload carries no element, so Table, Field, Relation and their UI properties are
        ''' all Nothing.
        ''' </summary>
        Public Sub New(ByVal Location As Point)
            _pt = Location
        End Sub

    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class TableUISettings

        ''' <summary>
        ''' Empty colors are replaced with their defaults on first read, and the default is then
        ''' stored in the field.
        ''' </summary>
        Dim _InactiveCaptionBG, _ActiveCaptionBG, _InactiveCaptionFG, _ActiveCaptionFG As Color
        Dim _FieldListBG, _FieldListFG, _FieldListDragEnterBG As Color
        Dim _CaptionFont As Font, _CaptionHeight As Integer


        <Description("The background color for the inactive captions.")> _
        Public Property InactiveCaptionBG() As Color
            Get
                'assign if the field was empty
                If _InactiveCaptionBG.IsEmpty = True Then _InactiveCaptionBG = SystemColors.InactiveCaption
                Return _InactiveCaptionBG
            End Get
            Set(ByVal value As Color)
                _InactiveCaptionBG = value
            End Set
        End Property

        ''' <summary>
        ''' These ShouldSerialize methods keep the designer from writing values that equal the
        ''' defaults.
        ''' </summary>
        Private Function ShouldSerializeInactiveCaptionBG() As Boolean
            'dont save if it is the system default
            Return Not (_InactiveCaptionBG = SystemColors.InactiveCaption)
        End Function

        <Description("The background color for the active captions.")> _
        Public Property ActiveCaptionBG() As Color
            Get
                'assign if the field was empty
                If _ActiveCaptionBG.IsEmpty = True Then _ActiveCaptionBG = SystemColors.ActiveCaption
                Return _ActiveCaptionBG
            End Get
            Set(ByVal value As Color)
                _ActiveCaptionBG = value
            End Set
        End Property

        Private Function ShouldSerializeActiveCaptionBG() As Boolean
            'dont save if it is the system default
            Return Not (_ActiveCaptionBG = SystemColors.ActiveCaption)
        End Function


        <Description("The text color for the inactive captions.")> _
        Public Property InactiveCaptionFG() As Color
            Get
                'assign if the field was empty
                If _InactiveCaptionFG.IsEmpty = True Then _InactiveCaptionFG = SystemColors.InactiveCaptionText
                Return _InactiveCaptionFG
            End Get
            Set(ByVal value As Color)
                _InactiveCaptionFG = value
            End Set
        End Property

        Private Function ShouldSerializeInactiveCaptionFG() As Boolean
            'dont save if it is the system default
            Return Not (_InactiveCaptionFG = SystemColors.InactiveCaptionText)
        End Function

        <Description("The text color for the active captions.")> _
        Public Property ActiveCaptionFG() As Color
            Get
                'assign if the field was empty
                If _ActiveCaptionFG.IsEmpty = True Then _ActiveCaptionFG = SystemColors.ActiveCaptionText
                Return _ActiveCaptionFG
            End Get
            Set(ByVal value As Color)
                _ActiveCaptionFG = value
            End Set
        End Property

        Private Function ShouldSerializeActiveCaptionFG() As Boolean
            'dont save if it is the system default
            Return Not (_ActiveCaptionFG = SystemColors.ActiveCaptionText)
        End Function

        <Description("The standard background color for the field listboxs.")> _
        Public Property FieldListBG() As Color
            Get
                'assign if the field was empty
                If _FieldListBG.IsEmpty = True Then _FieldListBG = SystemColors.Window
                Return _FieldListBG
            End Get
            Set(ByVal value As Color)
                _FieldListBG = value
            End Set
        End Property

        Private Function ShouldSerializeFieldListBG() As Boolean
            'dont save if it is the system default
            Return Not (_FieldListBG = SystemColors.Window)
        End Function

        <Description("The background color for the field listboxes when a field is being dragged over (when creating a relationship).")> _
        Public Property FieldListDragEnterBG() As Color
            Get
                'assign if the field was empty
                If _FieldListDragEnterBG.IsEmpty = True Then _FieldListDragEnterBG = Color.LightYellow
                Return _FieldListDragEnterBG
            End Get
            Set(ByVal value As Color)
                _FieldListDragEnterBG = value
            End Set
        End Property

        Private Function ShouldSerializeFieldListDragEnterBG() As Boolean
            'dont save if it is the default
            Return Not (_FieldListDragEnterBG = Color.LightYellow)
        End Function

        <Description("The foreground color for the field listboxes.")> _
        Public Property FieldListFG() As Color
            Get
                'assign if the field was empty
                If _FieldListFG.IsEmpty = True Then _FieldListFG = Color.Black
                Return _FieldListFG
            End Get
            Set(ByVal value As Color)
                _FieldListFG = value
            End Set
        End Property

        Private Function ShouldSerializeFieldListFG() As Boolean
            'dont save if it is the default
            Return Not (_FieldListFG = Color.Black)
        End Function

        <Description("The font for the table caption.")> _
        Public Property CaptionFont() As Font
            Get
                'return the customer set font or the default one
                If _CaptionFont Is Nothing Then _CaptionFont = _DefaultCaptionFont
                Return _CaptionFont
            End Get
            Set(ByVal value As Font)
                _CaptionFont = value
            End Set
        End Property

        ''' <summary>
        ''' This compares references, so an equal-looking Font that is a different instance is still
        ''' serialized.
        ''' </summary>
        Private Function ShouldSerializeCaptionFont() As Boolean
            'if this is the default then don't save it (the same reference)
            Return Not (CaptionFont Is _DefaultCaptionFont)
        End Function

        ''' <summary>
        ''' Any value of zero or less reads back as 18.
        ''' </summary>
        <Description("The height of the table caption.")> _
        Public Property CaptionHeight() As Integer
            Get
                'set the header height if its not specified
                If _CaptionHeight <= 0 Then _CaptionHeight = 18
                Return _CaptionHeight
            End Get
            Set(ByVal value As Integer)
                _CaptionHeight = value
            End Set
        End Property

        Private Function ShouldSerializeCaptionHeight() As Boolean
            'don't save if this is the default value
            Return Not (CaptionHeight = 18)
        End Function

        ''' <summary>
        ''' Field initializers run before the Sub New body, so _CaptionFont receives a non-null
        ''' font.
        ''' </summary>
        Private _DefaultCaptionFont As New Font("Microsoft Sans Serif", 9, FontStyle.Bold, GraphicsUnit.Point, 0)

        Sub New()
            _CaptionFont = _DefaultCaptionFont
        End Sub

        ''' <summary>
        ''' This text appears on the collapsed row of the property grid.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "Table UI Properties"
        End Function
    End Class

End Class
