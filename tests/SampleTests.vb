Imports System.IO
Imports System.Windows.Forms
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.SQLDesignerSample1
Imports Dalteno.SQLDesigner.WinUI
Imports Xunit

''' <summary>
''' Starts the sample program once, as a user does, with its settings under a folder of the test's
''' own, and ends it once its first run has left the settings and sample data in place. The
''' windows the tests open in-process then start from the settings that first run wrote.
''' </summary>
Public Class SampleFirstRun
    Implements IDisposable
    Public ReadOnly Home As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
    Public ReadOnly SettingsFile As String = Path.Combine(Home, "Dalteno", "SQLDesigner Sample", "Settings.xml")

    Public ReadOnly GlobalSettingsFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Dalteno", "SQLDesigner Sample", "SQLDesigner.gxml")

    Public Sub New()
        ' A first run on this machine: no global settings installed yet, so nothing asks to revert them.
        File.Delete(GlobalSettingsFile)
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DaltenoSQLDesignerSQLDesignerSam.exe") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("XDG_DATA_HOME") = Home
        Using program As Process = Process.Start(start)
            Dim until As Date = Now.AddSeconds(60)
            While Not (File.Exists(SettingsFile) AndAlso File.ReadAllText(SettingsFile).Contains("GlobalConfigFile")) AndAlso Now < until
                Threading.Thread.Sleep(200)
            End While
            program.Kill()
        End Using
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Home)
        File.Copy(SettingsFile, Path.Combine(Path.GetDirectoryName(Application.LocalUserAppDataPath), "Settings.xml"), True)
        Main = New fSample
        Main.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>The program's one main window, as MainClass runs it.</summary>
    Public ReadOnly Main As fSample

    Public Sub Dispose() Implements IDisposable.Dispose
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

    Public Sub New(ByVal firstRun As SampleFirstRun)
        _firstRun = firstRun
        _main = firstRun.Main
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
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
        QueryList.SelectedIndex = QueryList.FindStringExact(name)
        Find(Of Button)("btn_LoadQuery").PerformClick()
    End Sub

    Private Function NewQueryMenu() As MenuItem
        Return _main.Menu.MenuItems.Cast(Of MenuItem).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)).Single(Function(m) m.Text.Contains("New Query"))
    End Function

    <Fact>
    Public Sub FirstRunLeavesSettingsAndSampleDataAndListsThem()
        Assert.Equal(Path.GetDirectoryName(_firstRun.SettingsFile), _main.DataDir)
        Assert.True(File.Exists(Path.Combine(_main.DataDir, "Sample.xds")))
        Assert.True(File.Exists(Path.Combine(_main.DataDir, "Orders by City.xdq")))
        Assert.True(File.Exists(_firstRun.GlobalSettingsFile))
        Assert.Equal(_firstRun.GlobalSettingsFile, cSchema.GlobalSettingsFilePath)
        Assert.Contains("Orders by City", QueryList.Items.Cast(Of Object).Select(Function(i) i.ToString))
        Assert.Equal({"Based on Schema: Sample"}, NewQueryMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
    End Sub

    <Fact>
    Public Sub LoadedQueryIsBoundToBothPanelsAndViewSqlShowsItsSql()
        LoadListedQuery("Orders by City")
        Dim shown As String = Nothing
        MiniTests.WhenShown(Of fViewSQL)(
            Sub(f)
                shown = f.Controls.Find("txt_SQL", True).Single().Text
                MiniTests.Click(f, "btn_Close")
            End Sub)
        Find(Of Button)("btn_ViewSQL").PerformClick()

        Assert.Same(LoadedQuery, Find(Of uQueryPanel)("qp_ReturnSet").Query)
        Assert.Equal(LoadedQuery.SQL(), shown)
        Assert.Contains("WHERE Customers.City = 'London'", shown)
    End Sub

    <Fact>
    Public Sub NewQuerySavedAndLoadedAgainGivesTheSameSql()
        MiniTests.WhenShown(Of fPrompt)(
            Sub(f)
                f.Controls.Find("txt", True).Single().Text = "Big orders"
                MiniTests.Click(f, "btn_OK")
            End Sub)
        NewQueryMenu.MenuItems(0).PerformClick()
        Dim query As cQuery = LoadedQuery
        Dim rf As cReturnField = query.ReturnFields.NewReturnField()
        query.ReturnFields.Add(rf)
        rf.FieldName = "Customers.Name"
        Dim cnd As cCondition = query.WhereConditions.NewCondition()
        cnd.ComparisonField = query.Schema.FindFieldByName("Orders.Amount", False)
        cnd.ComparisonTypeName = "greater than"
        cnd.ConditionValue(0) = "100"
        Dim expected As String = query.SQL()
        _main.SaveQuery(False)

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
        Dim queries As Integer = Directory.GetFiles(_main.DataDir, "*.xdq").Length
        MiniTests.WhenShown(Of fPrompt)(Sub(f) MiniTests.Click(f, "btn_Cancel"))
        NewQueryMenu.MenuItems(0).PerformClick()

        Assert.Same(loaded, LoadedQuery)
        Assert.Equal(queries, Directory.GetFiles(_main.DataDir, "*.xdq").Length)
    End Sub

End Class
