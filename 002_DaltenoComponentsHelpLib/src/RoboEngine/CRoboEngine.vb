' Wraps a remote help search service behind three helper types. CRoboEngine builds a
' RoboEngineService proxy aimed at a given server, calls it, and hands the returned XML string to
' a holder class for parsing. CRoboEngineWindow parses one Window description into public fields.
' CRoboEngineResultEnum parses search hits into parallel lists that callers walk with NextItem
' after SetData. Failures inside the RoboWindow and Search calls are swallowed, so callers get
' Nothing instead of an exception, while IsServerOnline probes a separate page over plain HTTP.
Imports System.Net
Imports System.Xml

Namespace RoboEngine

#Region "CRoboEngineWindow"

    ''' <summary>
    ''' Plain data holder for a help window's name, URL, toolbar flags and position; every field is
    ''' public and SetData overwrites it.
    ''' </summary>
    Public Class CRoboEngineWindow

        Public Sub New()
        End Sub

        Public m_strWindowName As String = "_blank"
        Public m_strHelpURL As String = "about:blank"
        Public m_bUseProp As Boolean = False
        Public m_bToolbar As Boolean = m_bLocation = m_bDirectories = m_bStatus = m_bScrollbars = m_bMenubar = m_bResizable
        Public m_bLocation, m_bDirectories As Boolean
        Public m_bStatus, m_bScrollbars, m_bMenubar, m_bResizable As Boolean
        Public m_nLeft As Integer = CInt(m_nTop = 5)
        Public m_nTop As Integer
        Public m_nWidth As Integer = CInt(m_nHeight = 90)
        Public m_nHeight As Integer
        Public m_bLeftPercent As Boolean = m_bTopPercent = m_bWidthPercent = m_bHeightPercent
        Public m_bTopPercent As Boolean, m_bWidthPercent As Boolean, m_bHeightPercent As Boolean

        ''' <summary>
        ''' Wraps the fragment in a Data element so it parses even with several top-level elements,
        ''' then reads the Window element directly below that wrapper and its Style and Location
        ''' children. A missing element or attribute makes the lookup yield Nothing and the
        ''' following member access throw, so True is reached only when every attribute read here is
        ''' present.
        ''' </summary>
        Public Function SetData(ByVal strXML As String) As Boolean
            Dim objDoc As New XmlDocument
            objDoc.LoadXml("<Data>" & strXML & "</Data>")

            Dim objNode, objNodeBoth, objNodeSettings As XmlNode
            objNode = objDoc.SelectSingleNode("/*/Window")
            objNodeSettings = objNode.SelectSingleNode("Style")
            objNodeBoth = objNode.SelectSingleNode("Location")

            With Me
                .m_strWindowName = objNode.Attributes("Name").InnerText
                ' Flags are False only for the exact text "0"; any other text, such as "1" or
                ' "yes", sets them True.
                .m_bUseProp = IIf(objNode.Attributes("UseProp").InnerText = "0", False, True)
                .m_strHelpURL = objNode.Attributes("URL").InnerText
                .m_bToolbar = IIf(objNodeSettings.Attributes("Toolbar").InnerText = "0", False, True)
                .m_bLocation = IIf(objNodeSettings.Attributes("Location").InnerText = "0", False, True)
                .m_bDirectories = IIf(objNodeSettings.Attributes("Directories").InnerText = "0", False, True)
                .m_bStatus = IIf(objNodeSettings.Attributes("Status").InnerText = "0", False, True)
                .m_bScrollbars = IIf(objNodeSettings.Attributes("Scrollbars").InnerText = "0", False, True)
                .m_bMenubar = IIf(objNodeSettings.Attributes("Menubar").InnerText = "0", False, True)
                .m_bResizable = IIf(objNodeSettings.Attributes("Resizable").InnerText = "0", False, True)
                ' CInt throws on text that is not numeric.
                .m_nLeft = CInt(objNodeBoth.Attributes("Left").InnerText)
                .m_nTop = CInt(objNodeBoth.Attributes("Top").InnerText)
                .m_nWidth = CInt(objNodeBoth.Attributes("Width").InnerText)
                .m_nHeight = CInt(objNodeBoth.Attributes("Height").InnerText)
                ' The percent flags use the opposite test: a type of "1" gives False, and any
                ' other value, including "0", gives True.
                .m_bLeftPercent = IIf(objNodeBoth.Attributes("LeftType").InnerText = "1", False, True)
                .m_bTopPercent = IIf(objNodeBoth.Attributes("TopType").InnerText = "1", False, True)
                .m_bWidthPercent = IIf(objNodeBoth.Attributes("WidthType").InnerText = "1", False, True)
                .m_bHeightPercent = IIf(objNodeBoth.Attributes("HeightType").InnerText = "1", False, True)
            End With

            Dim bRet As Boolean
            bRet = True

            Return bRet
        End Function

    End Class

#End Region

#Region "CRoboEngineResult"

    ''' <summary>
    ''' One search hit, filled field by field by CRoboEngineResultEnum.NextItem.
    ''' </summary>
    Public Class CRoboEngineResult
        Public Sub New()

        End Sub

        Public m_nRank As Integer = 0
        Public m_strTitle As String = ""
        Public m_strURL As String = ""
        Public m_strSummary As String = ""
        Public m_strType As String = ""
        Public m_strImage As String = ""
        Public m_strFrame As String = ""

    End Class

#End Region

#Region "CRoboEngineResultEnum"

    ''' <summary>
    ''' Keeps each hit's fields in seven parallel lists that share one index, so entry i of every
    ''' list belongs to the same SearchResults element; m_nIndex starts at -1, before the first hit.
    ''' </summary>
    Public Class CRoboEngineResultEnum
        Public Sub New()

        End Sub

        Private m_nIndex As Integer = -1

        ''' <summary>
        ''' One result object is reused and overwritten on each NextItem call, so a reference kept
        ''' from an earlier call changes when the enumerator advances.
        ''' </summary>
        Private m_cResult As New CRoboEngineResult
        Private m_cRanks As New ArrayList
        Private m_cTitles As New ArrayList
        Private m_cURLs As New ArrayList
        Private m_cSummaries As New ArrayList
        Private m_cTypes As New ArrayList
        Private m_cImages As New ArrayList
        Private m_cFrames As New ArrayList

        ''' <summary>
        ''' Rewinds so the next NextItem returns the first hit again; the lists are left untouched.
        ''' </summary>
        Public Function Reset() As Boolean
            m_nIndex = -1
            Dim bRet As Boolean = True
            Return bRet
        End Function

        ''' <summary>
        ''' Advances first, then copies the hit at the new index into the shared result, using
        ''' m_cRanks.Count as the count for all lists. With two hits, calls return hits 0 and 1,
        ''' then Nothing; past the end the index is stepped back to the last position so further
        ''' calls keep returning Nothing.
        ''' </summary>
        Public Function NextItem() As CRoboEngineResult
            m_nIndex += 1
            If m_nIndex < m_cRanks.Count Then
                m_cResult.m_nRank = CInt(m_cRanks(m_nIndex).ToString)
                m_cResult.m_strTitle = m_cTitles(m_nIndex).ToString
                m_cResult.m_strURL = m_cURLs(m_nIndex).ToString
                m_cResult.m_strSummary = m_cSummaries(m_nIndex).ToString
                m_cResult.m_strType = m_cTypes(m_nIndex).ToString
                m_cResult.m_strImage = m_cImages(m_nIndex).ToString
                m_cResult.m_strFrame = m_cFrames(m_nIndex).ToString
                Return m_cResult
            Else
                m_nIndex -= 1
            End If
        End Function


        ''' <summary>
        ''' Clears all lists first, so a second call replaces rather than appends; the index is not
        ''' reset here, so call Reset before walking newly loaded data.
        ''' </summary>
        Public Function SetData(ByVal strXML As String) As Boolean
            m_cRanks.Clear()
            m_cTitles.Clear()
            m_cURLs.Clear()
            m_cSummaries.Clear()
            m_cTypes.Clear()
            m_cImages.Clear()
            m_cFrames.Clear()

            Dim objDoc As New XmlDocument
            objDoc.LoadXml("<Data>" & strXML & "</Data>")

            Dim objNode As XmlNode
            Dim objNodeList As XmlNodeList
            ' After wrapping, SearchResults elements are matched three levels below the Data
            ' wrapper, that is two levels under the service's own root; elements at other depths
            ' are ignored. No matches leaves the lists empty, and NextItem then returns Nothing at
            ' once.
            objNodeList = objDoc.SelectNodes("/*/*/*/SearchResults")

            Dim i As Integer
            For i = 0 To objNodeList.Count - 1
                objNode = objNodeList.Item(i)
                ' Each hit must contain all seven child elements, or SelectSingleNode yields
                ' Nothing and InnerText throws; the rank is stored as an Integer.
                m_cRanks.Add(CInt(objNode.SelectSingleNode("Rank").InnerText))
                m_cImages.Add(objNode.SelectSingleNode("Image").InnerText)
                m_cTypes.Add(objNode.SelectSingleNode("Type").InnerText)
                m_cFrames.Add(objNode.SelectSingleNode("Frame").InnerText)
                m_cURLs.Add(objNode.SelectSingleNode("URL").InnerText)
                m_cSummaries.Add(objNode.SelectSingleNode("Summary").InnerText)
                m_cTitles.Add(objNode.SelectSingleNode("Title").InnerText)
            Next

            Dim bRet As Boolean
            bRet = True
            Return bRet
        End Function

    End Class

#End Region

    ''' <summary>
    ''' Holds no state; each call builds its own proxy aimed at the server it is given.
    ''' </summary>
    Public Class CRoboEngine
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Points a new proxy at the server, passes the three arguments through unchanged and
        ''' parses the reply. The reply's URL attribute is treated as relative and placed under the
        ''' server's Robo/Bin path, so "page.htm" becomes page.htm in that folder. Any failure, from
        ''' network errors to missing XML attributes, is caught and the function ends without a
        ''' Return, giving Nothing.
        ''' </summary>
        Public Function RoboWindow(ByVal strServer As String, ByVal strType As String, ByVal strData As String, ByVal strData2 As String) As CRoboEngineWindow
            Try
                Dim objRoboWindow As New CRoboEngineWindow
                Dim objRemoteEngine As New RoboEngineService
                objRemoteEngine.Url = String.Format("http://{0}/RoboEngine/RoboEngine.dll?Handler=Default", strServer)
                objRoboWindow.SetData(objRemoteEngine.RoboWindow(strType, strData, strData2))
                objRoboWindow.m_strHelpURL = String.Format("http://{0}/Robo/Bin/{1}", strServer, objRoboWindow.m_strHelpURL)
                Return objRoboWindow
            Catch
            End Try
        End Function

        ''' <summary>
        ''' Returns an enumerator already loaded with the hits for the sentence within the project,
        ''' ready for NextItem. As with RoboWindow, any exception results in Nothing.
        ''' </summary>
        Public Function Search(ByVal strServer As String, ByVal strProject As String, ByVal strSentence As String) As CRoboEngineResultEnum
            Try
                Dim objResultEnumerator As New CRoboEngineResultEnum
                Dim objRemoteEngine As New RoboEngineService
                objRemoteEngine.Url = String.Format("http://{0}/RoboEngine/RoboEngine.dll?Handler=Default", strServer)
                objResultEnumerator.SetData(objRemoteEngine.Search(strProject, strSentence))
                Return objResultEnumerator
            Catch
            End Try
        End Function

        ''' <summary>
        ''' Requests a version page over plain HTTP with a two-second timeout. Only status 200 gives
        ''' True; other statuses raise a WebException from GetResponse, and that, a timeout or an
        ''' unreachable host all land in the Catch and give False.
        ''' </summary>
        Public Function IsServerOnline(ByVal strServer As String) As Boolean
            Dim bRet As Boolean = False
            Dim strTest As String = String.Format("http://{0}/robo/bin/robo.dll?mgr=sys&cmd=ver", strServer)

            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(strTest), HttpWebRequest)
                request.Timeout = 2000
                ' Using closes the response so the connection is released on the True path as
                ' well.
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    If Not IsNothing(response) And response.StatusCode = 200 Then
                        bRet = True
                    End If
                End Using
            Catch
                bRet = False
            End Try

            Return bRet
        End Function

    End Class

End Namespace
