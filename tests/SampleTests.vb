Imports System.Data
Imports System.IO
Imports System.Windows.Forms
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.SQLDesignerSample1
Imports Dalteno.SQLDesigner.WinUI
Imports Dalteno.SQLDesigner.Engine.Common
Imports Xunit

''' <summary>
''' Starts the sample program once, as a user does, with its settings under a folder of the test's
''' own, and ends it once its first run has left the settings and sample data in place. The
''' windows the tests open in-process then start from the settings that first run wrote.
''' </summary>
Public Class SampleFirstRun
    Implements IDisposable
    ''' <summary>
    ''' A new temporary folder for each fixture, so the first run never finds settings left by an
    ''' earlier run.
    ''' </summary>
    Public ReadOnly Home As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The program is expected to write here, beneath Home, because the child process gets
    ''' XDG_DATA_HOME set to Home.
    ''' </summary>
    Public ReadOnly SettingsFile As String = Path.Combine(Home, "Dalteno", "SQLDesigner Sample", "Settings.xml")

    ''' <summary>
    ''' Machine-wide and outside Home, so it survives between runs; the constructor deletes it so
    ''' every fixture starts as a first run.
    ''' </summary>
    Public ReadOnly GlobalSettingsFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Dalteno", "SQLDesigner Sample", "SQLDesigner.gxml")

    Public Sub New()
        ' A first run on this machine: no global settings installed yet, so nothing asks to revert them.
        File.Delete(GlobalSettingsFile)
        ' The executable is run through mono with its path quoted, so spaces in the base directory
        ' survive. UseShellExecute must be False for the EnvironmentVariables set next to reach
        ' the child.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DaltenoSQLDesignerSQLDesignerSam.exe") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("XDG_DATA_HOME") = Home
        Using program As Process = Process.Start(start)
            ' Polls every 200 ms for up to 60 seconds until the settings file exists and contains
            ' GlobalConfigFile, taken as the sign that the first run has written its settings. At
            ' the deadline the loop ends anyway, and the Copy below then fails if the file is
            ' missing.
            Dim until As Date = Now.AddSeconds(60)
            While Not (File.Exists(SettingsFile) AndAlso File.ReadAllText(SettingsFile).Contains("GlobalConfigFile")) AndAlso Now < until
                Threading.Thread.Sleep(200)
            End While
            ' The program is ended without a normal shutdown; Using then releases the Process
            ' object.
            program.Kill()
        End Using
        ' Set in this process as well, so the windows the tests open here resolve the same folders
        ' the child used.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Home)
        ' Copies the first run's settings into the folder above this process's own
        ' LocalUserAppDataPath, overwriting any copy already there, so the fSample created next
        ' starts from them.
        File.Copy(SettingsFile, Path.Combine(Path.GetDirectoryName(Application.LocalUserAppDataPath), "Settings.xml"), True)
        Main = New fSample
        Main.Show()
        ' DoEvents handles the messages queued by Show, so the window's load work has run before
        ' any test touches it.
        Application.DoEvents()
    End Sub

    ''' <summary>The program's one main window, as MainClass runs it.</summary>
    Public ReadOnly Main As fSample

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the window is disposed; Home and the global settings file stay on disk.
        Main.Dispose()
    End Sub
End Class

''' <summary>
''' Drives the sample program's main window as MainClass starts it.
''' </summary>
<Collection("Engine")>
Public Class SampleTests
    Implements IClassFixture(Of SampleFirstRun)

    Private ReadOnly _firstRun As SampleFirstRun
    Private ReadOnly _main As fSample

    ''' <summary>
    ''' xUnit builds one SampleFirstRun for the whole class and passes that same instance to every
    ''' test, so all tests here drive one window. Loaded queries, saved files and the selected
    ''' database carry over from test to test.
    ''' </summary>
    Public Sub New(ByVal firstRun As SampleFirstRun)
        _firstRun = firstRun
        _main = firstRun.Main
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' Single throws when the name matches no control or more than one, so a renamed control
        ' shows up as a test error rather than a null.
        Return CType(_main.Controls.Find(name, True).Single(), T)
    End Function

    Private ReadOnly Property QueryList As ListBox
        Get
            Return Find(Of ListBox)("lst_QueryList")
        End Get
    End Property

    Private ReadOnly Property LoadedQuery As cQuery
        Get
            Return Find(Of uQueryPanel)("qp_Criteria").Query
        End Get
    End Property

    Private Sub LoadListedQuery(ByVal name As String)
        ' FindStringExact matches the whole item text, ignoring case; the load button then loads
        ' whatever item is selected.
        QueryList.SelectedIndex = QueryList.FindStringExact(name)
        Find(Of Button)("btn_LoadQuery").PerformClick()
    End Sub

    Private Shared Function SubMenu(ByVal f As Form, ByVal text As String) As MenuItem
        ' Looks only one level down, at the direct children of each top-level menu. Single needs
        ' exactly one item whose text contains the given words; matching on a substring lets text
        ' with accelerator marks still match.
        Return f.Menu.MenuItems.Cast(Of MenuItem).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)).Single(Function(m) m.Text.Contains(text))
    End Function

    Private Function NewQueryMenu() As MenuItem
        Return SubMenu(_main, "New Query")
    End Function

    <Fact>
    Public Sub FirstRunLeavesSettingsAndSampleDataAndListsThem()
        ' DataDir must be the folder holding the settings file under Home, not a shared location.
        Assert.Equal(Path.GetDirectoryName(_firstRun.SettingsFile), _main.DataDir)
        Assert.True(File.Exists(Path.Combine(_main.DataDir, "Sample.xds")))
        Assert.True(File.Exists(Path.Combine(_main.DataDir, "Orders by City.xdq")))
        Assert.True(File.Exists(_firstRun.GlobalSettingsFile))
        Assert.Equal(_firstRun.GlobalSettingsFile, cSchema.GlobalSettingsFilePath)
        Assert.Contains("Orders by City", QueryList.Items.Cast(Of Object).Select(Function(i) i.ToString))
        ' Exactly one schema is offered under New Query, and it is named after the sample schema.
        Assert.Equal({"Based on Schema: Sample"}, NewQueryMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
    End Sub

    <Fact>
    Public Sub LoadedQueryIsBoundToBothPanelsAndViewSqlShowsItsSql()
        LoadListedQuery("Orders by City")
        Dim shown As String = Nothing
        ' Armed before the click because btn_ViewSQL shows fViewSQL modally and only returns once
        ' the action has closed it.
        MiniTests.WhenShown(Of fViewSQL)(
            Sub(f)
                shown = f.Controls.Find("txt_SQL", True).Single().Text
                MiniTests.Click(f, "btn_Close")
            End Sub)
        Find(Of Button)("btn_ViewSQL").PerformClick()

        ' Both panels must hold the very same cQuery object, not copies.
        Assert.Same(LoadedQuery, Find(Of uQueryPanel)("qp_ReturnSet").Query)
        Assert.Equal(LoadedQuery.SQL(), shown)
        Assert.Contains("WHERE Customers.City = 'London'", shown)
    End Sub

    <Fact>
    Public Sub NewQuerySavedAndLoadedAgainGivesTheSameSql()
        ' New Query asks for a name through fPrompt; the timer answers "Big orders" and confirms.
        MiniTests.WhenShown(Of fPrompt)(
            Sub(f)
                f.Controls.Find("txt", True).Single().Text = "Big orders"
                MiniTests.Click(f, "btn_OK")
            End Sub)
        ' MenuItems(0) is the single schema entry that the first-run test checks for.
        NewQueryMenu.MenuItems(0).PerformClick()
        Dim query As cQuery = LoadedQuery
        Dim rf As cReturnField = query.ReturnFields.NewReturnField()
        query.ReturnFields.Add(rf)
        rf.FieldName = "Customers.Name"
        Dim cnd As cCondition = query.WhereConditions.NewCondition()
        cnd.ComparisonField = query.Schema.FindFieldByName("Orders.Amount", False)
        cnd.ComparisonTypeName = "greater than"
        cnd.ConditionValue(0) = "100"
        ' The SQL is captured before saving so that the query read back from disk can be compared
        ' with the one built in memory.
        Dim expected As String = query.SQL()
        _main.SaveQuery(False)

        ' Loading a different query first means the second load has to build a new cQuery from the
        ' saved file, which the NotSame check confirms.
        LoadListedQuery("Orders by City")
        LoadListedQuery("Big orders")
        Assert.NotSame(query, LoadedQuery)
        Assert.Equal(expected, LoadedQuery.SQL())
        Assert.Contains("Orders.Amount > 100", expected)
    End Sub

    <Fact>
    Public Sub CancelAtTheQueryNamePromptCreatesNothing()
        LoadListedQuery("Orders by City")
        Dim loaded As cQuery = LoadedQuery
        ' Counted before the prompt, so any query file written by a cancelled prompt would change
        ' the count.
        Dim queries As Integer = Directory.GetFiles(_main.DataDir, "*.xdq").Length
        MiniTests.WhenShown(Of fPrompt)(Sub(f) MiniTests.Click(f, "btn_Cancel"))
        NewQueryMenu.MenuItems(0).PerformClick()

        Assert.Same(loaded, LoadedQuery)
        Assert.Equal(queries, Directory.GetFiles(_main.DataDir, "*.xdq").Length)
    End Sub

    <Fact>
    Public Sub SchemaDesignerClosedFromItsMenuOpensAgain()
        Dim schema As cSchema = Nothing
        ' The second pass shows that the designer can be opened again after being closed from its
        ' own menu.
        For Each time As Integer In {1, 2}
            SubMenu(_main, "Edit Schema").MenuItems(0).PerformClick()
            ' Single also proves that the designer from the first pass is no longer among the open
            ' forms.
            Dim designer As fSchema = Application.OpenForms.OfType(Of fSchema).Single()
            Assert.True(designer.Visible)
            schema = designer.Schema
            SubMenu(designer, "Close Designer").PerformClick()
        Next
        Assert.Empty(Application.OpenForms.OfType(Of fSchema))
        ' The designer's table layout marks the schema edited; other tests would be asked to save it.
        schema.NeedsSaving = False
    End Sub

    <Fact>
    Public Sub TheDecadeFunctionFillsIsBetweenAndIsNotBetween()
        ' The engine type is static and sets the SQL dialect, which gives the quoted date form the
        ' patterns below expect.
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        ' Reads the Sample.xds that the first run left in DataDir.
        Dim query As New cQuery(New cSchema("Sample.xds", _main.DataDir))
        ' The query asks the main window for its function names and results through these two
        ' events; without handlers, "decade of 1990" has no value.
        AddHandler query.QueryNeedsFunctionList, AddressOf _main.QueryNeedsFunctionList
        AddHandler query.QueryNeedsFunctionResult, AddressOf _main.QueryNeedsFunctionResult
        Dim rf As cReturnField = query.ReturnFields.NewReturnField()
        query.ReturnFields.Add(rf)
        rf.FieldName = "Orders.OrderID"
        Dim cnd As cCondition = query.WhereConditions.NewCondition()
        cnd.ComparisonField = query.Schema.FindFieldByName("Orders.OrderDate", False)
        cnd.ValueSourceType = ValueSourceTypes.FunctionResult
        ' "decade of 1990" should fill both ends of the range: 1990-01-01 to 1999-12-31.
        cnd.ValueSourceTitle = "decade of 1990"

        cnd.ComparisonTypeName = "is between"
        ' \s+ lets the SQL break the line before AND.
        Assert.Matches("Orders.OrderDate BETWEEN '1990-01-01'\s+AND '1999-12-31'", query.SQL())
        cnd.ComparisonTypeName = "is not between"
        Assert.Matches("Orders.OrderDate NOT BETWEEN '1990-01-01'\s+AND '1999-12-31'", query.SQL())
    End Sub

    ' The database jobs run against the sample database on this machine (stubs/sampledb) through
    ' the OLE DB stand-in.
    Private Const SampleDatabase As String = "Provider=MySQLProv;Server=127.0.0.1;Database=sqldesigner_sample;User Id=sqldesigner;Password=sqldesigner"

    ''' <summary>File > Select Database > Select Using Connection String, as a user fills it in.</summary>
    Private Sub SelectDatabase(ByVal connectionString As String)
        MiniTests.WhenShown(Of fDBSelector)(
            Sub(f)
                ' The engine enum value is used directly as the list index, so the combo's item
                ' order must follow DatabaseEngineTypes.
                CType(f.Controls.Find("cbo_DBMSType", True).Single(), ComboBox).SelectedIndex = DatabaseEngineTypes.MySQLDatabase
                f.Controls.Find("txt_DBCS_ConnString", True).Single().Text = connectionString
                f.Controls.Find("txt_DBConnStrDataDir", True).Single().Text = _main.DataDir
                MiniTests.Click(f, "btn_OK")
            End Sub)
        ' Searches the third menu level and also every second-level item itself, since the
        ' connection-string item sits deeper than SubMenu looks. First takes the earliest item
        ' whose text contains the label, accelerator mark included.
        _main.Menu.MenuItems.Cast(Of MenuItem).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)) _
            .SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem).Concat({m})).First(Function(m) m.Text.Contains("&Connection String")).PerformClick()
    End Sub

    <Fact>
    Public Sub RunQueryShowsTheRowsTheSqlSelects()
        SelectDatabase(SampleDatabase)
        LoadListedQuery("Orders by City")
        Dim rows As DataView = Nothing
        MiniTests.WhenShown(Of fQueryResult)(
            Sub(f)
                ' The rows are taken from the grid's DataSource while the result dialog is still
                ' open, and the dialog is closed after that.
                rows = CType(CType(f.Controls.Find("dg", True).Single(), DataGrid).DataSource, DataView)
                MiniTests.Click(f, "btn_Close")
            End Sub)
        Find(Of Button)("btn_RunQuery").PerformClick()

        ' The names are sorted before comparing so the database's row order does not matter; the
        ' expected list keeps a repeated name, so duplicate rows must come through.
        Assert.Equal({"Thomas Hardy", "Thomas Hardy", "Victoria Ashworth"}, rows.Cast(Of DataRowView).Select(Function(r) CStr(r("Name"))).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub FieldValuesFromSqlComeFromTheDatabase()
        SelectDatabase(SampleDatabase)
        LoadListedQuery("Orders by City")
        Dim city As cField = LoadedQuery.Schema.FindFieldByName("Customers.City", False)
        ' Changes the loaded schema's field in memory so its value list comes from this SQL, run
        ' on the selected database, with City as both the stored value and the shown text.
        city.ValueData.ValueDataType = ValueDataTypes.QueryResultList
        city.ValueData.ValueDataDefinition = "SELECT DISTINCT City FROM Customers"
        city.ValueData.ValueDataValueID = "City"
        city.ValueData.ValueDataValueDisp = "City"

        ' UIObject of the first where condition is the row control the criteria panel built for
        ' it.
        Dim row As uCriteriaRow = CType(CType(LoadedQuery.WhereConditions.ChildCondition(0), cCondition).UIObject, uCriteriaRow)
        Dim link As LinkLabel = row.GetReferenceToFirstValueLabel()
        Find(Of uQueryPanel)("qp_Criteria").ActivateEditor(row, link, False)
        ' The editor opens beside the link, in the link's parent control.
        Dim editor As ComboBox = link.Parent.Controls.OfType(Of Editors.SingleSelectList).Single()

        ' The list starts with a blank entry, followed by the cities in the order the query
        ' returns them.
        Assert.Equal({"", "London", "Berlin", "Mexico City"}, editor.Items.Cast(Of Object).Select(Function(i) editor.GetItemText(i)))
    End Sub

    <Fact>
    Public Sub DirectConnectionListsAndImportsTheDatabasesTables()
        Dim designer As New Form
        Dim panel As New uSchemaPanel
        designer.Controls.Add(panel)
        designer.Show()
        ' A schema built from an empty DataSet named Imported has no tables, so the Single below
        ' sees only what the import adds.
        panel.Schema = New cSchema(New DataSet("Imported"), panel)
        panel.ConnectionStringSet(SampleDatabase, False)
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        Dim tables As String() = Nothing, views As String() = Nothing
        ' Armed before AddNewDatabaseObjects, which shows fDBSelect modally.
        MiniTests.WhenShown(Of fDBSelect)(
            Sub(f)
                Dim tableList As CheckedListBox = CType(f.Controls.Find("ckl_Tables", True).Single(), CheckedListBox)
                tables = tableList.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
                views = CType(f.Controls.Find("ckl_Views", True).Single(), CheckedListBox).Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
                ' Only Orders is ticked, so only that table should be imported.
                tableList.SetItemChecked(Array.IndexOf(tables, "sqldesigner_sample.Orders"), True)
                MiniTests.Click(f, "btn_OK")
            End Sub)
        panel.AddNewDatabaseObjects()
        ' The form is disposed before the asserts; the imported schema is still reached through
        ' panel.Schema.
        designer.Dispose()

        Assert.Equal({"sqldesigner_sample.Customers", "sqldesigner_sample.Orders"}, tables)
        Assert.Equal({"sqldesigner_sample.LondonCustomers"}, views)
        ' The imported fields keep the column order of the Orders table.
        Assert.Equal({"OrderID", "CustomerID", "OrderDate", "Amount"}, panel.Schema.Tables.Cast(Of cTable).Single().Fields.Cast(Of cField).Select(Function(f) f.FieldName))
    End Sub

    <Fact>
    Public Sub AWrongConnectionStringGivesTheProgramsMessage()
        ' A Jet provider string; running the query with it should fail to connect and show the
        ' program's own message.
        SelectDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(_main.DataDir, "WestWind2000.mdb"))
        LoadListedQuery("Orders by City")
        Dim title As String = Nothing
        ' fSample is left out so that the main window, which is also open, is not taken for the
        ' message box.
        MiniTests.WhenShown(Of Form)(
            Sub(f)
                title = f.Text
                f.Close()
            End Sub, GetType(fSample))
        Find(Of Button)("btn_RunQuery").PerformClick()

        Assert.Equal("Connection Failed", title)
    End Sub

End Class
