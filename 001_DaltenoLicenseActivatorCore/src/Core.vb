Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Management
Imports System.Security.Cryptography
Imports System.Globalization

''' <summary>
''' Requests licenses from the SOAP service, verifies RSA signatures on every returned envelope and
''' writes one .lic file per licensed class. All outcomes reach the caller through DisplayMessage.
''' It can also build a base64 request for manual activation.
''' </summary>
Public Class Core
    ''' <summary>
    ''' A single proxy per Core, reused by every call. Its Url is the only endpoint setting.
    ''' </summary>
    Private aws As New ActivatorService.ConnectLicensingService()

    ''' <summary>
    ''' A Nothing or empty base URL keeps the proxy's built-in endpoint. A timeout of 200000 ms
    ''' gives the service 200 seconds before Invoke throws, which _GetLicense reports as a service
    ''' error.
    ''' </summary>
    Sub New(ByVal LicenseServiceBaseURL As String)
        If Not LicenseServiceBaseURL Is Nothing AndAlso LicenseServiceBaseURL.Length > 0 Then
            aws.Url = LicenseServiceBaseURL
        End If
        aws.UserAgent = Reflection.Assembly.GetExecutingAssembly().GetName().FullName
        aws.Timeout = 200000
    End Sub

    ''' <summary>
    ''' Passes an empty string, so the proxy keeps its default endpoint.
    ''' </summary>
    Sub New()
        Me.New(String.Empty)
    End Sub

    ''' <summary>
    ''' The only channel for results. Message is for display, Details holds file paths or exception
    ''' text, and IsError marks failures. _GetLicense refuses to run without a handler.
    ''' </summary>
    Public Event DisplayMessage(ByVal Message As String, ByVal Details As String, ByVal IsError As Boolean)

    ''' <summary>
    ''' Passes an empty default path, so an invalid path fails at once with no fallback.
    ''' </summary>
    Public Function GetLicense(ByVal Email As String, ByVal LicenseID As String, ByVal SoftwareID As String, ByVal Evaluation As Boolean, ByVal path As String) As Boolean
        Return _GetLicense(Email, LicenseID, SoftwareID, Evaluation, path, String.Empty)
    End Function

    ''' <summary>
    ''' Takes the folder from the registry (HKLM first, then HKCU). It falls back to DefaultPath
    ''' when that lookup is empty or the folder does not exist.
    ''' </summary>
    Public Function GetLicense(ByVal Email As String, ByVal LicenseID As String, ByVal SoftwareID As String, ByVal Evaluation As Boolean, ByVal RegistrySubKey As String, ByVal ValueName As String, ByVal DefaultPath As String) As Boolean
        Return _GetLicense(Email, LicenseID, SoftwareID, Evaluation, GetPath(RegistrySubKey, ValueName), DefaultPath)
    End Function

    ''' <summary>
    ''' Manual-activation payload. Applies the same validation and hardware hash as _GetLicense,
    ''' then returns a small XML document as base64. Returns an empty string after raising
    ''' DisplayMessage on any failure.
    ''' </summary>
    Public Function GetOfflineLicenseRequest(ByVal Email As String, ByVal LicenseID As String, ByVal SoftwareID As String, ByVal Evaluation As Boolean) As String
        Dim sw As StringWriter
        Dim xw As XmlTextWriter
        Try
            If Not Evaluation Then
                If Email Is Nothing OrElse Email.Trim.Length < 6 Then
                    RaiseEvent DisplayMessage("Error: An Invalid email address was supplied", String.Empty, True)
                    Return String.Empty
                End If
                If LicenseID Is Nothing OrElse LicenseID.Trim.Length < 8 Then
                    RaiseEvent DisplayMessage("Error: An Invalid LicenseID was supplied", String.Empty, True)
                    Return String.Empty
                End If

            Else
                ' Evaluation requests carry no identity, so both elements are written empty.
                Email = String.Empty
                LicenseID = String.Empty
            End If

            ' The same hash sent online, which ties the manual request to this machine.
            Dim HWH As String = GetHash()
            If HWH = String.Empty Then
                RaiseEvent DisplayMessage("Error: We were unable to generate sufficient machine information to request your license, please contact support at http://www.licensing-vendor.example.", String.Empty, True)
                ' Records the failure in msg only; this method never writes that log to disk.
                DumpException("Error: GHWH failed", Nothing)
                Return String.Empty
            End If

            sw = New StringWriter
            ' XmlTextWriter takes its declaration encoding from the StringWriter, so the header
            ' reads utf-16.
            xw = New XmlTextWriter(sw)

            With xw
                .WriteStartDocument()
                ' Resulting shape: <C4Activation
                ' ver="1"><email/><lid/><sid/><hwh/><eval/></C4Activation>, with eval holding "1"
                ' or "0".
                .WriteStartElement("C4Activation")
                .WriteAttributeString("ver", "1")
                .WriteElementString("email", Email)
                .WriteElementString("lid", LicenseID)
                .WriteElementString("sid", SoftwareID)
                .WriteElementString("hwh", HWH)
                If Evaluation Then
                    .WriteElementString("eval", "1")
                Else
                    .WriteElementString("eval", "0")
                End If
                .WriteEndElement()
                .WriteEndDocument()

            End With
            ' Base64 turns the XML into plain text that can be pasted by hand.
            Return Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(sw.ToString))

        Finally
            ' Closes the writer before the StringWriter beneath it. Both stay Nothing if
            ' validation returned early.
            If Not xw Is Nothing Then
                xw.Close()
                xw = Nothing
            End If
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
        End Try

    End Function

#Region "Private Methods"

    ''' <summary>
    ''' Per-attempt error log. It is reset to Nothing at the start of _GetLicense and filled by
    ''' DumpException. If it is non-Nothing afterwards, the attempt counts as failed.
    ''' </summary>
    Private msg As StringBuilder

    ''' <summary>
    ''' Validates, resolves the folder, hashes the hardware, calls Activate, verifies through
    ''' ProcessLicense, writes the files, then either logs or reports success. It returns True when
    ''' nothing was recorded through DumpException. Otherwise it writes ActivationError.log and ends
    ''' returning False.
    ''' </summary>
    Private Function _GetLicense(ByVal Email As String, _
    ByVal LicenseID As String, _
    ByVal SoftwareID As String, _
            ByVal Evaluation As Boolean, _
    ByVal Path As String, _
    ByVal DefaultPath As String) As Boolean

        Dim UsingDefaultPath As Boolean
        Dim filecreated As String
        Dim ProcessedLic As ProcessedLicenseInfo
        Dim LicenseWasObtained As Boolean
        Dim logWriter As StreamWriter
        msg = Nothing

        ' DisplayMessageEvent is the event's hidden backing field. Checking it makes a missing
        ' handler fail fast, since results are only reported through the event.
        If DisplayMessageEvent Is Nothing Then
            Throw New Exception("The DisplayMessage event has not been handled, please add a handler for it.")
        End If

        'Validate what we were sent
        If Not Evaluation Then
            If Email Is Nothing OrElse Email.Trim.Length < 6 Then
                RaiseEvent DisplayMessage("Error: An Invalid email address was supplied", String.Empty, True)
                Return False
            End If
            If LicenseID Is Nothing OrElse LicenseID.Trim.Length < 8 Then
                RaiseEvent DisplayMessage("Error: An Invalid LicenseID was supplied", String.Empty, True)
                Return False
            End If

        Else
            Email = String.Empty
            LicenseID = String.Empty
        End If

        'resolve path  
        If Path Is Nothing OrElse Path.Length = 0 OrElse Not Directory.Exists(Path) Then
            ' Reached when Path is missing or not an existing folder. If DefaultPath fails too,
            ' the service is never contacted. Only existence is checked; write access shows up
            ' later when files are created.
            If DefaultPath Is Nothing OrElse DefaultPath.Length = 0 OrElse Not Directory.Exists(DefaultPath) Then
                RaiseEvent DisplayMessage("Error: An Invalid path was supplied for the license file.", String.Empty, True)
                Return False
            Else
                'Use default path
                Path = DefaultPath
                UsingDefaultPath = True
            End If
        End If

        ' SoftwareID is required only when the caller's own path was used. With the default path
        ' it is sent as given, even if empty.
        If Not UsingDefaultPath Then
            If SoftwareID Is Nothing OrElse SoftwareID.Length = 0 Then
                RaiseEvent DisplayMessage("Error: An Invalid SoftwareID was supplied", String.Empty, True)
                Return False
            End If
        End If

        ' Public-key verifier, cleared in the outer Finally on every exit, including early
        ' Returns.
        Dim crypto As RSACryptoServiceProvider = GetCrypto()

        Try
            'We need to grab the hardware key and send it in the requestconnect service.
            Dim HWH As String = GetHash()
            If HWH = String.Empty Then
                RaiseEvent DisplayMessage("Error: We were unable to generate sufficient machine information to request your license, please contact support at http://www.licensing-vendor.example.", String.Empty, True)
                DumpException("Error: GHWH failed", Nothing)
                Return False
            End If

            ''Invoke the web service and try to grab the license.
            Dim lic() As ActivatorService.ActivationEnvelope
            ' The inner Try gives issuing and signature failures their own messages. Transport
            ' errors, and anything else thrown here, fall to the outer Catch.
            Try
                lic = aws.Activate(SoftwareID, Email, LicenseID, HWH)
                Try
                    If Not lic Is Nothing Then
                        'Check the signatures and build licensed classes
                        ProcessedLic = ProcessLicense(lic, crypto)
                        LicenseWasObtained = True
                    Else
                        RaiseEvent DisplayMessage("ERROR OBTAINING LICENSE." & vbCrLf & _
                        "The License request completed successfully, however, a license was not received.  To process your license request, please contact support at http://www.licensing-vendor.example.", String.Empty, False)
                    End If
                Catch ex1 As LicenseIssuingException
                    'problem with server performing license request.
                    RaiseEvent DisplayMessage("We were unable to obtain a license for you at this time. The license service reported: " & ex1.Message, String.Empty, True)
                    DumpException("Unable to obtain license", ex1)
                Catch ex2 As LicenseValidationException
                    'problem with server performing license request.
                    RaiseEvent DisplayMessage("We were unable to validate your license. Please check the information that you provided and try again. If it continues to fail, please contact support at http://www.licensing-vendor.example.", ex2.Message, True)
                    DumpException("License Invalid", ex2)
                End Try
                If LicenseWasObtained Then
                    ' Envelope i pairs with LicenseText(i). The file name is the class text before
                    ' "(", so "Widget(p;q)" becomes "Widget.lic". File.CreateText replaces any
                    ' existing file.
                    For i As Integer = 0 To lic.Length - 1
                        Dim filename As String = LicensedClassToFileName(lic(i).LicensedClass)
                        Dim f As StreamWriter = File.CreateText(System.IO.Path.Combine(Path, filename))
                        Try
                            f.Write(ProcessedLic.LicenseText(i))
                            ' Collects full paths, one per line, for the Details text of the final
                            ' message.
                            filecreated &= System.IO.Path.Combine(Path, filename) & Environment.NewLine
                        Catch ex3 As Exception
                            ' A failed write is logged and the loop moves on to the next envelope.
                            ' The logged entry makes the method report failure at the end.
                            RaiseEvent DisplayMessage("ERROR: Your license was obtained, but, we were not able to write out the license file. Please note that Administrator Priveleges may be required to install your license.", "Attempted to write the following license file(s):" & vbCrLf & filecreated & vbCrLf & "-----" & vbCrLf & ex3.Message, True)
                            DumpException("Unable to write out license file(s)", ex3)
                        Finally
                            If Not f Is Nothing Then
                                f.Close()
                            End If
                        End Try
                    Next
                End If

            Catch WebserviceException As Exception
                ' RemoveSoapError trims the SOAP prefix for Details only; the full exception still
                ' goes into the log.
                RaiseEvent DisplayMessage("Error: There was an error obtaining a license from the Dalteno license service. This may be a temporary problem in which case you could try again later. Usually, an error will be caused by a proxy server intercepting your license request/response. If you are behind a corporate firewall, this may be the cause of your problem.  If so, please uncheck the 'use license service' box and follow the instructions to obtain your license manually.", RemoveSoapError(WebserviceException.Message), True)
                DumpException("Error Occured during web service call", WebserviceException)

            End Try

            ' Any logged entry means failure. The log is written into the license folder,
            ' replacing an earlier ActivationError.log.
            If Not msg Is Nothing Then
                'write details to the activation.log file
                Try
                    logWriter = File.CreateText(System.IO.Path.Combine(Path, "ActivationError.log"))
                    logWriter.Write(msg.ToString)
                    logWriter.Close()
                Catch wf As Exception
                    RaiseEvent DisplayMessage("Unable to write out error log.", wf.Message, True)
                Finally
                    If Not logWriter Is Nothing Then
                        logWriter.Close()
                    End If
                End Try

            Else
                If Evaluation Then
                    Dim exp As String
                    ' The expiry comes from the last verified envelope as yyyyMMdd, parsed with
                    ' the invariant culture and shown as a local short date. An empty expiry
                    ' leaves {0} blank.
                    If Not ProcessedLic.ExpDate Is Nothing AndAlso ProcessedLic.ExpDate.Length > 0 Then
                        Dim d As DateTime = DateTime.ParseExact(ProcessedLic.ExpDate, "yyyyMMdd", DateTimeFormatInfo.InvariantInfo)
                        exp = d.ToShortDateString
                    End If
                    RaiseEvent DisplayMessage(String.Format("Your EVALUATION license has been successfully installed and is valid until {0}. For additional product information, visit the Dalteno web site at http://www.licensing-vendor.example.", exp), "License File(s) were installed to:" & vbCrLf & filecreated, False)
                Else
                    RaiseEvent DisplayMessage("Thank you. Your license has been successfully installed. You may manage your licenses at any time via the Dalteno web site at http://www.licensing-vendor.example. We hope you enjoy the product.", "License File(s) were installed to:" & vbCrLf & filecreated, False)
                End If

                Return True
            End If

        Finally
            If Not crypto Is Nothing Then
                crypto.Clear()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Each call returns a new provider holding only the embedded public modulus and exponent. It
    ''' can verify signatures but not create them, and the caller clears it.
    ''' </summary>
    Public Shared Function GetCrypto() As RSACryptoServiceProvider

        Dim RSA As RSACryptoServiceProvider

        RSA = New RSACryptoServiceProvider

        Dim rsaKeyValue As String = "<RSAKeyValue><Modulus>rklLImaTqrhkK0Y3Y0qachDN9nKmS4FxJMKFY1OQlFiOivlrNLG61hM4P7pfqBYqhLgfhs/qzFXS/WkwVQRkG6aumGzgYMghvipLXUWzSNWoE+kc2R0XFLFq8otBIQYDUKZo7kSDY0RCdFAffZKnCWpnfS7aTcC808OiUIBuLKc=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

        'Set our RSACryptoServiceProvider with the Public Key
        RSA.FromXmlString(rsaKeyValue)
        Return RSA

    End Function

    ''' <summary>
    ''' For each envelope: throw on a service Error, verify the signatures, then build its file
    ''' text. Every failure throws, so a returned value means all envelopes passed. Nothing or an
    ''' empty array yields a default structure with Nothing fields.
    ''' </summary>
    Public Shared Function ProcessLicense(ByVal lic As ActivatorService.ActivationEnvelope(), ByVal crypto As RSACryptoServiceProvider) As ProcessedLicenseInfo
        Dim isvalid As Boolean
        Dim ExpDate As String
        ''If a license was returned, try and validate the signatures.
        If Not lic Is Nothing Then
            Dim sb As New StringBuilder
            Dim strlic(lic.Length - 1) As String
            For i As Integer = 0 To UBound(lic)
                ''Check and see whether the license service generated the license, so it doesnt get lost in translation.
                If Not lic(i).Error Is Nothing AndAlso lic(i).Error.Length > 0 Then
                    Throw New LicenseIssuingException(lic(i).Error)
                End If
                Dim CompiledLicenseClassName As String
                ' Keeps the text before ";" and closes the bracket, so "Widget(p;q)" becomes
                ' "Widget(p)". This is the class name that the compiled signature covers.
                CompiledLicenseClassName = lic(i).LicensedClass.Substring(0, lic(i).LicensedClass.IndexOf(";"c)) & ")"
                If VerifyResponse(lic(i), CompiledLicenseClassName, crypto) Then
                    ' File layout is "HardwareKey~LicensedClass", CRLF, HardwareSig, newline, then
                    ' optionally "CompiledKey~CompiledName", CRLF, CompiledSig. Each "key~class"
                    ' line is exactly the data VerifyResponse checked.
                    sb.Append(lic(i).HardwareKey).Append("~").Append(lic(i).LicensedClass).Append(vbCrLf).Append(lic(i).HardwareSig)
                    sb.Append(Environment.NewLine)
                    ' Takes the text between ";" and ")", which is "q" for "Widget(p;q)". It is
                    ' overwritten per envelope, so the last one wins.
                    ExpDate = lic(i).LicensedClass.Substring(lic(i).LicensedClass.IndexOf(";"c) + 1, (lic(i).LicensedClass.IndexOf(")"c) - lic(i).LicensedClass.IndexOf(";"c)) - 1)
                    If Not lic(i).CompiledKey Is Nothing AndAlso lic(i).CompiledKey <> "" Then
                        sb.Append(lic(i).CompiledKey).Append("~").Append(CompiledLicenseClassName).Append(vbCrLf).Append(lic(i).CompiledSig)
                    End If
                    strlic(i) = sb.ToString
                    ' Empties the builder for the next envelope.
                    sb.Remove(0, sb.Length)
                    ' Set only at the last index, which is reached only if no earlier envelope
                    ' threw.
                    If i = UBound(lic) Then
                        isvalid = True
                    End If
                Else
                    Throw New LicenseValidationException("Unable to validate license (signature doesnt match).")
                End If
            Next
            ''If we are here, then all had validated
            If isvalid Then
                Return New ProcessedLicenseInfo(ExpDate, strlic)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the trimmed text before the first "(" plus ".lic". Nothing or empty input returns an
    ''' empty string.
    ''' </summary>
    Public Shared Function LicensedClassToFileName(ByVal LicensedClass As String) As String
        If LicensedClass Is Nothing OrElse LicensedClass.Length = 0 Then Return String.Empty
        Return LicensedClass.Substring(0, LicensedClass.IndexOf("("c)).Trim & ".lic"
    End Function

    ''' <summary>
    ''' Both checks use RSA with SHA-1 over Encoding.Default bytes of "key~class". The compiled pair
    ''' is checked only when CompiledKey is non-empty. A malformed base64 signature throws
    ''' FormatException, which _GetLicense handles in its outer Catch.
    ''' </summary>
    Private Shared Function VerifyResponse(ByVal lic As ActivatorService.ActivationEnvelope, ByVal CompiledLicenseClassName As String, ByVal crypto As RSACryptoServiceProvider) As Boolean
        ''Verify the signature of the license hardware key the pub key
        If crypto.VerifyData(System.Text.Encoding.Default.GetBytes(lic.HardwareKey & "~" & lic.LicensedClass), New SHA1CryptoServiceProvider, System.Convert.FromBase64String(lic.HardwareSig)) Then
            ''Verify the signature of the activation code against the pub key
            If Not lic.CompiledKey Is Nothing AndAlso lic.CompiledKey <> "" Then
                If Not crypto.VerifyData(System.Text.Encoding.Default.GetBytes(lic.CompiledKey & "~" & CompiledLicenseClassName), New SHA1CryptoServiceProvider, System.Convert.FromBase64String(lic.CompiledSig)) Then
                    Return False
                End If
                Return True
            End If
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' HKCU is read only when HKLM gave no value, and abort is reset before that read. An empty
    ''' string comes back if the last attempted open threw or the last opened key does not exist.
    ''' </summary>
    Private Function GetPath(ByVal RegSubKey As String, ByVal ValueName As String) As String
        Dim k As Microsoft.Win32.RegistryKey
        Dim abort As Boolean
        Dim Path As String
        Try
            k = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegSubKey)
            If Not k Is Nothing Then
                Path = CStr(k.GetValue(ValueName))
            End If
        Catch ex As Exception
            DumpException("Unable to open HKLM\" & RegSubKey, ex)
            abort = True
        End Try

        If Path = String.Empty Then
            'Lookup the user path
            'If we are using default path from machine, skip user.
            Try
                k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegSubKey)
                abort = False
                If Not k Is Nothing Then
                    Path = CStr(k.GetValue(ValueName))
                End If
            Catch ex As Exception
                DumpException("Unable to open HKCU\" & RegSubKey, ex)
                abort = True
            End Try
        End If

        If abort Then Return String.Empty
        If k Is Nothing Then Return String.Empty
        Return Path

    End Function

    ''' <summary>
    ''' Keeps the text after the first "--&gt;", skipping it and one more character. Messages
    ''' without the marker pass through unchanged.
    ''' </summary>
    Private Function RemoveSoapError(ByVal Msg As String) As String
        Dim markerIndex As Integer = Msg.IndexOf("-->")
        If markerIndex < 0 Then Return Msg
        Return Msg.Substring(markerIndex + 4)  'remove the soap exception info, makes it so much cleaner.
    End Function

    ''' <summary>
    ''' Adds a UTC-stamped entry with method, message and stack trace for ex and each inner
    ''' exception. A Nothing ex adds only the message. Creating msg here is what marks the attempt
    ''' as failed.
    ''' </summary>
    Private Sub DumpException(ByVal Message As String, ByVal ex As Exception)
        If msg Is Nothing Then msg = New StringBuilder
        msg.Append("UTC Time: " & DateTime.UtcNow & vbCrLf)
        msg.Append("Error: " & Message & vbCrLf)
        Do Until ex Is Nothing
            msg.Append("METHOD: ").Append(ex.TargetSite.ToString & vbCrLf)
            msg.Append("MESSAGE: ").Append(ex.Message & vbCrLf)
            msg.Append("STACK TRACE: " & ex.StackTrace & vbCrLf)
            ex = ex.InnerException
            If Not ex Is Nothing Then msg.Append("InnerException..." & vbCrLf)
        Loop

        msg.Append("----------------------------" & vbCrLf)

    End Sub

    ''' <summary>
    ''' Fingerprint input is the first processor ID plus the serial of the disk whose Tag contains
    ''' PHYSICALDRIVE0 after position 0, then the machine name. It is hashed with MD5 over UTF-16
    ''' bytes into 24 base64 characters. WMI errors are swallowed.
    ''' </summary>
    Private Function GetHash() As String

        Dim p As Management.ManagementClass
        Dim pc As Management.ManagementObjectCollection
        Dim pcid As String = String.Empty
        Dim hdid As String = String.Empty

        'Lets try and get the processorid fist.
        Try
            p = New Management.ManagementClass("Win32_Processor")
            pc = p.GetInstances

            For Each cpu As Management.ManagementObject In pc
                pcid = cpu.Properties.Item("ProcessorId").Value.ToString
                ' Only the first processor reported is used.
                Exit For
            Next

        Catch
        Finally
            If Not p Is Nothing Then
                p.Dispose()
            End If
            If Not pc Is Nothing Then
                pc.Dispose()
            End If

            p = Nothing
            pc = Nothing
        End Try

        'get the system drive serialnumber
        Try
            p = New Management.ManagementClass("Win32_PhysicalMedia")
            pc = p.GetInstances
            For Each drive As Management.ManagementObject In pc
                If Not drive("Tag") Is Nothing Then
                    If drive.Properties.Item("Tag").Value.ToString.IndexOf("PHYSICALDRIVE0") > 0 Then
                        If Not drive.Properties("SerialNumber") Is Nothing Then
                            pcid = pcid & drive.Properties("SerialNumber").Value.ToString
                            Exit For
                        End If
                    End If
                End If
            Next
        Catch
        Finally
            If Not p Is Nothing Then
                p.Dispose()
            End If
            If Not pc Is Nothing Then
                pc.Dispose()
            End If
            p = Nothing
            pc = Nothing
        End Try


        ' Without a processor ID or disk serial the machine name alone is not used, and callers
        ' treat the empty result as failure.
        If pcid = String.Empty Then
            Return String.Empty
        End If
        Dim bytValue() As Byte
        Dim bytHash() As Byte
        bytValue = System.Text.Encoding.Unicode.GetBytes(pcid & System.Environment.MachineName)
        Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider _
                    = New System.Security.Cryptography.MD5CryptoServiceProvider()
        bytHash = md5.ComputeHash(bytValue)

        'encode and return the hash key. in base64 format.
        Return System.Convert.ToBase64String(bytHash)

    End Function

#End Region

    ''' <summary>
    ''' Thrown when an envelope's Error field has text. Its message is shown to the user.
    ''' </summary>
    Public Class LicenseIssuingException
        Inherits Exception
        Public Sub New()
            MyBase.new()
        End Sub
        Public Sub New(Msg As String)
            MyBase.new(Msg)
        End Sub
    End Class

    ''' <summary>
    ''' Thrown when any envelope's signature fails verification.
    ''' </summary>
    Public Class LicenseValidationException
        Inherits Exception
        Public Sub New()
            MyBase.new()
        End Sub
        Public Sub New(Msg As String)
            MyBase.new(Msg)
        End Sub
    End Class

    ''' <summary>
    ''' Result of ProcessLicense: expiry text from the last envelope, plus file contents indexed
    ''' like the envelope array.
    ''' </summary>
    Public Structure ProcessedLicenseInfo
        Public Sub New(ByVal expdate As String, ByVal lics As String())
            Me.ExpDate = expdate
            Me.LicenseText = lics
        End Sub
        Public ReadOnly ExpDate As String
        Public ReadOnly LicenseText() As String
    End Structure

    ''' <summary>
    ''' Changes the endpoint after construction; it affects later GetLicense calls.
    ''' </summary>
    Public Property LicenseServiceURLBase() As String
        Get
            Return aws.Url
        End Get
        Set(ByVal Value As String)
            aws.Url = Value
        End Set
    End Property

End Class
