' Supplies component licenses signed with RSA. GetLicense first looks for a runtime key saved in
' the host assembly's embedded ".licenses" resource, then falls back to a ".lic" file beside the
' component's assembly. IsKeyValid checks the SHA1 signature with an embedded public key. It then
' applies either the design-time rules (machine fingerprint from GetHash, major version, expiry)
' or the runtime rules (assembly name, major version). C4License holds the full key text and pulls
' out the two-line runtime part, which GetLicense saves back into the license context.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Permissions
Imports System.Text
Imports System.Globalization
Imports System.ComponentModel.Design
Imports System.Management

''' <summary>
''' Derives from LicFileLicenseProvider but replaces its lookup and validation with its own key
''' format.
''' </summary>
Friend Class C4LicenseProvider
    Inherits LicFileLicenseProvider

    ''' <summary>
    ''' Shared by all instances; it holds the ".lic" path built by the most recent file fallback in
    ''' GetLicense.
    ''' </summary>
    Public Shared LicFilePath As String


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns Nothing when context is Nothing or no valid key is found; allowExceptions is not
    ''' consulted, so nothing is thrown here on failure.
    ''' </summary>
    Public Overloads Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As System.Type, _
        ByVal instance As Object, ByVal allowExceptions As Boolean) As System.ComponentModel.License
        Dim lic As C4License = Nothing

        If context IsNot Nothing Then
            If (context.UsageMode = LicenseUsageMode.Runtime) Then

                Dim key As String
                ' An instance may carry a private "_CallingAssembly" field; when it holds an
                ' Assembly, that assembly's embedded licenses are searched instead of the
                ' context's.
                Dim calling As Assembly = Nothing
                If instance IsNot Nothing Then
                    Dim fld As FieldInfo = instance.GetType.GetField("_CallingAssembly", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If fld IsNot Nothing Then
                        Dim o As Object = fld.GetValue(instance)
                        If TypeOf o Is Assembly Then
                            calling = DirectCast(o, Assembly)
                        End If
                    End If
                End If
                If calling Is Nothing Then
                    key = context.GetSavedLicenseKey(type, Nothing)
                Else
                    key = C4GetSavedLicenseKey(type, calling)

                End If
                ' In VB, comparing a String with Nothing treats Nothing as an empty string, so a
                ' missing or empty key fails here.
                If key <> Nothing And IsKeyValid(key, type) Then
                    lic = New C4License(Me, key, type)
                End If
            End If

            ' Reached at design time, and also at runtime when no valid saved key exists.
            If lic Is Nothing Then
                Dim licenseDirPath As String
                Dim licFileName As String = Nothing
                If context IsNot Nothing Then
                    Dim r As ITypeResolutionService = CType(context.GetService(GetType(ITypeResolutionService)), ITypeResolutionService)
                    If r IsNot Nothing Then
                        licFileName = r.GetPathOfAssembly(type.Assembly.GetName())
                    End If
                End If
                ' Without a type resolution service, the file of the module defining the type
                ' gives the directory.
                If licFileName Is Nothing Then
                    licFileName = type.Module.FullyQualifiedName
                End If

                licenseDirPath = Path.GetDirectoryName(licFileName)
                LicFilePath = licenseDirPath & "\" & type.Assembly.FullName.Substring(0, type.Assembly.FullName.IndexOf(",")) & ".lic"


                If (System.IO.File.Exists(LicFilePath)) Then
                    Dim stream As Stream = New FileStream(LicFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Dim key As String
                    Dim rdr As New StreamReader(stream)
                    key = rdr.ReadToEnd()
                    rdr.Close()
                    ' Validates in the current LicenseManager.UsageMode, so the same file must
                    ' carry a design-time key when used in the designer.
                    If IsKeyValid(key, type) Then
                        lic = New C4License(Me, key, type)
                    End If
                End If

                If lic IsNot Nothing Then
                    ' Only the two-line runtime part is saved; it is Nothing when that part did
                    ' not validate.
                    context.SetSavedLicenseKey(type, CType(lic, C4License).RuntimeLicense)
                End If
            End If

        End If

        Return lic
    End Function

    Protected Overrides Function IsKeyValid(ByVal key As String, ByVal type As System.Type) As Boolean
        ' Chooses the design-time or runtime rules from the global LicenseManager.UsageMode rather
        ' than from the context.
        Return Me.IsKeyValid(key, type, LicenseManager.UsageMode)
    End Function


    ''' <summary>
    ''' Any exception from parsing, Base64 decoding or Substring ranges yields False instead of
    ''' propagating.
    ''' </summary>
    Friend Overloads Function IsKeyValid(ByVal key As String, ByVal type As System.Type, ByVal mode As LicenseUsageMode) As Boolean
        Dim result As Boolean
        Try

            If Not key Is Nothing Then
                Dim publickeyXML As String = "<RSAKeyValue><Modulus>rklLImaTqrhkK0Y3Y0qachDN9nKmS4FxJMKFY1OQlFiOivlrNLG61hM4P7pfqBYqhLgfhs/qzFXS/WkwVQRkG6aumGzgYMghvipLXUWzSNWoE+kc2R0XFLFq8otBIQYDUKZo7kSDY0RCdFAffZKnCWpnfS7aTcC808OiUIBuLKc=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"
                Dim cryptoProvider As New RSACryptoServiceProvider
                cryptoProvider.FromXmlString(publickeyXML)
                Dim parts() As String
                ' Split is limited to four parts, so any extra lines stay joined in the last
                ' element.
                parts = Split(key, vbCrLf, 4)
                If mode = LicenseUsageMode.Designtime Then
                    result = Me.VerifyDesignTimeKey(type, cryptoProvider, parts)
                Else
                    result = Me.VerifyRuntimeKey(type, cryptoProvider, parts)
                End If
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' checks the validity of the license key
    ''' </summary>
    Private Function VerifyDesignTimeKey(ByVal type As Type, ByVal crypto As RSACryptoServiceProvider, ByVal lic() As String) As Boolean
        ' lic(0) is the signed text and lic(1) its Base64 RSA signature over a SHA1 hash, using
        ' the ANSI code page bytes.
        If crypto.VerifyData(Encoding.Default.GetBytes(lic(0)), New SHA1CryptoServiceProvider, Convert.FromBase64String(lic(1))) Then
            Dim HashValue As String = Me.GetHash()

            If HashValue = String.Empty Then
                Return False
            ElseIf lic(0).Substring(0, lic(0).IndexOf("("c)) = HashValue & "~" & type.Assembly.FullName.Substring(0, type.Assembly.FullName.IndexOf(",")) Then
                Dim version As String

                ' The version is the text between "(" and ";"; "0" accepts any major version.
                version = lic(0).Substring(lic(0).IndexOf("("c) + 1, lic(0).IndexOf(";"c) - lic(0).IndexOf("("c) - 1)
                If version = "0" OrElse version = type.Assembly.GetName().Version.Major.ToString() Then
                    Dim expirationDate As String = lic(0).Substring(lic(0).IndexOf(";"c) + 1, lic(0).IndexOf(")"c) - lic(0).IndexOf(";"c) - 1)

                    ' The expiry is a yyyyMMdd string compared as text, so the key is valid only
                    ' while it sorts after today; an empty expiry never expires.
                    If expirationDate = "" OrElse expirationDate > DateTime.Now.ToString("yyyyMMdd") Then

                        Return True
                    End If

                    ' A major version mismatch skips this and reaches the end of the function,
                    ' which returns the default False.
                    Return False

                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' verifies the runtime license key validity
    ''' </summary>
    Private Function VerifyRuntimeKey(ByVal type As Type, ByVal crypto As RSACryptoServiceProvider, ByVal lic() As String) As Boolean
        ' The runtime key is the last two elements: signed text then Base64 signature, so a
        ' design-time key's trailing lines are used when present.
        Dim index As Integer = UBound(lic) - 1

        If crypto.VerifyData(Encoding.Default.GetBytes(lic(UBound(lic) - 1)), New SHA1CryptoServiceProvider, Convert.FromBase64String(lic(UBound(lic)))) Then
            ' The first 33 characters of the signed text are skipped; the assembly simple name
            ' runs from there to "(", as in "<33 chars>Foo.Bar(2)".
            If lic(index).Substring(33, lic(index).IndexOf("("c) - 33) = type.Assembly.FullName.Substring(0, type.Assembly.FullName.IndexOf(",")) Then
                Dim version As String

                ' The runtime form has no expiry, only a major version between "(" and ")", where
                ' "0" matches any version.
                version = lic(index).Substring(lic(index).IndexOf("("c) + 1, lic(index).IndexOf(")"c) - lic(index).IndexOf("("c) - 1)
                If version = "0" OrElse version = type.Assembly.GetName().Version.Major.ToString() Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Builds a machine fingerprint; both WMI queries swallow their errors, so a missing part
    ''' simply shortens the input.
    ''' </summary>
    Private Function GetHash() As String
        Dim Result As String = System.String.Empty
        Dim mc As System.Management.ManagementClass = Nothing
        Dim moc As System.Management.ManagementObjectCollection = Nothing
        ' Windows Management Instrumentation namespace must be imported before we can use it.
        ' This must be done in the .NET project properties -> References
        Dim mo As System.Management.ManagementObject

        ' We'll need to make one or more queries in order to obtain the key elements


        Try
            mc = New System.Management.ManagementClass("Win32_Processor")
            moc = mc.GetInstances

            For Each mo In moc
                ' The ProcessorId of the first processor forms the first part of the machine fingerprint.
                Result = mo.Properties.Item("ProcessorId").Value.ToString
                ' Only the first processor returned contributes.
                Exit For
            Next
        Catch ex As System.Exception

        Finally
            If mc IsNot Nothing Then mc.Dispose()
            If moc IsNot Nothing Then moc.Dispose()
            mc = Nothing
            moc = Nothing
        End Try
        Try
            mc = New System.Management.ManagementClass("Win32_PhysicalMedia")
            moc = mc.GetInstances
            For Each mo In moc
                ' The hardware serial number of the first physical drive is appended to the fingerprint.
                If mo.Item("Tag") IsNot Nothing AndAlso mo.Properties.Item("Tag").Value.ToString.IndexOf("PHYSICALDRIVE0") > 0 AndAlso mo.Properties.Item("SerialNumber") IsNot Nothing Then
                    Result &= mo.Properties.Item("SerialNumber").Value.ToString
                    Exit For
                End If
            Next
        Catch ex As System.Exception

        Finally
            If mc IsNot Nothing Then mc.Dispose()
            If moc IsNot Nothing Then moc.Dispose()
            mc = Nothing
            moc = Nothing
        End Try
        ' An empty fingerprint is returned as is, which makes every design-time key fail on this
        ' machine.
        If Result = String.Empty Then Return String.Empty

        Dim MD5ByteHash() As Byte
        ' The machine name is appended, then the UTF-16 bytes are hashed with MD5 and
        ' Base64-encoded to a 24-character string.
        Dim chtyp() As Byte = Encoding.Unicode.GetBytes(Result & Environment.MachineName)
        Dim MD5HashSvc As New MD5CryptoServiceProvider()
        MD5ByteHash = MD5HashSvc.ComputeHash(chtyp)
        Return Convert.ToBase64String(MD5ByteHash)
    End Function

    ''' <summary>
    ''' Mirrors the runtime license context lookup: the resource is named after the assembly's file,
    ''' e.g. "MyApp.exe.licenses", and keyed by the type's AssemblyQualifiedName.
    ''' </summary>
    Public Function C4GetSavedLicenseKey(ByVal type As Type, ByVal resourceAssembly As Assembly) As String
        Dim resources As Hashtable = Nothing

        If resourceAssembly Is Nothing Then
            Throw New ArgumentNullException("resourceAssembly")
        End If

        Dim stream As Stream
        Dim licenseFileName = GetLocalPath(resourceAssembly.EscapedCodeBase)
        licenseFileName = New IO.FileInfo(licenseFileName).Name()

        stream = resourceAssembly.GetManifestResourceStream(licenseFileName + ".licenses")
        If stream Is Nothing Then
            ' Falls back to a case-insensitive match on the manifest resource names.
            stream = CaseInsensitiveManifestResourceStreamLookup(resourceAssembly, licenseFileName + ".licenses")
        End If

        If stream IsNot Nothing Then
            ' The upper-cased file name must match the first element of the serialized array.
            resources = Deserialize(stream, licenseFileName.ToUpper(CultureInfo.InvariantCulture))
        End If

        If resources Is Nothing Then
            Return Nothing
        End If

        Return CType(resources(type.AssemblyQualifiedName), String)
    End Function

    ''' <summary>
    ''' Returns the stream of the first name equal to name ignoring case, or tries name itself when
    ''' none matches.
    ''' </summary>
    Private Function CaseInsensitiveManifestResourceStreamLookup(ByVal satellite As Assembly, ByVal name As String) As Stream
        Dim casingTable = CultureInfo.InvariantCulture.CompareInfo
        Dim strArray As String() = satellite.GetManifestResourceNames()
        Dim i As Integer
        For i = 0 To strArray.Length - 1
            If casingTable.Compare(strArray(i), name, CompareOptions.IgnoreCase) = 0 Then
                name = strArray(i)
                Exit For
            End If
        Next i

        Return satellite.GetManifestResourceStream(name)
    End Function

    Private Function GetLocalPath(ByVal fileName As String) As String
        Dim uri As New Uri(fileName)
        ' The fragment is appended so any part of the URI after "#" stays in the returned path.
        Return uri.LocalPath & uri.Fragment
    End Function

    Private Shared Function Deserialize(ByVal o As Stream, ByVal cryptoKey As String) As Hashtable
        Dim formatter As New BinaryFormatter()
        Dim data As Object
        ' Restricts the stack walk to the serialization formatter permission and asserts it for
        ' the Deserialize call; both are reverted in Finally.
        Dim perm As New SecurityPermission(SecurityPermissionFlag.SerializationFormatter)

        perm.PermitOnly()
        Dim securityPermission As New SecurityPermission(SecurityPermissionFlag.SerializationFormatter)
        securityPermission.Assert()

        Try
            data = formatter.Deserialize(o)
        Finally
            CodeAccessPermission.RevertAssert()
            CodeAccessPermission.RevertPermitOnly()
        End Try

        Dim arr As Object() = TryCast(data, Object())
        If arr IsNot Nothing Then
            ' Expects an array of the form {upper-cased file name, Hashtable of keys}; any other
            ' shape returns Nothing.
            If TypeOf arr(0) Is String AndAlso CStr(arr(0)) = cryptoKey AndAlso TypeOf arr(1) Is Hashtable Then
                Return CType(arr(1), Hashtable)
            End If

            Return Nothing
        Else

            Return Nothing
        End If
    End Function


End Class

''' <summary>
''' Holds the full key text and its validated runtime portion for the provider.
''' </summary>
Friend Class C4License
    Inherits License

    Private _owner As C4LicenseProvider
    Private _key As String
    Private _RTLic As String


    Public Sub New(ByVal owner As C4LicenseProvider, ByVal key As String, ByVal type As Type)
        _owner = owner
        _key = key
        If key IsNot Nothing Then
            Dim keys() As String = Split(key, vbCrLf)

            If keys IsNot Nothing Then
                Try

                    Dim index As Integer = UBound(keys) - 1

                    If keys.Length = 2 Then index = 0 Else If keys.Length = 4 OrElse keys.Length = 5 Then index = 2
                    If owner.IsKeyValid(keys(index) & vbCrLf & keys(index + 1), type, LicenseUsageMode.Runtime) Then
                        _RTLic = keys(index) & vbCrLf & keys(index + 1)
                    End If
                Catch ex As Exception
                    ' A malformed key leaves RuntimeLicense empty rather than failing
                    ' construction.
                    _RTLic = String.Empty
                End Try
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property LicenseKey() As System.String
        Get
            Return _key
        End Get
    End Property

    Public ReadOnly Property RuntimeLicense() As System.String
        Get
            Return _RTLic
        End Get
    End Property

    ''' <summary>
    ''' Only drops references; there is no unmanaged state to release.
    ''' </summary>
    Public Overrides Sub Dispose()
        _key = Nothing
        _RTLic = Nothing
        _owner = Nothing
    End Sub


End Class
