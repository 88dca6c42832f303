''' <summary>
''' Keeps string settings as child elements of one root element in an XML file. The document is
''' loaded on first use and never reloaded, so outside edits made after that point are not seen.
''' </summary>
Public Class cAppSettings
'default value for a path of the settings file, usually an Xml document
    Private Settings As Xml.XmlDocument
    ''' <summary>
    ''' Both constructors overwrite this value, so it only matters as a fallback.
    ''' </summary>
    Private SettingsPath As String = System.IO.Path.Combine( _
        System.IO.Path.GetDirectoryName(Application.LocalUserAppDataPath), _
        "Settings.xml")
    Private RootElement As String
    Public Sub New(ByVal RootElementName As String)
        Me.New(Nothing, Nothing, RootElementName)
    End Sub
    Public Sub New(ByVal ConfigFilePath As String, _
        ByVal ConfigFileName As String, ByVal RootElementName As String)
        'set Settings full path name, file may not exist
        RootElement = RootElementName
        If ConfigFilePath Is Nothing OrElse ConfigFilePath.Length = 0 Then
            ' Taking the parent of LocalUserAppDataPath places the file above the version-specific
            ' folder.
            ConfigFilePath = System.IO.Path.GetDirectoryName(Application.LocalUserAppDataPath)
        End If
        If ConfigFileName Is Nothing OrElse ConfigFileName.Length = 0 Then
            ConfigFileName = "Settings.xml"
        End If
        SettingsPath = System.IO.Path.Combine(ConfigFilePath, ConfigFileName)
    End Sub
    Public Function GetSetting(ByVal ID As String, ByVal DefaultValue As String) As String
        'ensure settings are loaded
        If Settings Is Nothing Then
            Settings = New Xml.XmlDocument
            If System.IO.File.Exists(SettingsPath) Then Settings.Load(SettingsPath)
        End If

        'ensure parent/root element exists
        If Settings.ChildNodes.Count = 0 Then
            Settings.AppendChild(Settings.CreateElement(RootElement))
        End If

        'find the requested setting
        Dim lstNodes As Xml.XmlNodeList = Settings.SelectNodes("/" & RootElement & "/" & ID)
        Dim tSetting As String
        If lstNodes.Count > 0 Then
            ' Values are stored through EncodeName, so they must be read back through DecodeName.
            tSetting = Xml.XmlConvert.DecodeName(lstNodes.Item(0).InnerText)
        Else
            tSetting = String.Empty
        End If

        'if theSetting wasn't found, then set to the DefaultValue
        If Len(tSetting) = 0 Then
            'default to string.empty if no default passed
            If DefaultValue Is Nothing Then DefaultValue = String.Empty
            ' A stored empty value counts as missing: the default replaces it and is saved to
            ' disk.
            tSetting = DefaultValue
            'set this value as the default
            SetSetting(ID, tSetting)
        End If
        Return tSetting
    End Function
    Public Function GetSetting(ByVal ID As String) As String
        Return GetSetting(ID, Nothing)
    End Function
    Public Sub SetSetting(ByVal ID As String, ByVal Value As String)
        SetSetting(False, ID, Value)
    End Sub
    Public Sub SetSetting(ByVal CacheChange As Boolean, ByVal ID As String, ByVal Value As String)
        'ensure Settings are not nothing
        If Settings Is Nothing Then
            Settings = New Xml.XmlDocument
            If System.IO.File.Exists(SettingsPath) Then Settings.Load(SettingsPath)
        End If
        If Settings.ChildNodes.Count = 0 Then
            Settings.AppendChild(Settings.CreateElement(RootElement))
        End If

        Dim lstNodes As Xml.XmlNodeList = Settings.SelectNodes("/" & RootElement & "/" & ID)

        If lstNodes.Count > 0 Then
            If Value IsNot Nothing Then
                lstNodes.Item(0).InnerText = Xml.XmlConvert.EncodeName(Value)
            Else
                ' Passing Nothing deletes the setting instead of storing an empty value.
                lstNodes.Item(0).ParentNode.RemoveChild(lstNodes.Item(0))
            End If
        Else
            If Value IsNot Nothing Then
                Dim tNewElement As Xml.XmlNode = Settings.CreateElement(ID)
                tNewElement.InnerText = Xml.XmlConvert.EncodeName(Value)
                ' The new element goes under the document's root element, created above or loaded
                ' from the file.
                Settings.DocumentElement.AppendChild(tNewElement)
            Else
                Exit Sub
            End If
        End If

        ' With CacheChange True the change stays in memory until a later call saves.
        If CacheChange = False Then Settings.Save(SettingsPath)
    End Sub
End Class
