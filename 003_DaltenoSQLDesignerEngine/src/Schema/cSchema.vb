Option Strict On
Imports Dalteno.SQLDesigner.Engine.Query
Imports System.Data
Imports System.IO
Imports System.Xml
Imports Dalteno.SQLDesigner.Engine.Exceptions
Imports System.Text
Imports System.ComponentModel
Namespace Schema

	''' <summary>
	''' Represents a SQLDesigner Schema
	''' </summary>
	''' <remarks>
	''' Maintains data and structure for manipulating DBMS Schemas.  
	'''      Exposes a reference to the internal ADO.NET DataSet - Directly 
	'''          manipulating the dataset schema is strongly discouraged.
	''' Maintains information for generating SQL queries (select only).
	''' Provides information to the SQLDesigner UI for Schema manipulation.
	''' </remarks>


	Public Class cSchema
		'' The intrinsic wrapped dataset object
		Private _DSet As DataSet

		'' A localized View of the Connection String, set at runtime.
		Private _ConnString As String
		'' A collection of table objects.
		Private _tables As cTables
		'' A collection of comparison types
		Private _comparisonTypes As cComparisonTypes
		'' A collection of value functions for this instance of the schema
		Private _ValueFunctions As cValueFunctionList
		'' A reference to the GUI component.
		Private _GUI As Common.ISQLDesignerGUI
		'' Global settings loaded flag
		Private _globalSettingsLoaded As Boolean

		'' A flag as to whether we have had a modified condition which requires a save.
		Private _dirty As Boolean
		'' The file name from which this schema was loaded.
		Private _schemaFileName As String
		Private _ImportingDataSet As Boolean
		''Local Extended Properties
		Private _ExtProps As Common.SchemaExtendedProperties
		''Tag Property
		Private _tag As Object
		Private Shared _globalChangesAllowed As Boolean
		Private Shared _globalSettingsFilePath As String
		Private Shared _databaseEscapableChars() As Char
		Private Shared _databasePatternMatchChars() As Char
		Private Shared _databaseDateDelimiterChar As Char
		Private Shared _databaseEscapeChar() As Char
		Private Shared _databaseTokenDelimiterCharLeft As Char
		Private Shared _databaseTokenDelimiterCharRight As Char
		Private Shared _databaseTopLimitSpecification As Common.TopLimitSpecificationTypes
		Private Shared _databaseRequiresJoinGrouping As Boolean
		Private Shared _databaseUsesASInColumnAlias As Boolean
		Private Shared _databaseEngineType As Common.DatabaseEngineTypes
		Private Shared _databasedateFormat As String
		Private Shared _databasetimeFormat As String
		Private Shared _databasebooleanTrueformat As String
		Private Shared _databasebooleanFalseformat As String
		Private Shared _databaseEscapeCharType As Common.DatabaseEscapeCharTypes
		Private Shared _regexLib As cRegExLib
		Private Shared _AvailableSingleEditors() As String
		Private Shared _AvailableListEditors() As String

		Public Event SchemaQueryObjectNeeded(ByVal Schema As cSchema, ByRef e As Common.SchemaQueryObjectNeededEventInfo)
		Public Event SchemaQueryExecutionNeeded(ByVal Schema As cSchema, ByRef e As Common.SchemaQueryExecutionEventInfo)
		Public Event GlobalSettings(ByVal sender As cSchema, ByRef e As Common.GlobalSettingsEventArgs)
		Public Event SchemaNeedsSavingChanged(ByVal sender As cSchema, ByVal NeedsSaving As Boolean)
		Public Event SchemaAddDBObjects(ByVal Schema As cSchema)
		Public Event SchemaDefinitionChanged As EventHandler
		Public Event SchemaTableAdded As EventHandler
		Public Event SchemaTableRemoved As EventHandler
		Public Event MissingFieldNeeded(ByVal sender As Object, ByVal e As MissingFieldNeededEventArgs)

#Region "Initialization"

		''' <overloads>
		''' Creates a new cSchema object.
		''' </overloads>
		''' ----------------------------------------------------------------------
		''' <summary>
		''' Creates a new cSchema object from an XML Schema serialized from an existing cSchema.
		''' </summary>
		''' <param name="SchemaFileName"></param>
		''' <param name="SchemaFilePath"></param>
		''' <remarks></remarks>
		''' ----------------------------------------------------------------------
		Public Sub New(ByVal SchemaFileName As String, ByVal SchemaFilePath As String)
			Me.New(SchemaFileName, SchemaFilePath, Nothing)
		End Sub

		''' <summary>
		''' Creates a new cSchema object from an XML Schema serialized from an existing cSchema.
		''' </summary>
		''' <param name="XMLSchemaInfo">XML Schema Info to create this schema from.</param>
		''' <remarks></remarks>
		'''------------------------------------------------------
		Public Sub New(ByVal XMLSchemaInfo As String)
			Me.MainXMLParse(XMLSchemaInfo)
		End Sub

		''' <summary>
		''' Creates a new cSchema object.
		''' </summary>
		''' <remarks>Does not attach a GUI!</remarks>
		'''------------------------------------------------------
		Public Sub New()
			' The new dataset is named "New Schema", which becomes the initial SchemaName.
			Me.New(New DataSet("New Schema"), Nothing)
		End Sub


		''' <summary>
		''' Creates a new Schema wrapping the supplied ADO.NET Dataset.
		''' </summary>
		''' <param name="DSet">A DataSet to wrap with schema information.</param>
		''' <remarks></remarks>
		Public Sub New(ByVal DSet As DataSet, ByVal GUI As Common.ISQLDesignerGUI)

			'' Store a handle to the GUI control instance
			Me._GUI = GUI

			If DSet IsNot Nothing Then
				Me._DSet = DSet

				'Perform common initialization.
				Me.CommonInit()

				' CommonInit creates _tables, so this call must come after it.
				Me._tables.Add(Me._DSet)

			Else
				Throw New ArgumentNullException("DSet")
			End If
		End Sub

		''' <summary>
		''' Opens a schema from an XML Schema serialized from an existing cSchema.
		''' </summary>
		''' <param name="SchemaFileName"></param>
		''' <param name="SchemaFilePath"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal SchemaFileName As String, ByVal SchemaFilePath As String, ByVal GUI As Common.ISQLDesignerGUI)
			Dim doc As XmlDocument

			'' Store a handle to the GUI control instance
			Me._GUI = GUI

			'Validate path information

			If File.Exists(Path.Combine(SchemaFilePath, SchemaFileName)) Then
				Try

					doc = New XmlDocument
					doc.Load(Path.Combine(SchemaFilePath, SchemaFileName))

					' This is set before parsing, to the combined full path.
					Me.SchemaFileName = Path.Combine(SchemaFilePath, SchemaFileName)

					Me.MainXMLParse(doc)
				Catch ex As Exception
					' Any failure, including the ArgumentException from parsing, is wrapped in
					' InvalidOperationException.
					Throw New InvalidOperationException("Unable to load Valid XML from supplied file information.", ex)
				End Try
			Else
				Throw New FileNotFoundException("Unable to create schema, File not found.", Path.Combine(SchemaFilePath, SchemaFileName))
			End If
		End Sub

		''' <summary>
		''' Opens a schema from an XML Schema serialized from an existing cSchema.
		''' </summary>
		''' <param name="XMLSchemaInfo"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal XMLSchemaInfo As String, ByVal GUI As Common.ISQLDesignerGUI)
			'' Store a handle to the GUI control instance
			Me._GUI = GUI
			Me.MainXMLParse(XMLSchemaInfo)
		End Sub

		''' <summary>
		''' Returns the data set to be cleaned so it sends only primitives.
		''' </summary>
		''' <param name="ds"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Shared Function GetCleanDataset(ByVal ds As DataSet) As DataSet
			Dim cleanDs As DataSet
			' Clone copies the structure and extended properties but no rows. The object
			' references stored under cSchema, cTable, cField and cRelation are removed so only
			' primitive values are written with the schema; removing an absent key does nothing.
			' Walking each table's ChildRelations reaches every relation exactly once.
			cleanDs = ds.Clone

			cleanDs.ExtendedProperties.Remove("cSchema")

			For Each tbl As DataTable In cleanDs.Tables
				tbl.ExtendedProperties.Remove("cTable")

				For Each col As DataColumn In tbl.Columns
					col.ExtendedProperties.Remove("cField")
				Next

				For Each rel As DataRelation In tbl.ChildRelations
					rel.ExtendedProperties.Remove("cRelation")
				Next
			Next

			Return cleanDs
		End Function

		''' <summary>
		''' Initializes the schema dataset from a valid XSD Schema string.
		''' </summary>
		''' <param name="XSDSchema">the string containing the valid XSD Schema for the dataset.</param>
		''' <remarks></remarks>
		Private Sub InitFromXSD(ByVal XSDSchema As String)
			If Len(XSDSchema) > 0 Then
				Dim xsdStream As System.IO.MemoryStream
				Try
					' Encoding.Default is the system ANSI code page; characters it cannot
					' represent do not survive the trip into the stream.
					xsdStream = New MemoryStream(System.Text.Encoding.Default.GetBytes(XSDSchema))
					Me.InitFromXSD(CType(xsdStream, System.IO.Stream))

					xsdStream.Close()
					xsdStream = Nothing
				Catch ex As Exception
					Throw New ArgumentException("Unable to successfully parse a valid XSD Dataset schema from the supplied String.", ex)
				End Try
			Else
				Throw New ArgumentException("A schema cannot be constructed from an empty string.")
			End If
		End Sub

		''' <summary>
		''' Initializes the schema dataset from a valid XSD Schema string.
		''' </summary>
		''' <param name="Stream">the stream containing the valid XSD Schema for the dataset.</param>
		''' <remarks></remarks>
		Private Sub InitFromXSD(ByVal Stream As Stream)
			If Stream IsNot Nothing Then
				If Me._DSet IsNot Nothing Then
					'' Free any existing resources.
					Me._DSet.Dispose()
				End If

				' Any earlier dataset is disposed and replaced. ReadXmlSchema gives structure
				' only, with extended properties read back as strings.
				Me._DSet = New DataSet

				'We are probably deserializing from text now.
				'We would need to issue an unserialize normally to get the query information.
				Call Me._DSet.ReadXmlSchema(Stream)

				'Perform common initialization.
				Me.CommonInit()

				Me._tables.Add(Me._DSet)

			Else
				Throw New ArgumentException("Unable to successfully parse a valid XSD Dataset schema from the supplied Stream.")
			End If
		End Sub


		''' <summary>
		''' Initializes common information for a newly initialized Table.
		''' </summary>
		''' <remarks></remarks>
		Private Sub CommonInit()

			' PropertyCollection.Add throws on an existing key, so any earlier back-reference is
			' removed first. The key then ties this dataset to this cSchema instance.
			If Me._DSet.ExtendedProperties.Contains("cSchema") Then
				Me._DSet.ExtendedProperties.Remove("cSchema")
			End If

			Me._DSet.ExtendedProperties.Add("cSchema", Me)

			' A fresh table collection is created on every call, dropping any wrappers built for a
			' previous dataset.
			Me._tables = New cTables(Me._DSet)
			Me._ExtProps = New Common.SchemaExtendedProperties(Me._DSet.ExtendedProperties, Me)

		End Sub

		''' <overloads>Performs the primary effort for parsing XML to initialize this schema.</overloads>
		''' <summary>Parse an XML string to configure the schema.</summary>
		''' <param name="XMLString">
		''' A string containing the XML Schema for the dataset
		''' </param>
		''' <remarks></remarks>
		Private Sub MainXMLParse(ByRef XMLString As String)
			Dim xmlDoc As XmlDocument

			' Len of Nothing is 0, so a Nothing string is rejected here as well.
			If Len(XMLString) > 0 Then

				Try
					xmlDoc = New XmlDocument
					xmlDoc.LoadXml(XMLString)

					Me.MainXMLParse(xmlDoc)

				Catch ex As Exception
					' Errors from the document overload are wrapped again, so the InnerException
					' may itself be an ArgumentException.
					Throw New ArgumentException("Unable to successfully parse valid XML for building the schema. See InnerException Info for more details.", ex)
				Finally
					xmlDoc = Nothing
				End Try
			Else
				Throw New ArgumentException("Schema construction failed. Parameter must contain a valid XML Schema generated " & _
					"from SQLDesigner, or, a stanrard XSD Schema serialized from an ADO Dataset.", "XMLSchemaInfo")
			End If
		End Sub


		''' <summary>Parse an XML string to configure the schema.</summary>
		''' <param name="XMLDoc">
		''' An XMLDoc containing the XML Schema for the dataset
		''' </param>
		''' <remarks></remarks>
		Private Sub MainXMLParse(ByRef XMLDoc As XmlDocument)
			If XMLDoc IsNot Nothing Then
				Dim xmlSchemaChildNode As XmlNode
				Dim xmlSchemaChildNodeList As XmlNodeList

				xmlSchemaChildNodeList = XMLDoc.ChildNodes
				Dim position As Int32 = 0
				' A valid document has one root element, optionally preceded by an XML
				' declaration, giving a count of 1, or 2 with position 1. Any other top-level
				' node, such as a comment, changes the count and is rejected below.
				If xmlSchemaChildNodeList.Count = 2 _
				 AndAlso xmlSchemaChildNodeList(0).NodeType = XmlNodeType.XmlDeclaration Then
					position = 1
				End If

				If xmlSchemaChildNodeList.Count = 1 OrElse (xmlSchemaChildNodeList.Count = 2 AndAlso position = 1) Then


					' Only the children of the root element are scanned; the root's own name is
					' not checked.
					xmlSchemaChildNodeList = XMLDoc.ChildNodes(position).ChildNodes
					For Each xmlSchemaChildNode In xmlSchemaChildNodeList
						Select Case LCase(xmlSchemaChildNode.LocalName)
							Case "schema"
								If xmlSchemaChildNode.HasChildNodes Then
									' The whole document text, not just this node, is handed to
									' the XSD reader. The scan goes on to the schema's own
									' comparison types that follow it.
									Me.InitFromXSD(XMLDoc.OuterXml)
								End If

							Case "sqldesignerschema"
								' Each InitFromXSD call replaces any dataset and table collection
								' built earlier in this loop.
								Me.InitFromXSD(xmlSchemaChildNode.OuterXml)

							Case "customcomparisontypes"
								For Each ctn As XmlNode In xmlSchemaChildNode
									' ComparisonTypes loads global settings on first use. Reading
									' custom types here can therefore raise the GlobalSettings
									' event, or throw when no settings are made available.
									Me.ComparisonTypes.Add(ctn)
								Next
						End Select
					Next xmlSchemaChildNode
				Else
					Throw New ArgumentException($"Unable to successfully parse valid XML for building the schema. A valid schema file has 1 main node and an optional XmlDeclaration (which must be the first line in the file). The supplied file has {XMLDoc.ChildNodes.Count} nodes (including any declarations).")
				End If
			Else
				Throw New ArgumentException("Unable to successfully parse valid XML for building the schema. The supplied XMLDocument was empty.")
			End If
		End Sub


#End Region

		Public Function AddNonPersistentTable(ByVal table As DataTable) As cTable
			' Both keys are added with Add, which throws if the table already carries either key,
			' so a table can be passed here only once.
			table.ExtendedProperties.Add("cSchema", Me)
			table.ExtendedProperties.Add("NonPersistentTable", True)
			Dim ctable As New cTable(table, False)
			Me._tables.Add(ctable)
			' A DataTable can belong to only one DataSet. A table owned elsewhere is therefore
			' cloned into _DSet, while the returned cTable wraps the table that was passed in.
			If table.DataSet Is Nothing Then
				Me._DSet.Tables.Add(table)
			Else
				Me._DSet.Tables.Add(table.Clone)
			End If
			Return ctable
		End Function

		''' <summary>
		''' Imports all the tables from an existing DataSet into the current schema.
		''' </summary>
		''' <param name="DataSetToImport">The DataSet to import DataTables from into this schema.</param>
		Public Sub ImportDataSetTables(ByVal DataSetToImport As System.Data.DataSet)
			Try
				Me._ImportingDataSet = True
				' Every table here belongs to DataSetToImport, so ImportTable works on clones.
				' This collection is therefore not modified while it is enumerated.
				For Each tbl As System.Data.DataTable In DataSetToImport.Tables
					ImportTable(tbl)
				Next
			Finally
				' This is raised in Finally, so listeners hear about the tables already added even
				' when an import fails part way.
				RaiseEvent SchemaTableAdded(Me, New EventArgs)
				Me._ImportingDataSet = False
			End Try

		End Sub

		Public Function ImportTable(ByVal DataTableToImport As DataTable) As cTable
			Return ImportTable(DataTableToImport, True)
		End Function

		''' <summary>
		''' Imports a table from an existing DataTable into the current schema.
		''' </summary>
		''' <param name="DataTableToImport">The DataTable to import into this schema.</param>
		Public Function ImportTable(ByVal DataTableToImport As DataTable, ByVal CreateGUI As Boolean) As cTable
			Dim tb As cTable
			Dim originalName As String

			Dim tbl As DataTable
			' A table already in a DataSet cannot be added to another, so in that case a
			' structure-only Clone is used. A detached table is used as passed and may be renamed
			' below.
			If DataTableToImport.DataSet Is Nothing Then
				tbl = DataTableToImport
			Else
				tbl = CType(DataTableToImport.Clone, DataTable)
			End If

			originalName = tbl.TableName

			For Each t As cTable In Me.Tables
				If t.AliasName = tbl.TableName Then
					' Only the first clash is handled, and the new name is not checked again.
					' Importing "Orders" into a schema with 3 tables, one of them aliased
					' "Orders", gives "Orders_3".
					tbl.TableName = tbl.TableName & "_" & Me.Tables.Count
					Exit For
				End If
			Next

			Me._DSet.Tables.Add(tbl)
			tb = New cTable(tbl, CreateGUI)

			Me._tables.Add(tb)

			' ActualTableName keeps the name from before any rename.
			tb.ActualTableName = originalName

			If tbl.ExtendedProperties.Contains("TableSourceSQL") Then
				tb.TableType = Common.tableTypes.Query
			End If

			' During ImportDataSetTables the per-table event is suppressed; that method raises it
			' once at the end.
			If Me._ImportingDataSet = False Then
				RaiseEvent SchemaTableAdded(Me, New EventArgs)
			End If

			Return tb
		End Function

		Public Function GlobalSettingsLoaded() As Boolean
			Dim isloaded As Boolean = False
			' The loaded flag is per instance, while the settings file path and the regular
			' expression library are shared by all schemas.
			If Me._globalSettingsLoaded Then
				isloaded = True
			Else
				If cSchema._globalSettingsFilePath IsNot Nothing AndAlso cSchema._globalSettingsFilePath.Length > 0 Then
					If File.Exists(cSchema._globalSettingsFilePath) Then
						' The full path is passed as FileName with an empty FilePath;
						' Path.Combine(String.Empty, x) returns x unchanged.
						Me.LoadGlobalSettings(cSchema._globalSettingsFilePath, String.Empty, False)
						' isloaded becomes True once loading was attempted. If the document had no
						' children under GlobalSettings, _globalSettingsLoaded stays False and the
						' next call loads again.
						isloaded = True
					Else
						Throw New FileNotFoundException($"The global settings file could not be found at '{cSchema._globalSettingsFilePath}'.")
					End If
				Else
					' With no settings file path, the host is asked through the GlobalSettings
					' event. A handler must leave SettingsInfo as a string, and an empty string
					' means nothing was supplied.
					Dim e As New Common.GlobalSettingsEventArgs
					e.Operation = Common.OperationType.Load
					e.SettingsInfo = String.Empty

					RaiseEvent GlobalSettings(Me, e)
					If e.SettingsInfo.Length > 0 Then
						Select Case e.SettingsSource
							Case Common.InfoLocation.ByFile
								If File.Exists(e.SettingsInfo) Then
									Me.LoadGlobalSettings(e.SettingsInfo, String.Empty, False)
									isloaded = True
								Else
									Throw New FileNotFoundException(
										$"The SQLDesigner global settings file could not be found at the specified location of '{e.SettingsInfo}'.")
								End If
							Case Common.InfoLocation.ByString
								Me.LoadGlobalSettings(e.SettingsInfo, False)
								isloaded = True
						End Select
					End If
					' This is also reached when SettingsSource is neither ByFile nor ByString.
					If Not isloaded Then
						Throw New InvalidOperationException("Cannot proceed with operation. SQLDesigner Global Settings were not made available in response to the GlobalSettingsEvent.")
					End If
				End If
			End If
			Return isloaded
		End Function

		''' <summary>
		'''  Removes all Event Handlers to this Schema Object.
		''' </summary>
		Public Sub Close()
			'GUI handling object normally sets to nothing and raises it's own closed event.
			If Me.SchemaQueryObjectNeededEvent IsNot Nothing Then Me.SchemaQueryObjectNeededEvent = Nothing
			' Setting a backing delegate to Nothing drops every handler of that event.
			' SchemaAddDBObjects and SchemaDefinitionChanged are not cleared here.
			If Me.SchemaQueryExecutionNeededEvent IsNot Nothing Then Me.SchemaQueryExecutionNeededEvent = Nothing
			If Me.GlobalSettingsEvent IsNot Nothing Then Me.GlobalSettingsEvent = Nothing
			If Me.MissingFieldNeededEvent IsNot Nothing Then Me.MissingFieldNeededEvent = Nothing


			'Properties
			If Me.SchemaNeedsSavingChangedEvent IsNot Nothing Then Me.SchemaNeedsSavingChangedEvent = Nothing

			'Optional Events for the GUI
			If Me.SchemaTableAddedEvent IsNot Nothing Then Me.SchemaTableAddedEvent = Nothing
			If Me.SchemaTableRemovedEvent IsNot Nothing Then Me.SchemaTableRemovedEvent = Nothing
		End Sub

#Region "Public Properities"
		'' Provides a handle to the GUI control instance
		Public ReadOnly Property HasGUI() As Boolean
			Get
				Return (Me._GUI IsNot Nothing)
			End Get
		End Property

		''' <overloads>
		''' Provides a handle to the GUI control instance.
		''' </overloads>
		''' ----------------------------------------------------------------------
		''' <summary>
		''' Provides a handle to the GUI control instance
		''' </summary>
		Public Property GUI() As Common.ISQLDesignerGUI
			Get
				Return Me._GUI
			End Get
			Set(ByVal value As Common.ISQLDesignerGUI)
				' Attaching sets the GUI's Schema and builds UI objects for all tables and
				' relations. Clearing detaches the old GUI only if it still points at this schema.
				' Replacing one GUI with another leaves the old GUI's Schema as it was.
				If Me._GUI IsNot value Then
					If value IsNot Nothing Then
						Me._GUI = value
						Me._GUI.Schema = Me
						Me.CreateUIObjects()
					Else
						If Me._GUI IsNot Nothing Then
							If Me._GUI.Schema Is Me Then Me._GUI.Schema = Nothing
						End If
						Me._GUI = value
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Indicates whether or not the schema has had
		''' changes since it was opened or created, and
		''' thus needs to be saved to maintain integrity.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		Public Overloads Property NeedsSaving() As Boolean
			Get
				' This is also True when the comparison type collection, indexed with False,
				' reports True. Setting NeedsSaving to False therefore does not guarantee that
				' False is read back.
				Return Me._dirty Or (Me._comparisonTypes IsNot Nothing AndAlso Me._comparisonTypes.NeedsSave(False))
			End Get
			Set(ByVal value As Boolean)
				Me._dirty = value
				' This is raised on every assignment, even when the value does not change.
				RaiseEvent SchemaNeedsSavingChanged(Me, value)
			End Set
		End Property


		''' <summary>
		''' Allows the system controlling thread to access the internal dataset name.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>
		'''     This property is maintained for backwards compatibility only, Datasets are
		'''     not a pre-requisite for the new engine.
		''' </remarks>
		Public Property SchemaName() As String
			Get
				Return Me._DSet.DataSetName
			End Get
			Set(ByVal Value As String)
				If Me._DSet.DataSetName <> Value Then
					Me.NeedsSaving = True
				End If
				Me._DSet.DataSetName = Value
			End Set
		End Property

		''' <summary>
		''' Provides access to the Globally Unique ID for this schema.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property SchemaGUID() As String
			Get
				' The first read creates a GUID and marks the schema as needing a save, so even a
				' getter call changes state.
				If Not Me._DSet.ExtendedProperties.Contains("SchemaGUID") Then
					Dim g As Guid = Guid.NewGuid
					Me._DSet.ExtendedProperties.Add("SchemaGUID", g.ToString)
					Me.NeedsSaving = True
				End If

				Return CType(Me._DSet.ExtendedProperties.Item("SchemaGUID"), String)
			End Get

			Set(ByVal Value As String)
				If Me._DSet.ExtendedProperties.Contains("SchemaGUID") Then
					If CType(Me._DSet.ExtendedProperties.Item("SchemaGUID"), String) <> Value Then
						Me._DSet.ExtendedProperties.Item("SchemaGUID") = Value
						Me.NeedsSaving = True
					End If
				Else
					Me._DSet.ExtendedProperties.Add("SchemaGUID", Value)
					Me.NeedsSaving = True
				End If
			End Set
		End Property

		''' <summary>
		''' Specifies whether Unicode string support is forced for all fields
		''' and criteria in this schema.
		''' </summary>

		Public Property SchemaForceEnableUnicodeStrings() As Boolean
			Get
				If Me._DSet.ExtendedProperties.Contains("SchemaForceEnableUnicodeStrings") Then
					Return CBool(Me._DSet.ExtendedProperties.Item("SchemaForceEnableUnicodeStrings"))
				Else
					Return False
				End If
			End Get

			Set(ByVal Value As Boolean)
				If Me._DSet.ExtendedProperties.Contains("SchemaForceEnableUnicodeStrings") Then
					If Not (Value) Then
						' Turning the flag off removes the key, so absence is the only stored form
						' of False.
						Me._DSet.ExtendedProperties.Remove("SchemaForceEnableUnicodeStrings")
					ElseIf CBool(Me._DSet.ExtendedProperties.Item("SchemaForceEnableUnicodeStrings")) <> Value Then
						Me._DSet.ExtendedProperties.Item("SchemaForceEnableUnicodeStrings") = Value
						Me.NeedsSaving = True
					End If
				Else
					If Value Then
						' CInt(True) is -1 in Visual Basic, so the stored value is the string
						' "-1", which CBool reads back as True.
						Me._DSet.ExtendedProperties.Add("SchemaForceEnableUnicodeStrings", CInt(Value = True).ToString)
						Me.NeedsSaving = True
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Specifies a version ID for this schema
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property SchemaVersion() As Integer
			Get
				If Not Me._DSet.ExtendedProperties.Contains("SchemaVersion") Then
					' A missing version is stored as 0 on read, without marking the schema as
					' needing a save.
					Me._DSet.ExtendedProperties.Item("SchemaVersion") = 0
				End If

				Return CInt(Me._DSet.ExtendedProperties.Item("SchemaVersion"))
			End Get

			Set(ByVal Value As Integer)
				If Me.SchemaVersion <> Value Then

					If Me._DSet.ExtendedProperties.Contains("SchemaVersion") Then
						If CInt(Me._DSet.ExtendedProperties.Item("SchemaVersion")) <> Value Then
							Me._DSet.ExtendedProperties.Item("SchemaVersion") = CType("0" & CStr(Value), Integer)
						End If
					Else
						Me._DSet.ExtendedProperties.Add("SchemaVersion", Value)
					End If

					' NeedsSaving is set only when the schema is not already dirty, so a run of
					' version changes raises SchemaNeedsSavingChanged once.
					If Not Me._dirty Then
						Me.NeedsSaving = True
					End If
				End If
			End Set
		End Property

		Public Property SchemaFileName() As String
			Get
				Return Me._schemaFileName

			End Get
			Set(ByVal Value As String)
				Me._schemaFileName = Value
			End Set
		End Property

		''' <summary>
		''' Indicates the preference for alias processing in this schema.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property AliasPreference() As Common.AliasDefaultPreferences
			Get
				If Me._DSet.ExtendedProperties.Contains("AliasDefaultPreference") Then
					Return CType(Me._DSet.ExtendedProperties.Item("AliasDefaultPreference"), Common.AliasDefaultPreferences)
				Else
					Return Common.AliasDefaultPreferences.DisplayName
				End If

			End Get

			Set(ByVal Value As Common.AliasDefaultPreferences)
				If Me._DSet.ExtendedProperties.Contains("AliasDefaultPreference") Then
					If CType(Me._DSet.ExtendedProperties.Item("AliasDefaultPreference"), Common.AliasDefaultPreferences) _
					 <> Value Then
						Me._DSet.ExtendedProperties.Item("AliasDefaultPreference") = CType(Value, Int32)
						Me.NeedsSaving = True
					End If
				Else
					Me._DSet.ExtendedProperties.Add("AliasDefaultPreference", CType(Value, Int32))
					Me.NeedsSaving = True
				End If
			End Set
		End Property

		''' <summary>
		''' Provides an interface to access the internal table list.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		Public ReadOnly Property Tables() As cTables
			Get
				Return Me._tables
			End Get
		End Property


		''' <summary>
		''' Gets the local comparison types for this schema.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property ComparisonTypes() As cComparisonTypes
			Get
				' The first read tries to load global settings, which can raise the GlobalSettings
				' event or throw. An empty collection is created only if loading did not create
				' one.
				If Me._comparisonTypes Is Nothing Then
					Me.GlobalSettingsLoaded()
					If Me._comparisonTypes Is Nothing Then
						Me._comparisonTypes = New cComparisonTypes(Me)
					End If
				End If

				Return Me._comparisonTypes
			End Get

		End Property

		Public ReadOnly Property CustomComparisonTypeCount() As Integer
			Get
				Dim cnt As Integer

				' This reads the field, not ComparisonTypes, so counting never triggers a global
				' settings load. Before the collection exists the count is 0.
				If Me._comparisonTypes IsNot Nothing Then
					For Each ct As cComparisonType In Me._comparisonTypes
						If Not ct.IsGlobal Then
							cnt += 1
						End If
					Next
				Else
					cnt = 0
				End If

				Return cnt
			End Get

		End Property

		Public ReadOnly Property ValueFunctions As cValueFunctionList
			Get
				If Me._ValueFunctions Is Nothing Then
					Me._ValueFunctions = New cValueFunctionList
				End If
				Return Me._ValueFunctions
			End Get
		End Property

		Public Shared Property GlobalSettingsChangesAllowed() As Boolean
			Get
				Return cSchema._globalChangesAllowed
			End Get
			Set(ByVal Value As Boolean)
				cSchema._globalChangesAllowed = Value

			End Set
		End Property

		Public Shared Property GlobalSettingsFilePath() As String
			Get
				Return cSchema._globalSettingsFilePath
			End Get
			Set(ByVal Value As String)
				cSchema._globalSettingsFilePath = Value
			End Set
		End Property

		Public Shared Property AvailableSingleEditors() As String()
			Get
				Return _AvailableSingleEditors
			End Get
			Set(ByVal value As String())
				_AvailableSingleEditors = value
			End Set
		End Property

		Public Shared Property AvailableListEditors() As String()
			Get
				Return _AvailableListEditors
			End Get
			Set(ByVal value As String())
				_AvailableListEditors = value
			End Set
		End Property

		Public ReadOnly Property ExtendedProperties() As Common.SchemaExtendedProperties
			Get
				Return Me._ExtProps
			End Get
		End Property

		Public Property Tag() As Object
			Get
				Return Me._tag
			End Get
			Set(ByVal Value As Object)
				Me._tag = Value
			End Set
		End Property

#End Region

#Region "Public SubRoutines"
		''' <summary>
		''' Raise an event to allow the GUI to locate and load a nested query.
		''' </summary>
		''' <param name="QueryGUID">The guid of the nested query</param>
		''' <returns>The fully qualified SQL that defines the query.</returns>
		Public Function ObtainQuerySQL(ByVal QueryGUID As String, ByVal SchemaOnly As Boolean) As String
			Dim e As New Common.SchemaQueryObjectNeededEventInfo
			' Cancel starts as True, so with no handler, or with a handler that leaves it set, the
			' request fails below. A handler must clear Cancel and supply NestedQuery.
			e.Cancel = True
			e.QueryGUIDRequested = QueryGUID

			RaiseEvent SchemaQueryObjectNeeded(Me, e)
			Try
				If Not (e.Cancel) Then
					If e.NestedQuery Is Nothing Then
						Throw New InvalidOperationException("Nested Query Load Aborted. The host application failed to identify or supply a valid nested query when asked by the Schema.")
					Else
						If SchemaOnly Then
							Return e.NestedQuery.SQLSchema
						Else

							Return e.NestedQuery.SQL()
						End If
					End If
				Else
					Throw New InvalidOperationException("Nested Query Load Aborted. The host application cancelled the load request when asked to supply a nested query definition for the schema.")
				End If
			Finally
				' This runs after the return value has been computed. The nested query and its
				' schema are closed whether the SQL was obtained or an exception was thrown.
				If e.NestedQuery IsNot Nothing Then
					If e.NestedQuery.Schema IsNot Nothing Then
						e.NestedQuery.Schema.Close()
					End If
					e.NestedQuery.Close()
				End If
			End Try
		End Function

		''' <summary>
		''' Raise the event to request processing of the specified SQL Statement
		''' </summary>
		''' <param name="SQLToExecute"></param>
		''' <returns></returns>
		Public Function ObtainSQLResult(ByVal SQLToExecute As String) As Common.SchemaQueryExecutionEventInfo
			Dim e As New Common.SchemaQueryExecutionEventInfo
			e.SQLToExecute = SQLToExecute
			' Reading SchemaGUID here can create a GUID and mark the schema as needing a save.
			e.SchemaGUID = SchemaGUID

			RaiseEvent SchemaQueryExecutionNeeded(Me, e)

			Return e
		End Function

		''' <summary>
		''' Loads complete global settings information.
		''' </summary>
		''' <param name="FileName">The
		''' </param>
		''' <returns></returns>
		''' <remarks>
		'''     Reloading global settings will reset information for all tables.
		''' </remarks>
		Public Sub LoadGlobalSettings(ByVal FileName As String, ByVal FilePath As String, ByVal ForceReload As Boolean)
			Dim doc As XmlDocument
			Dim fullPath As String
			If Not (Me._globalSettingsLoaded) OrElse (ForceReload) Then

				fullPath = Path.Combine(FilePath, FileName)
				If File.Exists(fullPath) Then
					Try
						doc = New XmlDocument
						doc.Load(fullPath)
						Me.LoadGlobalSettings(doc, ForceReload)
					Catch ex As Exception
						Throw New InvalidOperationException("Unable to load data for Global Settings from supplied file information.", ex)
					End Try
				Else
					Throw New FileNotFoundException("Unable to load global settings, File not found.", fullPath)
				End If
			End If
		End Sub

		''' <summary>
		''' Loads complete global settings information.
		''' </summary>
		''' <param name="XMLDefinition">A string containing the XML Definition for global settings.</param>
		''' <returns></returns>
		''' <remarks>
		'''     Reloading global settings will reset information for all tables.
		''' </remarks>
		Public Sub LoadGlobalSettings(ByVal XMLDefinition As String, ByVal ForceReload As Boolean)
			Dim doc As New XmlDocument

			If Not (Me._globalSettingsLoaded) OrElse (ForceReload) Then
				Try
					doc.LoadXml(XMLDefinition)
					Me.LoadGlobalSettings(doc, ForceReload)
				Catch ex As Exception
					Throw New ArgumentException("Unable to load XML data for Global Settings from supplied string.", ex)
				End Try
			End If

		End Sub


		''' <summary>
		''' Loads complete global settings information.
		''' </summary>
		''' <param name="XMLDoc">An XMLDoc containing the XML Definition of global settings.</param>
		''' <remarks>
		'''     Reloading global settings will reset information for all tables.
		''' </remarks>
		Public Sub LoadGlobalSettings(ByVal XMLDoc As XmlDocument, ByVal ForceReload As Boolean)
			Dim node As XmlNode
			Dim nodeList As XmlNodeList


			If XMLDoc IsNot Nothing AndAlso (Not (Me._globalSettingsLoaded) OrElse (ForceReload)) Then

				' The root must be named GlobalSettings exactly, because the XPath match is
				' case-sensitive; child names are matched in lower case below. A document with no
				' child elements leaves everything unchanged.
				nodeList = XMLDoc.SelectNodes("/GlobalSettings/*")

				If nodeList.Count >= 1 Then
					' Comparison types and value functions are replaced for this schema,
					' discarding its existing custom comparison types. _regexLib is shared, so
					' reloading replaces the regular expressions of every schema instance.
					Me._comparisonTypes = New cComparisonTypes(Me)
					Me._ValueFunctions = New cValueFunctionList
					_regexLib = New cRegExLib
					' The flag is set before the children are parsed, so an exception below leaves
					' it True with partly filled collections. The file and string overloads
					' rethrow such an exception wrapped.
					Me._globalSettingsLoaded = True

					For Each node In nodeList
						Select Case LCase(node.LocalName)
							Case "globalcomparisontypes"
								For Each ctn As XmlNode In node
									' IsGlobal, ComparisonTypeName and AppliesToArray must be
									' present; DisplayName, SQLTemplate and DisplayTemplate are
									' optional. IsGlobal and each AppliesToArray entry use Visual
									' Basic Boolean conversion, so "True", "False" and numeric
									' text are accepted.
									Dim ct As New cComparisonType(CType(ctn.Item("IsGlobal").InnerText, Boolean),
																  ctn.Item("ComparisonTypeName").InnerText, Me._comparisonTypes)
									If ctn.Item("DisplayName") IsNot Nothing Then
										ct.DisplayName = ctn.Item("DisplayName").InnerText
									End If

									If ctn.Item("SQLTemplate") IsNot Nothing Then
										ct.SQLTemplate = ctn.Item("SQLTemplate").InnerText
									End If

									If ctn.Item("DisplayTemplate") IsNot Nothing Then
										ct.DisplayTemplate = ctn.Item("DisplayTemplate").InnerText
									End If

									Dim b() As Boolean
									' There is one entry per child node: three children give b(0)
									' to b(2), and no children give ReDim b(-1), an empty array.
									ReDim b(ctn.Item("AppliesToArray").ChildNodes.Count - 1)

									For i As Int32 = 0 To ctn.Item("AppliesToArray").ChildNodes.Count - 1
										b(i) = CBool(ctn.Item("AppliesToArray").ChildNodes.Item(i).InnerText)
									Next

									ct.AppliesToArray = b
									Me._comparisonTypes.Add(ct)
								Next

							Case "regularexpressions"
								For Each nde As XmlNode In node
									' The Description and Value attributes are required. The ID
									' attribute written by ExportGlobalSettingsXML is not read
									' back here.
									RegEx.Add(
										nde.Attributes.GetNamedItem("Description").Value,
										nde.Attributes.GetNamedItem("Value").Value)

								Next
							Case "valuefunctions"
								For Each nde As XmlNode In node
									Me._ValueFunctions.Add(New cValueFunction(nde))
								Next
						End Select
					Next
				End If
			End If
		End Sub


		''' <summary>
		''' Sets the connection information.
		''' </summary>
		''' <param name="ConnString">A valid ADO .Net connection string.</param>
		Public Sub SetDBInfo(ByVal ConnString As String)
			' An empty or Nothing string is ignored, and the previous connection string is kept.
			If Len(ConnString) > 0 Then
				Me._ConnString = ConnString
			End If

		End Sub

		''' <summary>
		''' Indicates how the first level of Schema Elements are presented to the GUI.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property SchemaPresentationMode() As Common.SchemaPresentationModes
			Get
				If Me._DSet.ExtendedProperties.Contains("SchemaPresentationMode") Then
					Return CType(Me._DSet.ExtendedProperties.Item("SchemaPresentationMode"), Common.SchemaPresentationModes)
				Else
					Return Common.SchemaPresentationModes.FlatListElements
				End If

			End Get

			Set(ByVal Value As Common.SchemaPresentationModes)
				If Me._DSet.ExtendedProperties.Contains("SchemaPresentationMode") Then
					' Changing the presentation mode never marks the schema as needing a save.
					Me._DSet.ExtendedProperties.Item("SchemaPresentationMode") = CType(Value, Integer)
				Else
					Me._DSet.ExtendedProperties.Add("SchemaPresentationMode", CType(Value, Integer))
				End If
			End Set
		End Property

		Public Function ObtainSelectElements(ByVal ElementContext As Common.SelectElementContexts) As cSchemaElement()
			Dim PresMode As Common.SchemaPresentationModes = Me.SchemaPresentationMode
			' The ByRef call can reduce the mode to FlatListElements. Writing PresMode back stores
			' that reduction in the schema's SchemaPresentationMode.
			ObtainSelectElements = Me.ObtainSelectElements(PresMode, ElementContext)
			Me.SchemaPresentationMode = PresMode

		End Function

		Public Function ObtainSelectElements(ByRef FieldDataType As Common.fieldDataTypes, ByVal ElementContext As Common.SelectElementContexts) As cSchemaElement()
			Dim PresMode As Common.SchemaPresentationModes = Me.SchemaPresentationMode
			ObtainSelectElements = Me.ObtainSelectElements(PresMode, ElementContext, FieldDataType)
			Me.SchemaPresentationMode = PresMode

		End Function

		''' <overloads>
		''' Obtains an array cSchemaElement objects which represent 
		''' the fields available for this schema.
		''' </overloads>
		''' ----------------------------------------------------------------------	
		''' <summary>
		''' Obtains an array cSchemaElement objects representing fields available for the current schema.
		''' </summary>
		''' <param name="SchemaPresentationMode">The Display mode to determine which fields to show</param>
		''' <returns>An array of cSchemaElement</returns>
		''' <remarks>
		''' If the Schema Presentation Mode is CascadingElement, on the initial call, 
		''' SchemaPresentationMode may be reduced if multiple root elements
		''' exist.  Always test the SchemaPresentationMode value passed after calling ObtainSelectElements, 
		''' to determine how to process.
		''' </remarks>
		Public Function ObtainSelectElements(ByRef SchemaPresentationMode As Common.SchemaPresentationModes, ByVal ElementContext As Common.SelectElementContexts) As cSchemaElement()
			Return Me.ObtainSelectElements(SchemaPresentationMode, ElementContext, Common.fieldDataTypes.NotSpecified)
		End Function

		''' <summary>
		''' Obtains an array cSchemaElement objects representing fields available for the current schema.
		''' </summary>
		''' <param name="PresMode"></param>
		''' <param name="ElementContext">The context in which the fields are required.</param>
		''' <param name="FieldDataType">A FieldDataType, or NotSpecified to obtain all fields.</param>
		''' <returns>A cSchemaElement object containing the root Table as the root schema element</returns>
		''' <remarks></remarks>
		Public Function ObtainSelectElements(ByRef PresMode As Common.SchemaPresentationModes, ByVal ElementContext As Common.SelectElementContexts, ByRef FieldDataType As Common.fieldDataTypes) As cSchemaElement()

			Dim returnElementsArray() As cSchemaElement
			Dim RootTable As cTable
			Dim returnElements As ArrayList
			Dim tbl As cTable
			Dim FieldName As String
			Dim GroupRoot As cSchemaElement

			If ElementContext = Common.SelectElementContexts.None Then
				' No context yields Nothing rather than an empty array.
				Return Nothing
			End If

			returnElementsArray = Nothing
			If PresMode = Common.SchemaPresentationModes.CascadingElements Then
				'' Test for single root
				RootTable = Nothing

				For Each tbl In Me.Tables
					If Not tbl.NonPersistentTable Then
						'First, climb to this tables root
						Dim rootCandidate As cTable = tbl
						' Only the first parent relation is followed. This requires an acyclic
						' parent chain, because a loop of parent relations would keep the climb
						' going indefinitely.
						While rootCandidate.ParentRelations.Count <> 0
							rootCandidate = rootCandidate.ParentRelations.Item(0).ParentTable
						End While

						If RootTable Is Nothing Then
							RootTable = rootCandidate
						ElseIf Not Object.ReferenceEquals(RootTable, rootCandidate) Then
							' Persistent tables that climb to different roots cannot be shown as
							' one tree, so the mode is switched to a flat list. The caller sees
							' the change through the ByRef argument.
							PresMode = Common.SchemaPresentationModes.FlatListElements 'Override!
							Exit For
						End If

					End If
				Next tbl

				If PresMode = Common.SchemaPresentationModes.CascadingElements Then
					ReDim returnElementsArray(0)
					returnElementsArray(0) = Me.ObtainTableElement(RootTable, PresMode, ElementContext, FieldDataType)
				End If
			End If

			If PresMode = Common.SchemaPresentationModes.FlatListElements Then
				returnElements = New ArrayList(Me.Tables.Count)
				For ctr As Int32 = 0 To Tables.Count - 1
					If Not Me.Tables.Item(ctr).NonPersistentTable Then 'hide non-persistent tables from the user
						returnElements.Add(Me.ObtainTableElement(Me.Tables.Item(ctr), PresMode, ElementContext, FieldDataType))
					End If
				Next ctr
				returnElementsArray = CType(returnElements.ToArray(GetType(cSchemaElement)), cSchemaElement())
			ElseIf PresMode = Common.SchemaPresentationModes.GroupedElements Then
				Dim GroupTable As New Hashtable
				For tctr As Int32 = 0 To Me.Tables.Count - 1
					If Not Me.Tables.Item(tctr).NonPersistentTable Then 'hide non-persistent tables from the user
						tbl = Me.Tables.Item(tctr)
						Dim subElement As cSchemaElement = Me.ObtainTableElement(tbl, PresMode, ElementContext, FieldDataType)

						For fctr As Int32 = 0 To subElement.NumChildren - 1
							'' Find children with group names
							FieldName = subElement.Child(fctr).FieldObject.DisplayGroupName
							' A group name of exactly "|" places the field at the top level,
							' beside the groups, instead of under any group.
							If FieldName = "|" Then
								If returnElementsArray Is Nothing Then
									ReDim returnElementsArray(0)
								Else
									ReDim Preserve returnElementsArray(UBound(returnElementsArray) + 1)
								End If
								returnElementsArray(UBound(returnElementsArray)) = subElement.Child(fctr)
							Else
								' A field with no group name is grouped under its table's
								' DisplayName.
								If Len(FieldName) = 0 Then
									GroupRoot = Me.FindSchemaGroup(subElement.Child(fctr).FieldObject.Table.DisplayName, GroupTable, returnElementsArray)

								Else
									GroupRoot = Me.FindSchemaGroup(FieldName, GroupTable, returnElementsArray)
								End If
								' A new field element is created for the group rather than moving
								' the table's own child element.
								GroupRoot.AddChild(New cSchemaElement(Common.SchemaElementTypes.FieldElement, subElement.Child(fctr).FieldObject))
							End If

						Next fctr
					End If
				Next tctr

			End If

			Return returnElementsArray
		End Function

		Private Function FindSchemaGroup(ByVal GroupName As String, ByVal GroupTable As Hashtable, ByRef RootArray() As cSchemaElement) As cSchemaElement
			Dim GroupElement As cSchemaElement
			' Hashtable returns Nothing for a missing key, which is what triggers creation below.
			GroupElement = CType(GroupTable.Item(GroupName), cSchemaElement)

			If GroupElement Is Nothing Then
				' Group names are paths separated by "|". For "A|B|C" the recursion creates root
				' "A", then "A|B" under it, then "A|B|C" under that. Each element is named and
				' keyed by its full path, so a later "A|B" reuses the cached element. A "|" at
				' index 0 does not split the name, so "|A" becomes a root of its own.
				If GroupName.LastIndexOf("|") > 0 Then
					Dim subGroup As cSchemaElement = Me.FindSchemaGroup(GroupName.Substring(0, GroupName.LastIndexOf("|")), GroupTable, RootArray)
					Dim newSubGroup As New cSchemaElement(Common.SchemaElementTypes.GroupElement, GroupName)
					subGroup.AddChild(newSubGroup)
					GroupElement = newSubGroup
					GroupTable.Add(GroupName, GroupElement)
				Else
					GroupElement = New cSchemaElement(Common.SchemaElementTypes.GroupElement, GroupName)
					GroupTable.Add(GroupName, GroupElement)
					If RootArray Is Nothing Then
						ReDim RootArray(0)
					Else
						ReDim Preserve RootArray(UBound(RootArray) + 1)
					End If
					RootArray(UBound(RootArray)) = GroupElement
				End If
			End If

			FindSchemaGroup = GroupElement
		End Function

		''' <summary>
		''' Obtains the Schema Element relative to the specified Table.
		''' </summary>
		''' <param name="Table"></param>
		''' <param name="PresMode"></param>
		''' <param name="Context"></param>
		''' <param name="FieldDataType"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Function ObtainTableElement(ByVal Table As cTable, ByVal PresMode As Common.SchemaPresentationModes, ByVal Context As Common.SelectElementContexts, ByRef FieldDataType As Common.fieldDataTypes) As cSchemaElement
			Dim FieldType As Int32
			Dim Rel As cRelation
			Dim SubTable As cSchemaElement                'Return element for SubTables
			Dim CurElement As cSchemaElement

			If Context <> Common.SelectElementContexts.None OrElse Me.TableIsInContext(Table, Context) Then

				CurElement = New cSchemaElement(Common.SchemaElementTypes.TableElement, Table)

				' First, determine if subtables should be added, based on presentationMode
				If PresMode = Common.SchemaPresentationModes.CascadingElements Then
					' Child tables are nested before the table's own fields. The recursion assumes
					' the child relations contain no loop.
					For Each Rel In Table.ChildRelations
						SubTable = Me.ObtainTableElement(Rel.ChildTable, PresMode, Context, FieldDataType)
						CurElement.AddChild(SubTable)
					Next
				End If

				For Each TblField As cField In Table.Fields
					' FieldType is a bit set: 2 when the field is available in the return set, 1
					' when it is available in criteria, and 4 when it is available in neither. A
					' field available in both gets 3.
					FieldType = 0
					If TblField.AvailInReturnSet Then FieldType = 2
					If TblField.AvailInCriteria Then FieldType = FieldType Or 1
					If Not TblField.AvailInCriteria _
					 AndAlso Not TblField.AvailInReturnSet Then FieldType = FieldType Or 4
					' Apart from SelectAllElements, a field matches only when every bit of the
					' Context value is set in FieldType. For example, a FieldType of 3 matches
					' context values 1, 2 or 3 but not 4.
					If Context = Common.SelectElementContexts.SelectAllElements _
					 OrElse ((FieldType And CInt(Context)) = CInt(Context)) Then
						If FieldDataType = Common.fieldDataTypes.NotSpecified OrElse TblField.CheckCompatable(FieldDataType) Then
							CurElement.AddChild(New cSchemaElement(Common.SchemaElementTypes.FieldElement, TblField))
						End If
					End If
				Next
				Return CurElement
			End If

			Return Nothing
		End Function


		Private Function TableIsInContext(ByVal Table As cTable, ByVal Context As Common.SelectElementContexts) As Boolean
			Dim TestField As cField

			If Context = Common.SelectElementContexts.SelectAllElements Then Return True
			For Each TestField In Table.Fields
				If TestField.AvailInCriteria And Context = Common.SelectElementContexts.SelectForCriteria Then Return True
				If TestField.AvailInReturnSet And Context = Common.SelectElementContexts.SelectForReturnfields Then Return True
				If (TestField.AvailInReturnSet OrElse TestField.AvailInCriteria) And Context = Common.SelectElementContexts.SelectForCriteriaOrReturn Then
					Return True
				End If
			Next TestField
			' This reads the schema's stored presentation mode. In cascading mode a table with no
			' qualifying field still counts when any descendant table qualifies.
			If Me.SchemaPresentationMode = Common.SchemaPresentationModes.CascadingElements Then
				For Each Relation As cRelation In Table.ChildRelations
					If TableIsInContext(Relation.ChildTable, Context) Then Return True
				Next
			End If

			Return False
		End Function


		''' <summary>
		''' Saves schema information to XML in a serialized file.
		''' </summary>
		''' <param name="FileName">The filename to serialize the model into.</param>
		''' <param name="Path">The path to create the model file within.</param>
		''' <remarks>This should replace the write method of a passed stream.</remarks>
		Public Sub SchemaToXMLFile(ByVal FileName As String, ByVal Path As String)
			Dim streamWrite As StreamWriter = Nothing
			Try
				streamWrite = New StreamWriter(System.IO.Path.Combine(Path, FileName))
				streamWrite.Write(Me.SchemaInfoToXML)
				' This is cleared only after the text has been written. SchemaGUID may have set it
				' while the XML was built.
				Me.NeedsSaving = False
			Catch ex As Exception
				Throw New Exception("Unable to save the Schema to the specified file.", ex)
			Finally
				If streamWrite IsNot Nothing Then
					streamWrite.Close()
				End If
				streamWrite = Nothing
			End Try

		End Sub

		''' <summary>
		''' Serializes the Schema Information into a String.
		''' </summary>
		''' <returns>A string containing the serialized XML Definition of this Schema</returns>
		Public Function SchemaInfoToXML() As String
			Dim builder As StringBuilder = Nothing
			Dim swText As StringWriter = Nothing
			Dim cleanSchema As DataSet

			Try
				builder = New StringBuilder
				swText = New StringWriter(builder)

				' Both getters are read for their side effects. They create the SchemaGUID and
				' SchemaVersion extended properties when missing, so the cloned and written schema
				' always carries them. This is why these reads must come before the clone.
				Dim schemaId As String = Me.SchemaGUID
				Dim version As Integer = Me.SchemaVersion

				'Because the internally created schema from the custom structure may contain
				'Multiple tables to the same underlying source, the dataset writes need to be
				'filtered to remove non-persistable data.  This ensures that the dataset has a
				'unique row identity for all tables.

				Try
					'This may need to change later to a deep copy.
					cleanSchema = GetCleanDataset(Me._DSet)
				Catch ex As Exception
					' If cloning fails, the wrapped dataset itself is used, so the table removal
					' below then runs on it directly.
					cleanSchema = Me._DSet
				End Try

				Me.ClearNonPersistentTablesAndRelations(cleanSchema)

				cleanSchema.WriteXmlSchema(swText)
				' The first line written by WriteXmlSchema is the XML declaration. Removing
				' everything through its CRLF lets the schema be wrapped in a SQLDesignerSchema
				' root. If no CRLF were present, IndexOf returns -1 and only the first character
				' would be removed.
				builder.Remove(0, builder.ToString.IndexOf(vbCrLf) + 2)

				builder.Insert(0, "<SQLDesignerSchema>" & vbCrLf)

				''''''Non-Dataset Information
				builder.Append(Me.ExportCustomComparisonTypesXML & vbCrLf)

				builder.Append(vbCrLf & "</SQLDesignerSchema>" & vbCrLf)

				Return builder.ToString
			Finally
				If swText IsNot Nothing Then
					swText.Close()
					swText = Nothing
				End If
				builder = Nothing
				cleanSchema = Nothing
			End Try

		End Function

		''' <summary>
		''' Provides custom serialization rules for ADO .Net Persistable objects.
		''' </summary>
		''' <param name="ds">A dataset to filter non-persistable tables and relations from.</param>
		''' <remarks>
		''' Suggestion:  Utilize a memory stream instead to improve efficiency by Avoiding most string operations.
		''' </remarks>
		Private Sub ClearNonPersistentTablesAndRelations(ByVal ds As DataSet)
			''Clear All non-persistent tables.
			For ctr As Int32 = ds.Tables.Count - 1 To 0 Step -1
				' The loop runs backwards because RemoveAt shifts later indexes. A table is
				' dropped whenever its extended properties contain the Persistable key, whatever
				' value that key holds.
				If ds.Tables(ctr).ExtendedProperties.Contains("Persistable") Then

					' A DataTable still tied to relations or foreign key constraints cannot be
					' removed from its DataSet, so those links are cleared first. Unique
					' constraints are left to go with the table.
					ds.Tables(ctr).ParentRelations.Clear()
					ds.Tables(ctr).ChildRelations.Clear()
					'Constraints
					For cctr As Int32 = ds.Tables(ctr).Constraints.Count - 1 To 0 Step -1
						If Not TypeOf (ds.Tables(ctr).Constraints(cctr)) Is UniqueConstraint Then
							ds.Tables(ctr).Constraints.Remove(ds.Tables(ctr).Constraints(cctr))
						End If
					Next

					'Delete the table from teh dataset.
					ds.Tables.RemoveAt(ctr)
				End If
			Next

		End Sub

		''' <summary>
		''' Removes a table from the schema.
		''' </summary>
		''' <param name="Table">The cTable object to remove.</param>
		''' <remarks></remarks>
		Public Sub RemoveTable(ByVal Table As cTable)
			Me._tables.Remove(Table)
		End Sub


		''' <summary>
		''' Exports Global Settings from XML to a file.
		''' </summary>
		''' <param name="FileName">The Filename to save.</param>
		''' <param name="FilePath">The path to save the XML to.</param>
		Public Sub ExportGlobalSettingsToFile(ByVal FileName As String, ByVal FilePath As String)
			Dim settings As String
			Dim sw As StreamWriter = Nothing
			Try
				settings = Me.ExportGlobalSettingsXML
				' Empty settings text writes no file and raises no error.
				If Len(settings) > 0 Then
					' StreamWriter replaces any existing file and writes UTF-8.
					sw = New StreamWriter(Path.Combine(FilePath, FileName))
					sw.Write(settings)
				End If
			Catch ex As UnauthorizedAccessException
				Throw New UnauthorizedAccessException($"Unable to save SQL Designer Global Settings file to '{Path.Combine(FilePath, FileName)}'. Access is denied. File may be read-only.", ex)
			Catch ex As Exception
				Throw New Exception("Unable to save Global Settings file.  Refer inner exception for details", ex)
			Finally
				If sw IsNot Nothing Then
					sw.Close()
				End If
				sw = Nothing
			End Try


		End Sub

		Public Function ExportGlobalSettingsXML() As String
			Dim sb As StringBuilder
			Dim settingsWriter, writer As XmlTextWriter

			' Export is possible only while the shared GlobalSettingsChangesAllowed flag is True.
			If _globalChangesAllowed Then

				sb = New StringBuilder

				settingsWriter = New XmlTextWriter(New StringWriter(sb))
				settingsWriter.Formatting = Formatting.Indented
				settingsWriter.IndentChar = ControlChars.Tab
				settingsWriter.Indentation = 1

				writer = settingsWriter
				' No XML declaration is written. The root GlobalSettings element matches what
				' LoadGlobalSettings selects.
				writer.WriteStartElement("GlobalSettings")

				'Write Global Comparison types.
				If Me._comparisonTypes IsNot Nothing AndAlso cComparisonTypes.GetGlobalCollectionCount(Me._comparisonTypes) > 0 Then
					writer.WriteStartElement("GlobalComparisonTypes")

					'' '''''Obtain XML
					Me._comparisonTypes.ToXML(settingsWriter)

					writer.WriteEndElement()
				End If

				If RegEx.Count > 0 Then
					writer.WriteStartElement("RegularExpressions")

					For Each regRule As Common.StringTriplet In RegEx.Items
						writer.WriteStartElement("RegEx")
						writer.WriteAttributeString("Description", regRule.Description)
						writer.WriteAttributeString("Value", regRule.Value)
						writer.WriteAttributeString("ID", regRule.ID)
						writer.WriteEndElement()
					Next regRule

					writer.WriteEndElement()
				End If

				' The ValueFunctions element is written whenever the list is not empty. If no
				' entry has SQLDesignerScript set, the element stays empty.
				If Me._ValueFunctions IsNot Nothing AndAlso Me._ValueFunctions.Count > 0 Then
					writer.WriteStartElement("ValueFunctions")
					For Each f As cValueFunction In Me._ValueFunctions
						If f.SQLDesignerScript Then
							f.ToXML(settingsWriter)
						End If
					Next
					writer.WriteEndElement()
				End If

				writer.WriteEndElement()

				writer = Nothing

				ExportGlobalSettingsXML = sb.ToString
			Else
				ExportGlobalSettingsXML = String.Empty
				Throw New InvalidOperationException("The 'GlobalSettingsChangesAllowed' property is set to false. Global Settings may not be saved.")
			End If

		End Function

		''' <summary>
		''' Exports custom comparison types for this schema.
		''' </summary>
		''' <returns></returns>
		''' <remarks>
		''' Custom comparison types are always unique to each schema instance.
		''' </remarks>
		Public Function ExportCustomComparisonTypesXML() As String
			Dim builder As StringBuilder

			' With no custom types the result is an empty string, so the saved schema has only
			' blank lines in its place.
			If Me.CustomComparisonTypeCount > 0 Then
				builder = New StringBuilder
				Call builder.Append("<CustomComparisonTypes>").Append(vbCrLf)
				Call builder.Append(cComparisonTypes.GetLocalCollectionXML(Me._comparisonTypes))
				Call builder.Append("</CustomComparisonTypes>").Append(vbCrLf)
				Return builder.ToString
			Else
				Return String.Empty
			End If
		End Function

		''' <summary>
		''' Caches back Global Settings information to the respective provider.
		''' </summary>
		Public Sub SaveGlobalSettings()
			' GlobalSettingsLoaded either returns True or throws, possibly loading settings first.
			' The Else branch is therefore reached only when changes are not allowed.
			If Me.GlobalSettingsLoaded AndAlso GlobalSettingsChangesAllowed Then

				If Len(GlobalSettingsFilePath) > 0 Then
					' The full path goes in as FileName with an empty FilePath, which Path.Combine
					' returns unchanged.
					Me.ExportGlobalSettingsToFile(cSchema.GlobalSettingsFilePath, String.Empty)
				Else
					Dim e As New Common.GlobalSettingsEventArgs
					e.Operation = Common.OperationType.Save
					e.SettingsInfo = Me.ExportGlobalSettingsXML
					' Without a settings file, the XML text is handed to the host through the
					' GlobalSettings event.
					e.SettingsSource = Common.InfoLocation.ByString

					RaiseEvent GlobalSettings(Me, e)
				End If
			Else
				Throw New InvalidOperationException("The 'GlobalSettingsChangesAllowed' property is set to false. Global Settings may not be saved.")
			End If
		End Sub


		''' <summary>
		''' Locate and return a field object
		''' </summary>
		''' <param name="FullFieldName">Either the Fieldname or the TableName.Fieldname</param>
		''' <returns>The appropriate field object</returns>
		Public Function FindFieldByName(ByVal FullFieldName As String, ByVal RequestFieldIfNotExist As Boolean) As cField
			Dim tblctr As cTable
			Dim FieldParts() As String
			Dim FieldName As cField
			Dim TableName As String

			FieldParts = Split(FullFieldName, ".")
			FieldName = Nothing
			' Worked cases: "Amount" has one part and searches every table, and the first match
			' wins. "Orders.Amount" looks in tables whose ActualTableName or AliasName is
			' "Orders". "dbo.Orders.Amount" takes everything before the last dot, "dbo.Orders", as
			' the table name.
			If FieldParts.GetUpperBound(0) > 1 Then
				TableName = FullFieldName.Substring(0, FullFieldName.LastIndexOf("."c))
			Else
				TableName = FieldParts(0)
			End If
			For Each tblctr In Me.Tables
				If FieldParts.GetUpperBound(0) = 0 _
				 OrElse TableName = tblctr.ActualTableName _
				 Or TableName = tblctr.AliasName Then
					FieldName = tblctr.Fields.FindByName(FieldParts(FieldParts.GetUpperBound(0)))
					If FieldName IsNot Nothing Then Exit For
				End If
			Next tblctr
			' A group-qualified name such as "Sales|Amount" has no dot, so it is first tried
			' whole. If that fails, the part after the single "|" is retried as a plain field
			' name. Names with more than one "|" are not retried.
			If FieldName Is Nothing AndAlso TableName.IndexOf("|"c) > -1 Then
				Dim tableNameParts() As String = TableName.Split(New Char() {"|"c})
				If tableNameParts.Length = 2 Then FieldName = Me.FindFieldByName(tableNameParts(1), False)
			End If

			If FieldName Is Nothing AndAlso RequestFieldIfNotExist Then
				' The event is raised only when a handler is attached, and its FieldObject is
				' returned as set, Nothing included. Without a handler the result is Nothing.
				If Me.MissingFieldNeededEvent IsNot Nothing Then
					Dim e As New cSchema.MissingFieldNeededEventArgs(FullFieldName)
					RaiseEvent MissingFieldNeeded(Me, e)
					Return e.FieldObject
				End If
			End If
			Return FieldName
		End Function

		''' <summary>
		''' Locate and return a field object
		''' </summary>
		''' <param name="FullFieldName">Either the Fieldname or the TableName.Fieldname</param>
		''' <returns>The appropriate field object</returns>
		Public Function FindFieldByName(ByVal FullFieldName As String) As cField
			Return Me.FindFieldByName(FullFieldName, True)
		End Function

		''' <summary>
		''' Locate and return a comparison type.
		''' </summary>
		''' <param name="ComparisonTypeName">The name of the comparison type</param>
		''' <returns>The comparison type.</returns>
		Public Function FindComparisonTypeByName(ByVal ComparisonTypeName As String) As cComparisonType
			Dim ct As cComparisonType

			If Me._comparisonTypes IsNot Nothing Then
				For Each c As cComparisonType In Me._comparisonTypes
					ct = Me._comparisonTypes.FindByName(ComparisonTypeName)
					If ct IsNot Nothing Then Return ct
				Next
			End If
			ct = Nothing

			Return ct
		End Function

		''' <summary>
		''' Convert a textstring to an internal schema element name
		''' </summary>
		''' <param name="TextToSQLIfy">A string to sqlify</param>
		''' <returns>The resulting SQLifyed string.</returns>
		Public Shared Function SQLIfy(ByVal TextToSQLIfy As String) As String
			' Each listed character becomes "_". For example, "Cust.Name/ID" gives "Cust_Name_ID"
			' and "Unit Price" gives "Unit_Price". Characters not listed, such as parentheses, are
			' kept.
			Dim Chars As Char() = {"/"c, "\"c, ","c, "."c, ":"c, ";"c, "{"c, "}"c, "["c, "]"c, "="c, "+"c, "!"c, "@"c, "&"c, "*"c, "^"c, "~"c, "`"c, "@"c, "'"c, "-"c, " "c}
			Dim chrctr As Char
			Dim sb As New StringBuilder

			sb.Append(TextToSQLIfy)

			For Each chrctr In Chars
				sb.Replace(CStr(chrctr), "_")
			Next chrctr

			Return sb.ToString
		End Function

		''' <summary>
		''' Sends a notification to the GUI to create objects for a newly added table.
		''' </summary>
		''' <remarks>
		'''     This allows the Schema Object to send notifications out to the GUI if an internal
		'''     object adds a table.
		''' </remarks>
		Public Sub RaiseSchemaAddDBObjects()
			RaiseEvent SchemaAddDBObjects(Me)
		End Sub

		''' <summary>
		''' Sends a notification that a table was removed.
		''' </summary>
		''' <remarks>
		'''     Intended to allow a sub object to cause the GUI to refresh it's tables list.
		''' </remarks>
		Public Sub RaiseSchemaTableRemoved()
			RaiseEvent SchemaTableRemoved(Me, New EventArgs)
		End Sub

		''' <summary>
		''' Sends a notification that a table was added.
		''' </summary>
		''' <remarks>
		'''     Intended to allow a sub object to cause the GUI to refresh it's tables list. 
		'''     Also fired by the schema object upon importing tables directly from the dataset.
		''' </remarks>
		Public Sub RaiseSchemaTableAdded()
			RaiseEvent SchemaTableAdded(Me, New EventArgs)
		End Sub
		''' <summary>
		''' Returns a boolean indicating whether the host supports adding objects from an active connection.
		''' </summary>
		''' <remarks>
		'''     If this is false, the Designer window will not enable the ability to add new 
		'''     tables or views from the an active dataconnection.  Alternately, the per schema
		'''     Persistable Tables folder will not appear.
		''' </remarks>
		''' <value></value>
		''' <returns></returns>
		Public ReadOnly Property IsAddDBObjectFromHostSupported() As Boolean
			Get
				' This becomes True as soon as any handler is attached to SchemaAddDBObjects.
				Return (Me.SchemaAddDBObjectsEvent IsNot Nothing)
			End Get
		End Property

#End Region
		''' <summary>
		''' Forces creation of suitable UI elements for all objects in the schema.
		''' </summary>
		''' <remarks></remarks>
		Private Sub CreateUIObjects()

			Dim tbl As cTable
			' Every table gets its UI objects before any relation does.
			For Each tbl In Me._tables
				tbl.CreateUIObjects()
			Next

			For Each tbl In Me._tables
				For Each rel As cRelation In tbl.ChildRelations
					rel.CreateUIObjects()
				Next
			Next
		End Sub

		''' <summary>
		''' This is passed to MissingFieldNeeded handlers; a handler supplies the field by setting
		''' FieldObject.
		''' </summary>
		Public Class MissingFieldNeededEventArgs : Inherits EventArgs
			Public ReadOnly FullFieldName As String
			Public FieldObject As cField

			Public Sub New(ByVal FullFieldName As String)
				Me.FullFieldName = FullFieldName
			End Sub
		End Class

		''' <summary>
		''' The character used to denote dates in the specific databnase.
		''' </summary>
		Public Shared Property DatabaseDateFormat() As String
			Get
				' An unset format reads as "yyyy-MM-dd" without the default being stored.
				If Len(_databasedateFormat) = 0 Then
					Return "yyyy-MM-dd"
				Else
					Return _databasedateFormat
				End If
			End Get
			Set(ByVal value As String)
				' These database settings are Shared, so they apply to every schema in the
				' process. Changing any of them while the engine type is not PresetAutoDetect
				' switches the engine type to CustomDatabase; setting the same value again leaves
				' it as it is.
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect Then
					If value <> _databasedateFormat Then
						_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
					End If
				End If
				_databasedateFormat = value
			End Set
		End Property

		''' <summary>
		''' The character used to denote dates in the specific databnase.
		''' </summary>
		Public Shared Property DatabaseTimeFormat() As String
			Get
				If Len(_databasetimeFormat) = 0 Then
					Return "HH:mm:ss"
				Else
					Return _databasetimeFormat
				End If
			End Get
			Set(ByVal value As String)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect Then
					If value <> _databasetimeFormat Then
						_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
					End If
				End If
				_databasetimeFormat = value
			End Set
		End Property

		''' <summary>
		''' The character used to denote true for this database.
		''' </summary>
		Public Shared Property DatabaseBooleanTrueFormat() As String
			Get
				If Len(_databasebooleanTrueformat) = 0 Then
					Return Boolean.TrueString
				Else
					Return _databasebooleanTrueformat
				End If
			End Get
			Set(ByVal value As String)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect Then
					If value <> _databasebooleanTrueformat Then
						_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
					End If
				End If
				_databasebooleanTrueformat = value
			End Set
		End Property

		''' <summary>
		''' The character used to denote false for this database.
		''' </summary>
		Public Shared Property DatabaseBooleanFalseFormat() As String
			Get
				If Len(_databasebooleanFalseformat) = 0 Then
					Return Boolean.FalseString
				Else
					Return _databasebooleanFalseformat
				End If
			End Get
			Set(ByVal value As String)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect Then
					If value <> _databasebooleanFalseformat Then
						_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
					End If
				End If
				_databasebooleanFalseformat = value
			End Set
		End Property

		''' <summary>
		''' The character used to denote dates in the specific databnase.
		''' </summary>
		Public Shared Property DatabaseDateDelimiterChar() As Char
			Get
				' An unset Char is Chr(0), which compares equal to Nothing, so an unset delimiter
				' reads as a single quote.
				If _databaseDateDelimiterChar = Nothing Then
					Return "'"c
				Else
					Return _databaseDateDelimiterChar
				End If
			End Get
			Set(ByVal value As Char)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect AndAlso value <> _databaseDateDelimiterChar Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseDateDelimiterChar = value
			End Set
		End Property

		''' <summary>
		''' The character used to escape tokens in the specific databnase.
		''' </summary>
		Public Shared Property DatabaseTokenDelimiterCharLeft() As Char
			Get
				' There is no default here; an unset delimiter reads as Chr(0).
				Return _databaseTokenDelimiterCharLeft
			End Get
			Set(ByVal value As Char)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect AndAlso value <> _databaseTokenDelimiterCharLeft Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseTokenDelimiterCharLeft = value
			End Set
		End Property
		''' <summary>
		''' The character used to escape tokens in the specific databnase.
		''' </summary>
		Public Shared Property DatabaseTokenDelimiterCharRight() As Char
			Get
				Return _databaseTokenDelimiterCharRight
			End Get
			Set(ByVal value As Char)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect AndAlso value <> _databaseTokenDelimiterCharRight Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseTokenDelimiterCharRight = value
			End Set
		End Property

		''' <summary>
		''' Get or assign database escaped characters, for special processing.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>If no value is assigned, or set to null, then no values which require processing will be escaped.</remarks>
		Public Shared Property DatabaseEscapableChars() As Char()
			Get
				' New String of a Nothing array is an empty string, so both Nothing and an empty
				' array trigger the fill below.
				If Len(New String(_databaseEscapableChars)) = 0 Then
					' This fills an empty list from the pattern match characters and leaves index
					' 0 as Chr(0). With the default pattern {"%", "_"} the result is {Chr(0), "%",
					' "_"}, three characters. The result is stored, so later reads return it
					' unchanged.
					ReDim Preserve _databaseEscapableChars(DatabasePatternMatchChars.Length)
					DatabasePatternMatchChars.CopyTo(_databaseEscapableChars, _databaseEscapableChars.GetUpperBound(0) - DatabasePatternMatchChars.Length + 1)
				End If
				Return _databaseEscapableChars
			End Get
			Set(ByVal value As Char())
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect _
					AndAlso New String(value) <> New String(_databaseEscapableChars) Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseEscapableChars = value
			End Set
		End Property

		''' <summary>
		''' Exposes per DBMS Pattern Match characters which take special processing.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		Public Shared Property DatabasePatternMatchChars() As Char()
			Get
				' Unset pattern characters read as {"%", "_"}. This default is returned but not
				' stored.
				If Len(New String(_databasePatternMatchChars)) = 0 Then

					Return New Char() {"%"c, "_"c}
				Else
					Return _databasePatternMatchChars
				End If
			End Get
			Set(ByVal value As Char())
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect _
					AndAlso New String(value) <> New String(_databasePatternMatchChars) Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databasePatternMatchChars = value
			End Set
		End Property


		Public Shared Property DatabaseTopLimitSpecification() As Common.TopLimitSpecificationTypes
			Get
				Return _databaseTopLimitSpecification
			End Get
			Set(ByVal value As Common.TopLimitSpecificationTypes)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect _
					AndAlso value <> _databaseTopLimitSpecification Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseTopLimitSpecification = value
			End Set
		End Property

		Public Shared Property DatabaseEscapeChar() As Char()
			Get
				' New String of a Nothing or empty array is an empty string, so either case
				' installs {"\"}. Unlike the other defaults, this one is stored.
				If New String(_databaseEscapeChar) = New String(CType(Nothing, Char())) Then
					_databaseEscapeChar = New Char() {"\"c}
				End If
				Return _databaseEscapeChar
			End Get
			Set(ByVal value As Char())
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect _
					AndAlso New String(value) <> New String(_databaseEscapeChar) Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseEscapeChar = value
			End Set
		End Property

		''' <summary>
		''' Specifies whether a database requires joins be grouped with parenthesis.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Property DatabaseRequiresJoinGrouping() As Boolean
			Get
				Return _databaseRequiresJoinGrouping
			End Get
			Set(ByVal value As Boolean)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect _
					AndAlso value <> _databaseRequiresJoinGrouping Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseRequiresJoinGrouping = value
			End Set
		End Property

		''' <summary>
		''' Specifies whether the database platform used to define column aliases with an AS prefix.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks>
		''' MySQL, SQLServer, and Access use AS
		''' Oracle does use use AS, even for SQL 92 compliance.
		''' </remarks>
		Public Shared Property DatabaseUsesASInColumnAlias() As Boolean
			Get
				Return _databaseUsesASInColumnAlias
			End Get
			Set(ByVal Value As Boolean)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect _
					AndAlso Value <> _databaseUsesASInColumnAlias Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseUsesASInColumnAlias = Value
			End Set
		End Property

		Public Shared Property DatabaseEscapeCharType() As Common.DatabaseEscapeCharTypes
			Get
				Return _databaseEscapeCharType
			End Get
			Set(ByVal value As Common.DatabaseEscapeCharTypes)
				If _databaseEngineType <> Common.DatabaseEngineTypes.PresetAutoDetect AndAlso value <> _databaseEscapeCharType Then
					_databaseEngineType = Common.DatabaseEngineTypes.CustomDatabase
				End If
				_databaseEscapeCharType = value
			End Set
		End Property

		''' <summary>
		''' One of the populated database types which govern several other properties.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Property DatabaseEngineType() As Common.DatabaseEngineTypes
			Get
				Return _databaseEngineType
			End Get
			Set(ByVal value As Common.DatabaseEngineTypes)
				' The preset assigns the backing fields directly, so the CustomDatabase switch in
				' the other setters is not triggered. Values without a Case, such as
				' CustomDatabase and PresetAutoDetect, keep every current setting.
				_databaseEngineType = value
				Select Case value
					Case Common.DatabaseEngineTypes.SQLServerDatabase
						_databaseUsesASInColumnAlias = True
						_databaseEscapeChar = {"/"c}
						_databaseDateDelimiterChar = "'"c
						_databaseTokenDelimiterCharLeft = "["c
						_databaseTokenDelimiterCharRight = "]"c
						_databaseEscapeCharType = Common.DatabaseEscapeCharTypes.SQL92EscapeCharDeclared
						' _databasePatternMatchChars must be assigned before the two lines below
						' that read DatabasePatternMatchChars. Otherwise they would copy the
						' previous engine's pattern, or the default one.
						_databasePatternMatchChars = {"%"c, "_"c, "["c, "]"c}
						_databaseEscapableChars = {"'"c, _databaseEscapeChar(0)}
						' The list grows by the pattern count, and the pattern characters are
						' copied in after the quote and the escape character. For SQL Server that
						' gives {"'", "/", "%", "_", "[", "]"}, six characters.
						ReDim Preserve _databaseEscapableChars(_databaseEscapableChars.GetUpperBound(0) + DatabasePatternMatchChars.Length)
						DatabasePatternMatchChars.CopyTo(_databaseEscapableChars, _databaseEscapableChars.GetUpperBound(0) - DatabasePatternMatchChars.Length + 1)
						_databaseTopLimitSpecification = Common.TopLimitSpecificationTypes.SQLServerSpec
						_databasedateFormat = "yyyy-MM-dd"
						_databasetimeFormat = "HH:mm:ss"
						_databasebooleanTrueformat = "1"
						_databasebooleanFalseformat = "0"
						_databaseRequiresJoinGrouping = False

					Case Common.DatabaseEngineTypes.MSAccessDatabase
						_databaseUsesASInColumnAlias = True
						_databaseEscapeChar = {"["c, "]"c}
						_databaseDateDelimiterChar = "#"c
						_databaseTokenDelimiterCharLeft = "["c
						_databaseTokenDelimiterCharRight = "]"c
						_databaseEscapeCharType = Common.DatabaseEscapeCharTypes.EscapeDelimiters
						_databasePatternMatchChars = {"%"c, "_"c, "*"c, "?"c}
						_databaseEscapableChars = {"'"c, _databaseEscapeChar(0)}
						' For Access the escape character at index 0 is "[", so the list becomes
						' {"'", "[", "%", "_", "*", "?"}.
						ReDim Preserve _databaseEscapableChars(_databaseEscapableChars.GetUpperBound(0) + DatabasePatternMatchChars.Length)
						DatabasePatternMatchChars.CopyTo(_databaseEscapableChars, _databaseEscapableChars.GetUpperBound(0) - DatabasePatternMatchChars.Length + 1)
						_databaseTopLimitSpecification = Common.TopLimitSpecificationTypes.MSAccessSpec
						_databasedateFormat = "yyyy-MM-dd"
						_databasetimeFormat = "HH:mm:ss"
						_databasebooleanTrueformat = Boolean.TrueString
						_databasebooleanFalseformat = Boolean.FalseString
						_databaseRequiresJoinGrouping = True

					Case Common.DatabaseEngineTypes.MySQLDatabase
						_databaseUsesASInColumnAlias = True
						_databaseEscapeChar = {"\"c}
						_databaseDateDelimiterChar = "'"c
						_databaseTokenDelimiterCharLeft = "`"c
						_databaseTokenDelimiterCharRight = "`"c
						_databaseEscapeCharType = Common.DatabaseEscapeCharTypes.EscapeCharNotDeclared
						_databasePatternMatchChars = {"%"c, "_"c}
						_databaseEscapableChars = {"'"c, _databaseEscapeChar(0)}
						ReDim Preserve _databaseEscapableChars(_databaseEscapableChars.GetUpperBound(0) + DatabasePatternMatchChars.Length)
						DatabasePatternMatchChars.CopyTo(_databaseEscapableChars, _databaseEscapableChars.GetUpperBound(0) - DatabasePatternMatchChars.Length + 1)
						_databaseTopLimitSpecification = Common.TopLimitSpecificationTypes.MySQLSpec
						_databasedateFormat = "yyyy-MM-dd"
						_databasetimeFormat = "HH:mm:ss"
						_databasebooleanTrueformat = Boolean.TrueString
						_databasebooleanFalseformat = Boolean.FalseString
						_databaseRequiresJoinGrouping = False

					Case Common.DatabaseEngineTypes.PostgreSQLDatabase
						_databaseUsesASInColumnAlias = True
						_databaseEscapeChar = {"\"c}
						_databaseDateDelimiterChar = "'"c
						_databaseTokenDelimiterCharLeft = "["c
						_databaseTokenDelimiterCharRight = "]"c
						_databaseEscapeCharType = Common.DatabaseEscapeCharTypes.EscapeCharNotDeclared
						_databasePatternMatchChars = {"%"c, "_"c}
						_databaseEscapableChars = {"'"c, _databaseEscapeChar(0)}
						ReDim Preserve _databaseEscapableChars(_databaseEscapableChars.GetUpperBound(0) + DatabasePatternMatchChars.Length)
						DatabasePatternMatchChars.CopyTo(_databaseEscapableChars, _databaseEscapableChars.GetUpperBound(0) - DatabasePatternMatchChars.Length + 1)
						_databaseTopLimitSpecification = Common.TopLimitSpecificationTypes.PostgreSQLSpec
						_databasedateFormat = "yyyy-MM-dd"
						_databasetimeFormat = "HH:mm:ss"
						_databasebooleanTrueformat = Boolean.TrueString
						_databasebooleanFalseformat = Boolean.FalseString
						_databaseRequiresJoinGrouping = False

					Case Common.DatabaseEngineTypes.Oracle9PlusDatabase
						_databaseUsesASInColumnAlias = False
						_databaseEscapeChar = {"\"c}
						_databaseDateDelimiterChar = "'"c
						_databaseTokenDelimiterCharLeft = """"c
						_databaseTokenDelimiterCharRight = """"c
						_databaseEscapeCharType = Common.DatabaseEscapeCharTypes.SQL92EscapeCharDeclared
						_databasePatternMatchChars = {"%"c, "_"c}
						_databaseEscapableChars = {"'"c, _databaseEscapeChar(0)}
						ReDim Preserve _databaseEscapableChars(_databaseEscapableChars.GetUpperBound(0) + DatabasePatternMatchChars.Length)
						DatabasePatternMatchChars.CopyTo(_databaseEscapableChars, _databaseEscapableChars.GetUpperBound(0) - DatabasePatternMatchChars.Length + 1)
						_databaseTopLimitSpecification = Common.TopLimitSpecificationTypes.OracleSpec
						_databasedateFormat = "yyyy-MM-dd"
						_databasetimeFormat = "HH:mm:ss"
						_databasebooleanTrueformat = Boolean.TrueString
						_databasebooleanFalseformat = Boolean.FalseString
						_databaseRequiresJoinGrouping = False

				End Select
			End Set
		End Property

		''' <summary>
		'''  Gives access to the internal RegularExpression library, generally
		'''  used for creating criteria.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared ReadOnly Property RegEx() As cRegExLib
			Get
				' This is created lazily and shared by all schemas; LoadGlobalSettings replaces it
				' for all of them.
				If _regexLib Is Nothing Then
					_regexLib = New cRegExLib
				End If

				Return _regexLib
			End Get
		End Property

		''' <overloads>
		''' Validate the internal state of the schema and it's data.
		''' </overloads>
		'''------------------------------------------------------------------
		''' <summary>
		''' Validate the internal state of the schema and it's data
		''' </summary>
		''' <returns>True if valid</returns>
		Public Function IsValid() As Boolean
			Return Me.IsValid(False)
		End Function

		''' <summary>
		''' Validate the internal state of the schema and it's data
		''' </summary>
		''' <param name="throwException">Whether or not errors in validating should cause an exception to be thrown.</param>
		''' <returns>True if error free</returns>
		''' <exception cref="Exceptions.Schema.SchemaInvalidException">If the schema is invalid.</exception>
		Public Function IsValid(ByVal throwException As Boolean) As Boolean
			If Me.ContainsCircularRelations Then
				If Not throwException Then Return False
				Throw New Exceptions.Schema.SchemaInvalidException("Schema contains circular relationships")
			End If
			Return True
		End Function

		''' <summary>
		''' Determines if the relation structure contains circular constraints.
		''' </summary>
		''' <returns>True if the Schema contains a circular relation.</returns>
		Public Function ContainsCircularRelations() As Boolean
			Dim circularTest As Common.GenericCollection = New Common.GenericCollection
			' Only tables reachable from the first table through relations are examined. A loop
			' among tables not connected to it is not reported.
			If Me.Tables.Count > 0 Then
				Return ContainsCircularRelations(Me.Tables.Item(0), circularTest, Nothing)
			Else
				'A schema without tables cannot be circular.
				Return False
			End If
		End Function

		''' <summary>
		''' Determines if Circular Relations have been detected.
		''' </summary>
		''' <param name="tbl">The table to examine.</param>
		''' <param name="tblHistory">A collection of tables processed thus far.  The test table will be added if not found.</param>
		''' <param name="recursedFrom">The table we are recursing from.</param>
		''' <returns>True if a circular relation is detected, false if not.</returns>
		''' <remarks></remarks>
		Private Function ContainsCircularRelations(tbl As cTable, tblHistory As Common.GenericCollection, recursedFrom As cTable) As Boolean
			' Relations are followed in both directions, skipping only the one that leads straight
			' back to recursedFrom. So any undirected loop counts as circular. With A→B, A→C, B→D
			' and C→D the walk reaches a table already in tblHistory and returns True. Two
			' relations between the same pair of tables also count.
			For Each rel As cRelation In tbl.ChildRelations
				If Not Object.ReferenceEquals(rel.ChildTable, recursedFrom) Then
					If Not tblHistory.Contains(rel.ChildTable) Then
						tblHistory.Add(rel.ChildTable)
						If ContainsCircularRelations(rel.ChildTable, tblHistory, tbl) Then
							Return True
						End If
					Else
						Return True
					End If
				End If
			Next rel

			For Each rel As cRelation In tbl.ParentRelations
				If Not Object.ReferenceEquals(rel.ParentTable, recursedFrom) Then
					If Not tblHistory.Contains(rel.ParentTable) Then
						tblHistory.Add(rel.ParentTable)
						If ContainsCircularRelations(rel.ParentTable, tblHistory, tbl) Then
							Return True
						End If
					Else
						Return True
					End If
				End If
			Next rel

			'If we made it this far with no truthy condition found,
			'Then report false.
			Return False
		End Function
	End Class


End Namespace
