Imports System.IO
Imports System.Text
Imports System.Xml
Imports Dalteno.License.ActivatorCore
Imports Dalteno.License.ActivatorCore.ActivatorService
Imports Xunit

Public Class LicenseTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this list holds only the current test's
    ''' messages.
    ''' </summary>
    Private ReadOnly _messages As New List(Of String)

    Private Function NewCore(ByVal url As String) As Core
        Dim core As New Core(url)
        ' Error messages get an "error: " prefix so the assertions can tell them apart from other
        ' messages.
        AddHandler core.DisplayMessage, Sub(message As String, details As String, isError As Boolean) _messages.Add(If(isError, "error: ", "") & message)
        Return core
    End Function

    <Fact>
    Public Sub OfflineRequestHoldsTheUserTheSoftwareAndAFingerprint()
        ' A core made without a service URL is enough for an offline request, which comes back as
        ' Base64 of ASCII XML.
        Dim request As String = NewCore(Nothing).GetOfflineLicenseRequest("user@example.com", "ABCD-1234-EFGH", "SQLDesigner", False)
        Dim xml As New XmlDocument
        xml.LoadXml(Encoding.ASCII.GetString(Convert.FromBase64String(request)))

        Assert.Equal("user@example.com", xml.SelectSingleNode("/C4Activation/email").InnerText)
        Assert.Equal("ABCD-1234-EFGH", xml.SelectSingleNode("/C4Activation/lid").InnerText)
        Assert.Equal("SQLDesigner", xml.SelectSingleNode("/C4Activation/sid").InnerText)
        ' The fingerprint is checked only for its length of 24 characters.
        Assert.Equal(24, xml.SelectSingleNode("/C4Activation/hwh").InnerText.Length)
        Assert.Empty(_messages)
    End Sub

    <Fact>
    Public Sub ShortEmailIsRefusedBeforeAnyRequest()
        ' The short email is refused: an empty string comes back and exactly one error message is
        ' raised.
        Assert.Equal(String.Empty, NewCore(Nothing).GetOfflineLicenseRequest("a@b.c", "ABCD-1234-EFGH", "SQLDesigner", False))
        Assert.Equal({"error: Error: An Invalid email address was supplied"}, _messages)
    End Sub

    <Fact>
    Public Sub RefusedActivationWritesTheErrorLogAndNoLicence()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        ' Against this server GetLicense returns False, relays the service's refusal text in one
        ' error message, and leaves only ActivationError.log in the folder, with no licence file.
        Using server As New LicenseServer(HelpTests.FreePort())
            Assert.False(NewCore(server.Url).GetLicense("user@example.com", "ABCD-1234-EFGH", "SQLDesigner", False, folder))
        End Using

        Assert.Equal({"error: We were unable to obtain a license for you at this time. The license service reported: " & LicenseServer.Refusal}, _messages)
        Assert.Equal({"ActivationError.log"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)))
        Assert.Contains(LicenseServer.Refusal, File.ReadAllText(Path.Combine(folder, "ActivationError.log")))
    End Sub

    <Fact>
    Public Sub LicenceFileNamesAndIssuingErrors()
        ' The part in parentheses is dropped and .lic is appended; an empty class name gives an
        ' empty file name.
        Assert.Equal("Dalteno.SQLDesigner.WinUI.lic", Core.LicensedClassToFileName("Dalteno.SQLDesigner.WinUI(1;20991231)"))
        Assert.Equal(String.Empty, Core.LicensedClassToFileName(""))
        Dim refused As New ActivationEnvelope With {.Error = "No such licence", .LicensedClass = "Dalteno.SQLDesigner.WinUI(1;20991231)"}
        ' An envelope that carries an Error makes ProcessLicense throw LicenseIssuingException
        ' with that text as its message.
        Dim ex As Core.LicenseIssuingException = Assert.Throws(Of Core.LicenseIssuingException)(Function() Core.ProcessLicense({refused}, Core.GetCrypto()))
        Assert.Equal("No such licence", ex.Message)
    End Sub

End Class
