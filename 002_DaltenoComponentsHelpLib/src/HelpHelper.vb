' Launches help for a topic by merging per-call arguments with process-wide defaults held in
' shared fields. It then hands one resolved location, navigation context, topic and format to a
' shared CRoboHelpAPI instance. Callers set the Default properties once and then call any
' LaunchHelp overload. The shorter overloads fill every optional argument with Inherit or empty,
' so the full overload resolves each from the defaults. Resolution runs in this order: mode,
' context, online location, offline file, then the format for the chosen mode.
Option Strict On
Option Explicit On

Imports Dalteno.Components.HelpLib.HelpAPI

Public Class HelpHelper

#Region " Class Level variables. "
    ''' <summary>
    ''' These are shared, so they apply to every LaunchHelp call in the process. The offline file
    ''' name must be set before any call that does not pass its own file, or LaunchHelp throws.
    ''' </summary>
    Private Shared _defaultOnLineOffLineMode As HelpInfoProvider.HelpModes = HelpInfoProvider.HelpModes.OffLineMode
    Private Shared _defaultOnLineHelpLocation As String = String.Empty
    Private Shared _defaultOffLineHelpLocation As String = String.Empty
    Private Shared _defaultOffLineHelpFileName As String = String.Empty
    Private Shared _defaultHelpFileOnLineFormat As HelpFormats = HelpFormats.WebPageHelp
    Private Shared _defaultHelpFileOffLineFormat As HelpFormats = HelpFormats.HTMLChmHelp
    ''' <summary>
    ''' Created once when the class is first used and reused by every LaunchHelp call.
    ''' </summary>
    Private Shared HelpAPI As CRoboHelpAPI = New CRoboHelpAPI
#End Region

#Region " Class Constructor"
    ''' <summary>
    ''' Instances hold no state; every member is Shared.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Shared Class Level Methods"
    Public Shared Property DefaultOnLineOffLineMode() As HelpInfoProvider.HelpModes
        Get
            Return _defaultOnLineOffLineMode
        End Get
        Set(ByVal Value As HelpInfoProvider.HelpModes)
            _defaultOnLineOffLineMode = Value
        End Set
    End Property
    Public Shared Property DefaultHelpFileOnLineFormat() As HelpFormats
        Get
            Return _defaultHelpFileOnLineFormat
        End Get
        Set(ByVal Value As HelpFormats)
            _defaultHelpFileOnLineFormat = Value
        End Set
    End Property
    Public Shared Property DefaultHelpFileOffLineFormat() As HelpFormats
        Get
            Return _defaultHelpFileOffLineFormat
        End Get
        Set(ByVal Value As HelpFormats)
            _defaultHelpFileOffLineFormat = Value
        End Set
    End Property
    Public Shared Property DefaultOnLineHelpLocation() As String
        Get
            Return _defaultOnLineHelpLocation
        End Get
        Set(ByVal Value As String)
            _defaultOnLineHelpLocation = Value
        End Set
    End Property
    Public Shared Property DefaultOffLineHelpFileName() As String
        Get
            Return _defaultOffLineHelpFileName
        End Get
        Set(ByVal Value As String)
            _defaultOffLineHelpFileName = Value
        End Set
    End Property
    Public Shared Property DefaultOffLineHelpLocation() As String
        Get
            Return _defaultOffLineHelpLocation
        End Get
        Set(ByVal Value As String)
            _defaultOffLineHelpLocation = Value
        End Set
    End Property
    ''' <summary>
    ''' Uses the default mode, formats, online location and offline file; only the context and topic
    ''' come from the caller.
    ''' </summary>
    Public Shared Sub LaunchHelp(ByVal HelpContext As HelpInfoProvider.HelpContext, ByVal HelpTopic As Integer)
        LaunchHelp(HelpInfoProvider.HelpModes.Inherit, HelpContext, HelpTopic, HelpFormats.Inherit, HelpFormats.Inherit, String.Empty, String.Empty)
    End Sub
    Public Shared Sub LaunchHelp(ByVal HelpMode As HelpInfoProvider.HelpModes, ByVal HelpContext As HelpInfoProvider.HelpContext, ByVal HelpTopic As Integer)
        LaunchHelp(HelpMode, HelpContext, HelpTopic, HelpFormats.Inherit, HelpFormats.Inherit, String.Empty, String.Empty)
    End Sub
    Public Shared Sub LaunchHelp(ByVal HelpMode As HelpInfoProvider.HelpModes, ByVal HelpContext As HelpInfoProvider.HelpContext, _
        ByVal HelpTopic As Integer, ByVal OnLineHelpType As HelpFormats, ByVal OffLineHelpType As HelpFormats, _
        ByVal OnLineHelpLocation As String, ByVal OffLineHelpFile As String)

        Dim tmpHelpFormat, tmpAppFormat As HelpFormats

        ' An Inherit mode takes the shared default. An unset context opens the table of contents
        ' and drops the caller's topic number.
        If HelpMode = HelpInfoProvider.HelpModes.Inherit Then HelpMode = _defaultOnLineOffLineMode
        If HelpContext = HelpInfoProvider.HelpContext.Inherit Then
            HelpContext = HelpInfoProvider.HelpContext.TableOfContents
            HelpTopic = 0
        End If

        ' An empty online location with no default forces offline mode, even when the caller asked
        ' for online.
        If OnLineHelpLocation Is Nothing OrElse OnLineHelpLocation.Length = 0 Then
            ' Nothing specified. Try the DefaultOnLineHelpLocation and if that is empty, use the default for OnLine.
            If _defaultOnLineHelpLocation.Length > 0 Then
                OnLineHelpLocation = _defaultOnLineHelpLocation
            Else
                ' No Address specifed anywhere. Default to OffLine Help.
                HelpMode = HelpInfoProvider.HelpModes.OffLineMode
            End If
        End If

        ' The offline file is resolved whatever the mode, so a missing file name throws
        ' ArgumentException even for an online request. Path.Combine returns its second argument
        ' unchanged when that argument is rooted, so a full path passed in is kept. A bare name
        ' such as app.chm with default location C:\Help becomes C:\Help\app.chm; with no location
        ' set, it is placed beside the executable.
        If OffLineHelpFile Is Nothing OrElse OffLineHelpFile.Length = 0 Then
            ' Nothing specified. Try the DefaultOffLineHelpLocation with the default help name.
            If _defaultOffLineHelpFileName.Length > 0 Then
                If _defaultOffLineHelpLocation.Length > 0 Then
                    OffLineHelpFile = _
                        System.IO.Path.Combine(_defaultOffLineHelpLocation, _defaultOffLineHelpFileName)
                Else
                    OffLineHelpFile = _
                        System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), _
                            _defaultOffLineHelpFileName)
                End If
            Else
                ' Neither specified, we have a serious problem. Raise an exception.
                Throw New ArgumentException("Dalteno Help System: A valid OffLine Help File Name must be specified.")
            End If
        Else
            ' An offline help location was specified. Combine it with the Path to the Location if specified.
            If _defaultOffLineHelpLocation.Length > 0 Then
                ' Add the Defaulted location in case the OffLine help file name is just the file and therefore relative 
                ' to the location of the default help file.
                OffLineHelpFile = System.IO.Path.Combine(_defaultOffLineHelpLocation, OffLineHelpFile)
            Else
                OffLineHelpFile = _
                    System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), OffLineHelpFile)
            End If
        End If

        Dim sProtocol As String

        ' Now, based on help mode, set the address that we will use.
        Select Case HelpMode
            Case HelpInfoProvider.HelpModes.OnLineMode
                sProtocol = OnLineHelpLocation
                tmpHelpFormat = OnLineHelpType
                tmpAppFormat = _defaultHelpFileOnLineFormat
            Case HelpInfoProvider.HelpModes.OffLineMode
                sProtocol = OffLineHelpFile
                tmpHelpFormat = OffLineHelpType
                tmpAppFormat = _defaultHelpFileOffLineFormat
        End Select

        ' Set the help format type.
        If tmpHelpFormat = HelpFormats.Inherit Then tmpHelpFormat = tmpAppFormat

        ' Example: offline mode, format Inherit and default offline format HTMLChmHelp pass the
        ' combined file path together with HTMLChmHelp.
        HelpAPI.ShowHelp(sProtocol, HelpContext, HelpTopic, tmpHelpFormat)
    End Sub
#End Region

End Class
