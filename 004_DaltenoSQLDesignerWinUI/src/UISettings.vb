Imports System.Xml
''' -----------------------------------------------------------------------------
''' Project	 : UISettings
''' Class	 : UISettings
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' A class used for persisting UI properties and preferences.
''' </summary>
''' <remarks>
''' The class is written to act as a singleton, it's instance is del laratively held (and not instantiated)
''' until it is first requested for a setting to be read or written. If changes are see to be cached, then
''' it will not be automatically leashed out of memory until such time as the cache is flushed. Likewise if
''' the leash is held open forever (by a base application for instance) then the cache should be covered with a
''' try..catch block and flushed after every change that is made.
''' 
''' This is to enable the calls to retrieve a setting never cause errors due to the 
''' object being uninstantiated if the cache is held open for the remainder of the life of the project, also
''' the calls that write a setting will automatically handle the situation whereby the cache has not yet been
''' created.
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class UISettings
    ''' <summary>
    ''' Every setting is stored as a child element of this root, and GetSetting and SetSetting build
    ''' their XPath from it as "/SQLDesignerGUI/" plus the ID.
    ''' </summary>
    Private Const RootNode As String = "SQLDesignerGUI" 'Surrounds all UI settings (incase we need to expand later)
    Private Const UseMsg As String = "Ensure that all design surfaces that want to use the settings engine have called the " & _
                                     "OpenSurface method to initialize the engine and then call the CloseSurface method on disposal."
    Private Settings As XmlDocument
    Private Dirty As Boolean
    ''' <summary>
    ''' This is shared, so it applies to every instance. It defaults to False, and in that state no
    ''' registry lookup happens and nothing is loaded from or saved to disk.
    ''' </summary>
    Private Shared Persistence As Boolean
    Private RegisteredSurfaces As Integer
    Private _CacheChanges As Boolean
    ''' <summary>
    ''' This is shared and outlives the instance, so a path resolved once is reused when a new
    ''' instance is created after CloseSurface.
    ''' </summary>
    Private Shared SettingsPath As String

    ''' <summary>
    ''' This is the single live instance. It is created by the first OpenSurface and cleared when
    ''' the last surface closes or SettingsFile changes.
    ''' </summary>
    Private Shared Instance As UISettings

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Constructor for the class, this method may noy be called by the application
    '''     see <see cref="GetSetting">the get setting method</see> 
    ''' </summary>
    ''' <remarks>
    ''' The class is written to act as a singleton, it's instance is del laratively held (and not instantiated)
    ''' until it is first requested for a setting to be read or written. If changes are see to be cached, then
    ''' it will not be automatically leashed out of memory until such time as the cache is flushed. Likewise if
    ''' the leash is held open forever (by a base application for instance) then the cache should be covered with a
    ''' try..catch block and flushed after every change that is made.
    ''' 
    ''' This is to enable the calls to retrieve a setting never cause errors due to the 
    ''' object being uninstantiated if the cache is held open for the remainder of the life of the project, also
    ''' the calls that write a setting will automatically handle the situation whereby the cache has not yet been
    ''' created.
    ''' </remarks>
    ''' <param name="CacheSettingsChanges">Instructs the engine on whether to hold the manipulations
    ''' of settings in memory (True) until the flush command is issued, or, to write them immediatly
    ''' to the disk (instead of leashing them in memory)</param>
    ''' -----------------------------------------------------------------------------
    Private Sub New(ByVal CacheSettingsChanges As Boolean)
        ' This only records the caching flag and resolves the path. The XML document is built
        ' lazily on the first GetSetting.
        _CacheChanges = CacheSettingsChanges
        SetupPersistencePath()
    End Sub

    ''' <summary>
    ''' Resolves the settings file path once. A non-empty SettingsPath is never overwritten here, so
    ''' a path set through SettingsFile is kept.
    ''' </summary>
    Private Shared Sub SetupPersistencePath()
        If SettingsPath Is Nothing OrElse SettingsPath.Length = 0 Then
            ' The registry is only read when persistence is on. The value read there can then turn
            ' persistence back off.
            If Persistence Then
                Dim Registry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
                Dim ApplicationID As String = System.IO.Path.GetFileNameWithoutExtension(Windows.Forms.Application.ExecutablePath)
                Registry = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\Dalteno\\SQLDesigner\\" & ApplicationID, True)
                If Registry IsNot Nothing Then
                    ' The default path is "SQLDesigner\UISettings.xml" under the parent of the
                    ' per-user application data folder, so every version of the executable shares
                    ' one file.
                    SettingsPath = Registry.GetValue("SettingsPath", IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.LocalUserAppDataPath), "SQLDesigner\UISettings.xml"))
                    ' If DisableSaving is missing it reads as 0, so saving stays enabled. Any
                    ' non-zero value disables saving.
                    Persistence = Not CBool(Registry.GetValue("DisableSaving", 0))
                    Registry.Close()
                Else
                    ' When the key does not exist yet it is created here, so later runs take the
                    ' first branch.
                    Try
                        Registry = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\\Dalteno\\SQLDesigner\\" & ApplicationID)
                        SettingsPath = Registry.GetValue("SettingsPath", System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.LocalUserAppDataPath), "SQLDesigner\UISettings.xml"))
                        Persistence = Not CBool(Registry.GetValue("DisableSaving", 0))
                        Registry.Close()
                    Catch ex As Exception
                        ' If the key cannot be created, the default path is used and Persistence
                        ' keeps its current value.
                        SettingsPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.LocalUserAppDataPath), "SQLDesigner\UISettings.xml")
                    End Try
                End If
            End If
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Returns a setting from cache
    ''' </summary>
    ''' <remarks>
    ''' The class is written to act as a singleton, it's instance is del laratively held (and not instantiated)
    ''' until it is first requested for a setting to be read or written. If changes are see to be cached, then
    ''' it will not be automatically leashed out of memory until such time as the cache is flushed. Likewise if
    ''' the leash is held open forever (by a base application for instance) then the cache should be covered with a
    ''' try..catch block and flushed after every change that is made.
    ''' 
    ''' This is to enable the calls to retrieve a setting never cause errors due to the 
    ''' object being uninstantiated if the cache is held open for the remainder of the life of the project, also
    ''' the calls that write a setting will automatically handle the situation whereby the cache has not yet been
    ''' created.
    ''' </remarks>
    ''' <param name="ID">The name of the setting to be retrieved from cache</param>
    ''' <returns>The value (as a string) stored in the cache with the specified ID</returns>
    ''' -----------------------------------------------------------------------------
    Public Shared Function GetSetting(ByVal ID As String) As String
        ' GetSetting never creates the instance itself. OpenSurface must have been called first.
        If Instance IsNot Nothing Then
            Dim Setting As String = String.Empty
            ' The document is only created here, on the first read after an instance is created.
            ' SetSetting depends on this having happened.
            If Instance.Settings Is Nothing Then
                Instance.Settings = New XmlDocument
                If Persistence Then
                    If System.IO.File.Exists(SettingsPath) Then
                        Instance.Settings.Load(SettingsPath)
                    End If
                End If
            End If
            ' An empty document, whether new or loaded from an empty file, gets the root element
            ' so that SelectNodes and SetSetting's DocumentElement have a parent to work with.
            If Instance.Settings.ChildNodes.Count = 0 Then
                Instance.Settings.AppendChild(Instance.Settings.CreateElement(RootNode))
            End If
            ' ID is inserted into an XPath expression, and SetSetting uses it as an element name.
            ' It must therefore be a single valid XML name. When duplicates exist, only the first
            ' match is read.
            Dim Nodes As XmlNodeList = Instance.Settings.SelectNodes(String.Concat("/SQLDesignerGUI/", ID))
            If Nodes.Count > 0 Then
                Setting = Nodes(0).InnerText
            Else
                Setting = String.Empty
            End If
            ' A missing setting and an empty one are treated the same, and both fall through to
            ' the per-key defaults below. Keys are matched in lower case.
            If Len(Setting) = 0 Then
                Select Case LCase(ID)

                    Case "specifykeyhere"

                        Setting = "set default value here"

                End Select
            End If
            ' This never returns Nothing. An unknown key with no default returns an empty string.
            Return Setting
        Else
            Throw New InvalidOperationException("The SQLDesigner Settings Engine is not running, so, you cannot access settings. " & _
                                                UseMsg)
        End If
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Sets a setting in the cache
    ''' </summary>
    ''' <remarks>
    ''' The class is written to act as a singleton, it's instance is del laratively held (and not instantiated)
    ''' until it is first requested for a setting to be read or written. If changes are see to be cached, then
    ''' it will not be automatically leashed out of memory until such time as the cache is flushed. Likewise if
    ''' the leash is held open forever (by a base application for instance) then the cache should be covered with a
    ''' try..catch block and flushed after every change that is made.
    ''' 
    ''' This is to enable the calls to retrieve a setting never cause errors due to the 
    ''' object being uninstantiated if the cache is held open for the remainder of the life of the project, also
    ''' the calls that write a setting will automatically handle the situation whereby the cache has not yet been
    ''' created.
    ''' </remarks>
    ''' <param name="ID">The name of the se ting to be stored to the cache</param>
    ''' <param name="Value">The value of the se ting as a string</param>
    ''' -----------------------------------------------------------------------------
    Public Shared Sub SetSetting(ByVal ID As String, ByVal Value As String)
        ' When Instance.Settings has not been created yet, GetSetting is called first to build it.
        If Instance IsNot Nothing Then
            If Instance.Settings Is Nothing Then GetSetting(ID)
            Dim Nodes As XmlNodeList = Instance.Settings.SelectNodes(String.Concat("/SQLDesignerGUI/", ID))
            If Nodes.Count > 0 Then
                ' When the element already exists, only the first match is updated, which mirrors
                ' how GetSetting reads it.
                Nodes(0).InnerText = Value
            Else
                Dim NewSetting As XmlNode = Instance.Settings.CreateElement(ID)
                NewSetting.InnerText = Value
                Instance.Settings.DocumentElement.AppendChild(NewSetting)
            End If
            ' With caching on, the change is only marked as dirty and stays in memory until Flush
            ' or the last CloseSurface.
            Instance.Dirty = True
            If Not Instance._CacheChanges Then Flush()
        Else
            Throw New InvalidOperationException("The SQLDesigner Settings Engine is not running, so, you cannot save settings. " & _
                                                UseMsg)
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Writes any changes in cache to disk (except if instructed otherwise,
    '''     specifying the <em>CacheSettingsChanges</em> argument of
    '''     <see cref="New">the constructor</see> as True)
    ''' </summary>
    ''' <remarks>
    ''' The class is written to act as a singleton, it's instance is del laratively held (and not instantiated)
    ''' until it is first requested for a setting to be read or written. If changes are see to be cached, then
    ''' it will not be automatically leashed out of memory until such time as the cache is flushed. Likewise if
    ''' the leash is held open forever (by a base application for instance) then the cache should be covered with a
    ''' try..catch block and flushed after every change that is made.
    ''' 
    ''' This is to enable the calls to retrieve a setting never cause errors due to the 
    ''' object being uninstantiated if the cache is held open for the remainder of the life of the project, also
    ''' the calls that write a setting will automatically handle the situation whereby the cache has not yet been
    ''' created.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Sub Flush()
        If Instance IsNot Nothing Then
            Try
                ' Nothing is written unless a change was marked and persistence is on.
                If Instance.Dirty AndAlso Persistence Then
                    If Not System.IO.File.Exists(SettingsPath) Then
                        ' The folder is created on the first save, because the default path's
                        ' SQLDesigner folder may not exist yet.
                        IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(SettingsPath))
                    End If
                    Instance.Settings.Save(SettingsPath) 'Only need to call if a change is made
                    ' Dirty is cleared only after Save succeeds. A failed write is swallowed below
                    ' and leaves Dirty set, so a later Flush tries again.
                    Instance.Dirty = False
                End If
            Catch ex As Exception
            End Try
        Else
            Throw New InvalidOperationException("The SQLDesigner Settings Engine is not running, so, its settings cannot be flushed. " & _
                                                UseMsg)
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Calling to open a communications stream to the persistance object
    ''' </summary>
    ''' <remarks>
    ''' Design Surfaces within the environment <strong>MUST ALWAYS</strong> call the <em>OpenSurface</em> method to initialize the engine and then
    ''' call the <em>CloseSurface</em> method on disposal.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub OpenSurface()
        OpenSurface(True)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Calling to open a communications stream to the persistance object
    ''' </summary>
    ''' <remarks>
    ''' Design Surfaces within the environment <strong>MUST ALWAYS</strong> call the <em>OpenSurface</em> method to initialize the engine and then
    ''' call the <em>CloseSurface</em> method on disposal.
    '''
    ''' The class is written to act as a singleton, it's instance is del laratively held (and not instantiated)
    ''' until it is first requested for a setting to be read or written. If changes are see to be cached, then
    ''' it will not be automatically leashed out of memory until such time as the cache is flushed. Likewise if
    ''' the leash is held open forever (by a base application for instance) then the cache should be covered with a
    ''' try..catch block and flushed after every change that is made.
    ''' 
    ''' This is to enable the calls to retrieve a setting never cause errors due to the 
    ''' object being uninstantiated if the cache is held open for the remainder of the life of the project, also
    ''' the calls that write a setting will automatically handle the situation whereby the cache has not yet been
    ''' created.
    ''' </remarks>
    ''' <param name="CacheChanges">Instructs the engine on whether to hold the manipulations
    ''' of settings in memory (True) until the flush command is issued, or, to write them immediatly
    ''' to the disk (instead of leashing them in memory)</param>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub OpenSurface(ByVal CacheChanges As Boolean)
        ' A second OpenSurface call does not change the caching mode. The first caller's flag
        ' wins.
        If Instance Is Nothing Then
            Instance = New UISettings(CacheChanges)
        End If
        ' Each OpenSurface call must be matched by one CloseSurface call. The instance lives until
        ' the count drops back to zero.
        Instance.RegisteredSurfaces += 1
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Called when the Design Surface is disposed
    ''' </summary>
    ''' <remarks>
    ''' Calling this function releases the Settings Recorder, which in turn leashes
    ''' an entirely new copy of itself into memory when a user call is made to
    ''' any of the public members.
    ''' 
    ''' Design Surfaces within the environment <strong>MUST ALWAYS</strong> call the <em>OpenSurface</em> method to initialize the engine and then
    ''' call the <em>CloseSurface</em> method on disposal.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub CloseSurface()
        If Instance IsNot Nothing Then
            Instance.RegisteredSurfaces -= 1
            ' Using <= 0 lets extra closes still release the instance instead of leaving it with a
            ' negative count.
            If Instance.RegisteredSurfaces <= 0 Then
                ' Flush runs before the instance is dropped so that cached changes are not lost.
                ' The next OpenSurface starts from a freshly loaded document.
                Flush()
                Instance = Nothing
            End If
        Else
            Throw New InvalidOperationException("The SQLDesigner Settings Engine is not running, so, the calling surface's registration cannot be closed. " & _
                                                UseMsg)
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Exposes settings persistance
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Property SettingsPersistence() As Boolean
        Get
            Return Persistence
        End Get
        Set(ByVal NewValue As Boolean)
            Persistence = NewValue
            If Persistence Then
                ' Path resolution only runs when the path is still empty. The registry's
                ' DisableSaving value may immediately switch persistence back off.
                SetupPersistencePath()
            End If
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Exposes the path to the settings file
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Property SettingsFile() As String
        Get
            Return SettingsPath
        End Get
        Set(ByVal Value As String)
            If Value <> SettingsPath Then
                Dim IsPersistant As Boolean
                Dim SurfaceCount As Integer
                If Instance IsNot Nothing Then
                    ' Pending changes are flushed to the old path before it is replaced.
                    Flush()
                    IsPersistant = Instance._CacheChanges
                    SurfaceCount = Instance.RegisteredSurfaces
                    Instance = Nothing
                Else
                    IsPersistant = True
                    SurfaceCount = 0
                End If
                ' The path must be set before OpenSurface, because SetupPersistencePath keeps any
                ' non-empty path rather than reading the registry.
                UISettings.SettingsPath = Value

                ' This always leaves an instance running, even when none existed before. In that
                ' case it starts with one registration.
                OpenSurface(IsPersistant)
                ' OpenSurface sets the count to 1, so only larger counts need restoring. For
                ' example, with 3 open surfaces the new instance gets 3, so three CloseSurface
                ' calls are still needed.
                If SurfaceCount > 1 Then
                    Instance.RegisteredSurfaces = SurfaceCount
                End If

            End If
        End Set
    End Property

    Public Shared ReadOnly Property HasInstance() As Boolean
        Get
            Return Instance IsNot Nothing
        End Get
    End Property
End Class
