Option Strict On
Option Explicit On

Namespace HelpAPI
    ''' <summary>
    ''' Shows help in the viewer that the format names: the HTML Help viewer for .chm files, the
    ''' browser for web pages, and a RoboHelp server's help window for RoboEnterprize.
    ''' </summary>
    Public Class CRoboHelpAPI
        Private Const HH_DISPLAY_TOC As Integer = &H1
        Private Const HH_DISPLAY_INDEX As Integer = &H2
        Private Const HH_DISPLAY_SEARCH As Integer = &H3
        Private Const HH_HELP_CONTEXT As Integer = &HF

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returns False when nothing was shown: no address, an Inherit format, or a viewer that
        ''' is not available on this machine.
        ''' </summary>
        ''' <param name="address">The online address or the full path of the offline file.</param>
        Public Function ShowHelp(ByVal address As String, ByVal navigator As HelpInfoProvider.HelpContext, ByVal topic As Integer, ByVal format As HelpFormats) As Boolean
            If String.IsNullOrEmpty(address) Then Return False
            Try
                Select Case format
                    Case HelpFormats.HTMLChmHelp
                        Return ShowHtmlHelp(address, navigator, topic) <> 0
                    Case HelpFormats.WebPageHelp, HelpFormats.RoboWebHelp
                        Process.Start(address)
                        Return True
                    Case HelpFormats.RoboEnterprize
                        Return ShowRoboWindow(address, navigator, topic)
                    Case Else
                        Return False
                End Select
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is ComponentModel.Win32Exception
                Trace.TraceWarning("Help viewer not available: {0}", ex.Message)
                Return False
            End Try
        End Function

        Private Shared Function ShowHtmlHelp(ByVal file As String, ByVal navigator As HelpInfoProvider.HelpContext, ByVal topic As Integer) As Integer
            Select Case navigator
                Case HelpInfoProvider.HelpContext.Context
                    Return CWin32API.HtmlHelp(0, file, HH_HELP_CONTEXT, topic)
                Case HelpInfoProvider.HelpContext.Index
                    Return CWin32API.HtmlHelp(0, file, HH_DISPLAY_INDEX, 0)
                Case HelpInfoProvider.HelpContext.Search
                    Dim query As New HH_FTS_QUERY
                    query.cbStruct = Runtime.InteropServices.Marshal.SizeOf(query)
                    query.pszSearchQuery = String.Empty
                    Return CWin32API.HtmlHelp(0, file, HH_DISPLAY_SEARCH, query)
                Case Else
                    Return CWin32API.HtmlHelp(0, file, HH_DISPLAY_TOC, 0)
            End Select
        End Function

        ''' <summary>
        ''' Asks the RoboHelp server at the address's host for the help window of the topic and
        ''' opens its address.
        ''' </summary>
        Private Shared Function ShowRoboWindow(ByVal address As String, ByVal navigator As HelpInfoProvider.HelpContext, ByVal topic As Integer) As Boolean
            Dim server As String = New Uri(address).Authority
            Dim engine As New RoboEngine.CRoboEngine
            If Not engine.IsServerOnline(server) Then Return False
            Dim window As RoboEngine.CRoboEngineWindow = engine.RoboWindow(server, navigator.ToString, topic.ToString, New Uri(address).AbsolutePath)
            If window Is Nothing Then Return False
            Process.Start(window.m_strHelpURL)
            Return True
        End Function
    End Class
End Namespace
