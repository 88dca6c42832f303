Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Dalteno.Components.HelpLib
Imports Dalteno.Components.HelpLib.RoboEngine
Imports Xunit

Public Class HelpTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own log file and form,
    ''' and the constructor and Dispose run around it.
    ''' </summary>
    Private ReadOnly _log As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".log")
    Private ReadOnly _form As New Form
    Private ReadOnly _control As New TextBox
    Private ReadOnly _help As New HelpInfoProvider

    Public Sub New()
        ' The variable is process-wide; the log it names is where LaunchFor reads what the viewer
        ' was asked, and Dispose clears the variable again.
        Environment.SetEnvironmentVariable("HHCTRL_LOG", _log)
        _form.Controls.Add(_control)
        ' Mode, file and format are set on the form only, and the expected log lines show that the
        ' text box's getters return them; navigator and topic number are set on the text box
        ' itself.
        _help.SetHelpMode(_form, HelpInfoProvider.HelpModes.OffLineMode)
        _help.SetHelpNameSpaceOffLine(_form, "/opt/help/Guide.chm")
        _help.SetHelpOffLineFormat(_form, HelpInfoProvider.HelpInfoFormats.HTMLChmHelp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
        Environment.SetEnvironmentVariable("HHCTRL_LOG", Nothing)
    End Sub

    ''' <summary>Launches help for the control as F1 in the sample program does; returns what the viewer was asked.</summary>
    Private Function LaunchFor(ByVal navigator As HelpInfoProvider.HelpContext) As String
        _help.SetHelpNavigator(_control, navigator)
        _help.SetHelpTopicNum(_control, 42)
        HelpHelper.LaunchHelp(_help.GetHelpMode(_control), _help.GetHelpNavigator(_control), _help.GetHelpTopicNum(_control),
                              _help.GetHelpOnLineFormat(_control), _help.GetHelpOffLineFormat(_control),
                              _help.GetHelpNameSpaceOnLine(_control), _help.GetHelpNameSpaceOffLine(_control))
        ' Each log line holds the help file, the command number and its argument, separated by
        ' tabs.
        Return File.ReadAllLines(_log).Last()
    End Function

    <Fact>
    Public Sub OfflineChmHelpOpensTheControlsTopic()
        ' The Context navigator sends the control's topic number, 42, as the argument.
        Assert.Equal("/opt/help/Guide.chm" & vbTab & "15" & vbTab & "42", LaunchFor(HelpInfoProvider.HelpContext.Context))
    End Sub

    <Fact>
    Public Sub NavigatorsSendTheirCommands()
        ' These navigators do not send the topic number: the table of contents sends 0 and search
        ' sends search:.
        Assert.Equal("/opt/help/Guide.chm" & vbTab & "1" & vbTab & "0", LaunchFor(HelpInfoProvider.HelpContext.TableOfContents))
        Assert.Equal("/opt/help/Guide.chm" & vbTab & "3" & vbTab & "search:", LaunchFor(HelpInfoProvider.HelpContext.Search))
    End Sub

    ''' <summary>A port on 127.0.0.1 that nothing listens on.</summary>
    Friend Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    <Fact>
    Public Sub RoboEngineSearchesOpensWindowsAndStaysOnline()
        Using server As New RoboHelpServer(FreePort())
            Dim engine As New CRoboEngine
            ' The server must be reported online on each of three successive probes.
            Assert.True(engine.IsServerOnline(server.Server))
            Assert.True(engine.IsServerOnline(server.Server))
            Assert.True(engine.IsServerOnline(server.Server))

            ' Only topic 2 holds both words, schema and relations, in its title and summary, so it
            ' is the single result, with rank 2, and the following NextItem gives Nothing.
            Dim results As CRoboEngineResultEnum = engine.Search(server.Server, String.Empty, "schema relations")
            Dim first As CRoboEngineResult = results.NextItem()
            Assert.Equal("Designing a schema", first.m_strTitle)
            Assert.Equal(2, first.m_nRank)
            Assert.Null(results.NextItem())

            ' Data 4 selects the topic numbered 4, whose URL run_query.htm the engine turns into a
            ' full URL under /Robo/Bin/ on the server.
            Dim window As CRoboEngineWindow = engine.RoboWindow(server.Server, "Context", "4", String.Empty)
            Assert.Equal("http://" & server.Server & "/Robo/Bin/run_query.htm", window.m_strHelpURL)
            Assert.Equal("HelpWindow", window.m_strWindowName)
        End Using
    End Sub

End Class
