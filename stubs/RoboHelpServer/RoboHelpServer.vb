' Stand-in for a RoboHelp server, for the help library's RoboEngine.CRoboEngine. It listens on
' 127.0.0.1 only and answers from a small list of help topics: the version probe
' (/robo/bin/robo.dll?mgr=sys&cmd=ver), and the SOAP calls Search (the topics whose title or
' summary holds words of the sentence, ranked by the words they hold) and RoboWindow (the help
' window of the topic whose number is the data argument).
Imports System.Net
Imports System.Text
Imports System.Xml

Public Class RoboHelpServer
    Inherits LoopbackServer

    Private Structure Topic
        Public Number As Integer
        Public Title As String
        Public Url As String
        Public Summary As String
    End Structure

    Private Shared ReadOnly Topics As Topic() = {
        New Topic With {.Number = 1, .Title = "Getting started", .Url = "getting_started.htm", .Summary = "Install the designer and open the sample program."},
        New Topic With {.Number = 2, .Title = "Designing a schema", .Url = "schema_designer.htm", .Summary = "Add tables, fields and relations to a schema."},
        New Topic With {.Number = 3, .Title = "Building a query", .Url = "query_designer.htm", .Summary = "Choose return fields and criteria for a query."},
        New Topic With {.Number = 4, .Title = "Running a query", .Url = "run_query.htm", .Summary = "Run the query against the database and view its SQL."},
        New Topic With {.Number = 5, .Title = "Global settings", .Url = "global_settings.htm", .Summary = "Comparison types, value functions and regular expressions."}}

    ''' <summary>The host:port that CRoboEngine is given.</summary>
    Public ReadOnly Property Server As String

    Public Sub New(ByVal port As Integer)
        MyBase.New(port)
        Server = "127.0.0.1:" & port
    End Sub

    Protected Overrides Function Respond(ByVal request As HttpListenerRequest, ByVal response As HttpListenerResponse) As String
        Dim body As String = String.Empty
        If request.HttpMethod = "GET" AndAlso request.Url.AbsolutePath.ToLower = "/robo/bin/robo.dll" AndAlso request.QueryString("cmd") = "ver" Then
            body = "RoboHelp server stand-in 1.0"
            response.ContentType = "text/plain"
        ElseIf request.HttpMethod = "POST" AndAlso request.Url.AbsolutePath.ToLower = "/roboengine/roboengine.dll" Then
            Dim soap As New XmlDocument
            soap.Load(request.InputStream)
            Dim ns As New XmlNamespaceManager(soap.NameTable)
            ns.AddNamespace("e", "urn:RoboEngineService")
            Dim call_ As XmlNode = soap.SelectSingleNode("//e:Search | //e:RoboWindow", ns)
            If call_ Is Nothing Then
                response.StatusCode = 400
            Else
                Dim reply As String
                If call_.LocalName = "Search" Then
                    reply = Search(call_.SelectSingleNode("bsSentence").InnerText)
                Else
                    reply = RoboWindow(call_.SelectSingleNode("bsData").InnerText)
                End If
                body = SoapResponse(call_.LocalName, reply)
                response.ContentType = "text/xml; charset=utf-8"
            End If
        Else
            response.StatusCode = 404
        End If
        Return body
    End Function

    Private Shared Function SoapResponse(ByVal method As String, ByVal value As String) As String
        Dim xml As New StringBuilder
        Using writer As XmlWriter = XmlWriter.Create(xml, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            writer.WriteStartElement("soap", "Envelope", "http://schemas.xmlsoap.org/soap/envelope/")
            writer.WriteStartElement("soap", "Body", "http://schemas.xmlsoap.org/soap/envelope/")
            writer.WriteStartElement("tns", method & "Response", "urn:RoboEngineService")
            writer.WriteElementString("return", value)
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndElement()
        End Using
        Return xml.ToString
    End Function

    ''' <summary>Topics holding any word of the sentence, the most matching words first.</summary>
    Private Shared Function Search(ByVal sentence As String) As String
        Dim words As String() = sentence.ToLower.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim hits = From t In Topics
                   Let rank = words.Count(Function(w) (t.Title & " " & t.Summary).ToLower.Contains(w))
                   Where rank > 0
                   Order By rank Descending
                   Select t, rank
        Dim xml As New StringBuilder
        Using writer As XmlWriter = XmlWriter.Create(xml, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            writer.WriteStartElement("Search")
            writer.WriteStartElement("Results")
            For Each hit In hits
                writer.WriteStartElement("SearchResults")
                writer.WriteElementString("Rank", hit.rank.ToString)
                writer.WriteElementString("Title", hit.t.Title)
                writer.WriteElementString("URL", hit.t.Url)
                writer.WriteElementString("Summary", hit.t.Summary)
                writer.WriteElementString("Type", "Topic")
                writer.WriteElementString("Image", String.Empty)
                writer.WriteElementString("Frame", String.Empty)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End Using
        Return xml.ToString
    End Function

    ''' <summary>The help window of the topic with the given number; the first topic for any other data.</summary>
    Private Shared Function RoboWindow(ByVal data As String) As String
        Dim number As Integer
        Integer.TryParse(data, number)
        Dim found As Topic = Topics.Where(Function(t) t.Number = number).DefaultIfEmpty(Topics(0)).First()
        Dim xml As New StringBuilder
        Using writer As XmlWriter = XmlWriter.Create(xml, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            writer.WriteStartElement("Window")
            writer.WriteAttributeString("Name", "HelpWindow")
            writer.WriteAttributeString("UseProp", "0")
            writer.WriteAttributeString("URL", found.Url)
            writer.WriteStartElement("Style")
            For Each flag As String In {"Toolbar", "Location", "Directories", "Status", "Scrollbars", "Menubar", "Resizable"}
                writer.WriteAttributeString(flag, "1")
            Next
            writer.WriteEndElement()
            writer.WriteStartElement("Location")
            For Each size As String In {"Left", "Top", "Width", "Height"}
                writer.WriteAttributeString(size, If(size.Length < 5, "5", "90"))
                writer.WriteAttributeString(size & "Type", "0")
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
        End Using
        Return xml.ToString
    End Function
End Class
