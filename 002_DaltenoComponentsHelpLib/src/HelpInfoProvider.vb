' Adds help settings to Windows Forms controls at design time as an extender provider, and answers
' what each control's effective setting is. Each of the seven properties keeps its own Hashtable
' keyed by control, holding only explicit overrides. The Set methods remove a control's entry when
' given the inherit value. The Get methods read the control's own entry, then walk up its Parent
' chain through FindCurrentValue, and fall back to provider-level defaults at a form or a control
' with no parent. Tables are created on the first override, so every read path handles a table
' that is still Nothing.
Option Strict On
Option Explicit On 

Imports System.ComponentModel

''' <summary>
''' The designer pairs each ProvideProperty name with the public Get and Set methods of that name
''' below, so renaming either side breaks the extended property. ToolboxItemFilter limits the
''' component to Windows Forms designers.
''' </summary>
<ProvideProperty("HelpNameSpaceOffLine", GetType(Control)), _
ProvideProperty("HelpNameSpaceOnLine", GetType(Control)), _
ProvideProperty("HelpOnLineFormat", GetType(Control)), _
ProvideProperty("HelpOffLineFormat", GetType(Control)), _
ProvideProperty("HelpMode", GetType(Control)), _
ProvideProperty("HelpNavigator", GetType(Control)), _
ProvideProperty("HelpTopicNum", GetType(Control)), _
ToolboxItemFilter("System.Windows.Forms")> _
Public Class HelpInfoProvider
    Inherits System.ComponentModel.Component
    Implements IExtenderProvider

#Region " Class Defined Constants and Enumerators. "
    ''' <summary>
    ''' Inherit, the zero value, means the control has no mode of its own; HelpHelper.LaunchHelp
    ''' replaces it with its shared default mode.
    ''' </summary>
    Public Enum HelpModes
        Inherit = 0
        OnLineMode = 1
        OffLineMode = 2
    End Enum
    'Contex = Specific Topic ID is used to open a topic.
    'TableOfContents = Help is opened to the Table of Contents View.
    'Index = Help is opened to the Index View
    'Search = Help is opened to the Search View
    Public Enum HelpContext
        ''' <summary>
        ''' Inherit is what the Get method returns when nothing is set; HelpHelper.LaunchHelp opens
        ''' the table of contents for it.
        ''' </summary>
        Inherit = 0
        Context = 1
        TableOfContents = 2
        Index = 3
        Search = 4
    End Enum
    ''' <summary>
    ''' Inherit is never stored: SetHelpOnLineFormat and SetHelpOffLineFormat treat it as clearing
    ''' the override.
    ''' </summary>
    Public Enum HelpInfoFormats
        Inherit = 0
        WebPageHelp = 1
        HTMLChmHelp = 2
        RoboEnterprize = 3
        RoboWebHelp = 4
    End Enum
    ''' <summary>
    ''' Tells FindCurrentValue which default to return when it is called with a table that is still
    ''' Nothing.
    ''' </summary>
    Private Enum HelpProperty
        htHelpNameSpaceOnLine = 1
        htHelpNameSpaceOffLine = 2
        htHelpFormatOnLine = 3
        htHelpFormatOffLine = 4
        htHelpMode = 5
        htHelpNavigator = 6
        htHelpTopicNum = 7
    End Enum
#End Region

#Region " Class Hash Tables. "
    ''' <summary>
    ''' Each table maps a control to its explicit value for one extended property; a control missing
    ''' from a table inherits from its parents.
    ''' </summary>
    Private htHelpNameSpaceOnLine As Hashtable
    Private htHelpNameSpaceOffLine As Hashtable
    Private htHelpOnLineFormat As Hashtable
    Private htHelpOffLineFormat As Hashtable
    Private htHelpMode As Hashtable
    Private htHelpNavigator As Hashtable
    Private htHelpTopicNum As Hashtable
#End Region

#Region " Class Member Variables."
    ''' <summary>
    ''' Container created by InitializeComponent and disposed in Dispose.
    ''' </summary>
    Private components As System.ComponentModel.Container
#End Region

#Region " Class Properties. "
    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("The default value of the file name (without a path) of the help project to launch. Will be used if not reset by the HelpNameSpaceOffLine property of a control in the heirarchy."), DefaultValue("")> _
    Public Property OffLineDefault() As String
        Get
            ' Len of Nothing is 0, so an unset default reads back as an empty string rather than
            ' Nothing.
            If Len(_OffLineDefault) = 0 Then
                Return String.Empty
            Else
                Return _OffLineDefault
            End If
        End Get
        Set(ByVal Value As String)
            _OffLineDefault = Value
        End Set
    End Property
    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("The default value of the full URL of the on-line help project. Will be used if not reset by the HelpNameSpaceOnLine property of a control in the heirarchy."), DefaultValue("")> _
    Public Property OnLineDefault() As String
        Get
            If Len(_OnLineDefault) = 0 Then
                Return String.Empty
            Else
                Return _OnLineDefault
            End If
        End Get
        Set(ByVal Value As String)
            _OnLineDefault = Value
        End Set
    End Property
    ''' <summary>
    ''' The DefaultValue attribute tells the designer which value not to serialize. It must match
    ''' the field initializer, which is WebPageHelp for both format defaults.
    ''' </summary>
    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("The default type of help file/project for OffLine Help."), DefaultValue(GetType(HelpInfoFormats), "WebPageHelp")> _
    Public Property OffLineFormatDefault() As HelpInfoFormats
        Get
            Return _OffLineFormatDefault
        End Get
        Set(ByVal Value As HelpInfoFormats)
            _OffLineFormatDefault = Value
        End Set
    End Property
    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("The default type of help file/project for OnLine Help."), DefaultValue(GetType(HelpInfoFormats), "WebPageHelp")> _
    Public Property OnLineFormatDefault() As HelpInfoFormats
        Get
            Return _OnLineFormatDefault
        End Get
        Set(ByVal Value As HelpInfoFormats)
            _OnLineFormatDefault = Value
        End Set
    End Property
#End Region

#Region " Class Member Variables. "
    ''' <summary>
    ''' Read through the properties, these come back as empty when unset. FindCurrentValue returns
    ''' the fields directly, so a default never set comes back as Nothing from that path.
    ''' </summary>
    Private _OffLineDefault As String
    Private _OnLineDefault As String
    Private _OffLineFormatDefault As HelpInfoFormats = HelpInfoFormats.WebPageHelp
    Private _OnLineFormatDefault As HelpInfoFormats = HelpInfoFormats.WebPageHelp
#End Region

#Region " Class Constructor and Destructor"
    ''' <summary>
    ''' Builds the components container; the container-taking constructor chains here first.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs the parameterless constructor. Adding this instance to the designer's
        ' container lets that container dispose it along with the form.
        MyClass.New()
        If Not IsNothing(container) Then container.Add(CType(Me, System.ComponentModel.IComponent))
    End Sub
    ''' <summary>
    ''' Only the components container depends on disposing. The tables are cleared and released on
    ''' either path, so any Get after Dispose falls back to defaults.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        ' Now Free the resources consumed by the Hashtables.
        If Not htHelpMode Is Nothing Then
            htHelpMode.Clear()
            htHelpMode = Nothing
        End If
        If Not htHelpNameSpaceOffLine Is Nothing Then
            htHelpNameSpaceOffLine.Clear()
            htHelpNameSpaceOffLine = Nothing
        End If
        If Not htHelpNameSpaceOnLine Is Nothing Then
            htHelpNameSpaceOnLine.Clear()
            htHelpNameSpaceOnLine = Nothing
        End If
        If Not htHelpNavigator Is Nothing Then
            htHelpNavigator.Clear()
            htHelpNavigator = Nothing
        End If
        If Not htHelpTopicNum Is Nothing Then
            htHelpTopicNum.Clear()
            htHelpTopicNum = Nothing
        End If
        If Not htHelpOnLineFormat Is Nothing Then
            htHelpOnLineFormat.Clear()
            htHelpOnLineFormat = Nothing
        End If
        If Not htHelpOffLineFormat Is Nothing Then
            htHelpOffLineFormat.Clear()
            htHelpOffLineFormat = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Designer Defined Method. "
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
#End Region

#Region " Implementation of IExtenderProvider Interface."
    Public Function CanExtend(ByVal target As Object) As Boolean Implements IExtenderProvider.CanExtend
        ' Form is itself a Control, so this accepts any control or a Menu. For anything else the
        ' function ends without Return and yields False, and the designer then offers none of the
        ' help properties on it.
        If TypeOf target Is Control Or TypeOf target Is Form Or TypeOf target Is Menu Then Return True
    End Function
#End Region

#Region " Private method used to find the inherited help property for a given control."
    ''' <summary>
    ''' Returns a String for every property so one walker serves them all; callers convert it back
    ''' with CStr, CInt or CType. It checks ctrl, then recurses to ctrl.Parent until it finds a
    ''' match, a Form, or a control with no parent. Example: for a TextBox in a GroupBox on a Form,
    ''' with only the Form set, GetHelpNameSpaceOnLine(TextBox) calls here for the GroupBox. That
    ''' call recurses once to the Form and returns the Form's stored value.
    ''' </summary>
    Private Function FindCurrentValue(ByVal ctrl As System.Windows.Forms.Control, ByVal PropTable As Hashtable, _
        ByVal PropType As HelpProperty) As String

        If Not PropTable Is Nothing Then ' We have a table that potentially contains a value.
            If PropTable.Contains(ctrl) Then
                ' A control's own entry wins even when it is a Form, so a form can override the
                ' provider default.
                Return CStr(PropTable(ctrl))
            Else
                ' Not in the table. So, see if we are supposed to look in the parent. 
                If TypeOf ctrl Is Form OrElse ctrl.Parent Is Nothing Then
                    ' Not supposed to look in the parent container, OK, but we are looking at a form or the root container. 
                    ' So, check to see if we have been passed one of OUR tables. If we have, they have default values if 
                    ' nothing else is found.
                    If PropTable.Contains(ctrl) Then
                        Return CStr(PropTable(ctrl))
                    ElseIf PropTable Is Me.htHelpNameSpaceOnLine Then
                        ' Identity checks on the table tell which property is being resolved. The
                        ' location and format tables fall back to the provider defaults, with
                        ' formats as numeric text such as "1" for WebPageHelp. The mode, navigator
                        ' and topic tables return Nothing here.
                        Return _OnLineDefault
                    ElseIf PropTable Is Me.htHelpNameSpaceOffLine Then
                        Return _OffLineDefault
                    ElseIf PropTable Is Me.htHelpOnLineFormat Then
                        Return CInt(_OnLineFormatDefault).ToString
                    ElseIf PropTable Is Me.htHelpOffLineFormat Then
                        Return CInt(_OffLineFormatDefault).ToString
                    Else
                        ' Out of luck, abort.
                        Return Nothing
                    End If
                Else
                    ' Move up to the parent and continue.
                    Return FindCurrentValue(ctrl.Parent, PropTable, PropType)
                End If
            End If
        Else
            ' No table with anything in it. This indicates that we probably have NOT set one of these properties yet, 
            ' when in design mode.
            Select Case PropType
                ' Reached when no control has set this property yet. The values match the enums: 0
                ' is HelpModes.Inherit and 2 is HelpContext.TableOfContents, and topic 0 means no
                ' topic.
                Case HelpProperty.htHelpNameSpaceOnLine
                    Return _OnLineDefault
                Case HelpProperty.htHelpNameSpaceOffLine
                    Return _OffLineDefault
                Case HelpProperty.htHelpFormatOnLine
                    Return CInt(_OnLineFormatDefault).ToString
                Case HelpProperty.htHelpFormatOffLine
                    Return CInt(_OffLineFormatDefault).ToString
                Case HelpProperty.htHelpMode
                    Return 0.ToString ' Help Inherit Value.
                Case HelpProperty.htHelpNavigator
                    Return 2.ToString
                Case HelpProperty.htHelpTopicNum
                    Return 0.ToString
            End Select
        End If
    End Function
#End Region

#Region " Property Translators used by Extender Properties."
    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("The full URL of the on-line help project."), _
    DefaultValue("")> _
    Public Function GetHelpNameSpaceOnLine(ByVal ctrl As Control) As String
        ' Every Get method follows the same order: the control's own entry, then the parent walk,
        ' then the provider default. A Form never inherits from a parent, and a null control gets
        ' the default.
        If Not ctrl Is Nothing Then ' Object passed was valid.
            If Not htHelpNameSpaceOnLine Is Nothing AndAlso htHelpNameSpaceOnLine.Contains(ctrl) Then
                Return CStr(htHelpNameSpaceOnLine.Item(ctrl))
            ElseIf Not TypeOf ctrl Is Form And Not ctrl.Parent Is Nothing Then
                ' Starts from the parent because the control itself was just checked.
                Return FindCurrentValue(ctrl.Parent, Me.htHelpNameSpaceOnLine, HelpProperty.htHelpNameSpaceOnLine)
            Else
                Return Me.OnLineDefault
            End If
        Else
            Return Me.OnLineDefault
        End If
    End Function
    ''' <summary>
    ''' Every Set method treats the property's default (empty or Nothing text, Inherit, or topic 0)
    ''' as clearing the override, so the control inherits again. Otherwise it adds or replaces the
    ''' entry, creating the table on first use.
    ''' </summary>
    Public Sub SetHelpNameSpaceOnLine(ByVal ctrl As Control, ByVal value As String)
        If value Is Nothing Then value = String.Empty
        If value.Length = 0 Then
            If Not htHelpNameSpaceOnLine Is Nothing Then
                If htHelpNameSpaceOnLine.Contains(ctrl) Then htHelpNameSpaceOnLine.Remove(ctrl)
            End If
        Else
            If htHelpNameSpaceOnLine Is Nothing Then htHelpNameSpaceOnLine = New Hashtable
            If Not htHelpNameSpaceOnLine.Contains(ctrl) Then
                htHelpNameSpaceOnLine.Add(ctrl, value)
            Else
                htHelpNameSpaceOnLine.Item(ctrl) = value
            End If
        End If
    End Sub

    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("The file name (without a path) of the help project to launch."), _
    DefaultValue("")> _
    Public Function GetHelpNameSpaceOffLine(ByVal ctrl As Control) As String
        If Not ctrl Is Nothing Then
            If Not htHelpNameSpaceOffLine Is Nothing AndAlso htHelpNameSpaceOffLine.Contains(ctrl) Then
                Return CStr(htHelpNameSpaceOffLine.Item(ctrl))
            ElseIf Not TypeOf ctrl Is Form And Not ctrl.Parent Is Nothing Then
                Return FindCurrentValue(ctrl.Parent, Me.htHelpNameSpaceOffLine, HelpProperty.htHelpNameSpaceOffLine)
            Else
                ' Falls back through the OffLineDefault property, so an unset default reads as
                ' empty here but as Nothing when reached through FindCurrentValue's table branch.
                Return Me.OffLineDefault
            End If
        Else
            Return Me.OffLineDefault
        End If
    End Function
    Public Sub SetHelpNameSpaceOffLine(ByVal ctrl As Control, ByVal value As String)
        If value Is Nothing Then value = String.Empty
        If value.Length = 0 Then
            If Not htHelpNameSpaceOffLine Is Nothing Then
                If htHelpNameSpaceOffLine.Contains(ctrl) Then htHelpNameSpaceOffLine.Remove(ctrl)
            End If
        Else
            If htHelpNameSpaceOffLine Is Nothing Then htHelpNameSpaceOffLine = New Hashtable
            If Not htHelpNameSpaceOffLine.Contains(ctrl) Then
                htHelpNameSpaceOffLine.Add(ctrl, value)
            Else
                htHelpNameSpaceOffLine.Item(ctrl) = value
            End If
        End If
    End Sub

    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("To override the system specified Help mode from offline or online, set this property to the desired mode for this control."), _
    DefaultValue(GetType(HelpModes), "Inherit")> _
    Public Function GetHelpMode(ByVal ctrl As Control) As HelpModes
        If Not ctrl Is Nothing Then
            If Not htHelpMode Is Nothing AndAlso htHelpMode.Contains(ctrl) Then
                ' The table holds the enum value itself, and CType converts it straight back.
                Return CType(htHelpMode.Item(ctrl), HelpModes)
            ElseIf Not TypeOf ctrl Is Form And Not ctrl.Parent Is Nothing Then
                ' FindCurrentValue returns text, so the result is converted back to HelpModes
                ' here. With no table yet, the walk yields "0", which converts to Inherit.
                Return CType(FindCurrentValue(ctrl.Parent, htHelpMode, HelpProperty.htHelpMode), HelpModes)
            Else
                Return HelpModes.Inherit
            End If
        Else
            Return HelpModes.Inherit
        End If
    End Function
    Public Sub SetHelpMode(ByVal ctrl As Control, ByVal value As HelpModes)
        If value = HelpModes.Inherit Then
            If Not htHelpMode Is Nothing Then
                If htHelpMode.Contains(ctrl) Then htHelpMode.Remove(ctrl)
            End If
        Else
            If htHelpMode Is Nothing Then htHelpMode = New Hashtable
            If Not htHelpMode.Contains(ctrl) Then
                htHelpMode.Add(ctrl, value)
            Else
                htHelpMode.Item(ctrl) = value
            End If
        End If
    End Sub

    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("To override the system specified on line help format, set this property to the desired format for this control."), _
    DefaultValue(GetType(HelpInfoFormats), "Inherit")> _
    Public Function GetHelpOnLineFormat(ByVal ctrl As Control) As HelpInfoFormats
        If Not ctrl Is Nothing Then
            If Not htHelpOnLineFormat Is Nothing AndAlso htHelpOnLineFormat.Contains(ctrl) Then
                Return CType(htHelpOnLineFormat.Item(ctrl), HelpInfoFormats)
            ElseIf Not TypeOf ctrl Is Form And Not ctrl.Parent Is Nothing Then
                ' Example: with no table yet and OnLineFormatDefault left at WebPageHelp, the walk
                ' returns "1" and CType gives WebPageHelp.
                Return CType(FindCurrentValue(ctrl.Parent, htHelpOnLineFormat, HelpProperty.htHelpFormatOnLine), HelpInfoFormats)
            Else
                ' A Form or root control without an override reads the provider default, not
                ' Inherit, unlike mode and navigator.
                Return _OnLineFormatDefault
            End If
        Else
            Return Me._OnLineFormatDefault
        End If
    End Function
    Public Sub SetHelpOnLineFormat(ByVal ctrl As Control, ByVal value As HelpInfoFormats)
        If value = HelpInfoFormats.Inherit Then
            If Not htHelpOnLineFormat Is Nothing Then
                If htHelpOnLineFormat.Contains(ctrl) Then htHelpOnLineFormat.Remove(ctrl)
            End If
        Else
            If htHelpOnLineFormat Is Nothing Then htHelpOnLineFormat = New Hashtable
            If Not htHelpOnLineFormat.Contains(ctrl) Then
                htHelpOnLineFormat.Add(ctrl, value)
            Else
                htHelpOnLineFormat.Item(ctrl) = value
            End If
        End If
    End Sub

    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("To override the system specified off line help format, set this property to the desired format for this control."), _
    DefaultValue(GetType(HelpInfoFormats), "Inherit")> _
    Public Function GetHelpOffLineFormat(ByVal ctrl As Control) As HelpInfoFormats
        If Not ctrl Is Nothing Then
            If Not htHelpOffLineFormat Is Nothing AndAlso htHelpOffLineFormat.Contains(ctrl) Then
                Return CType(htHelpOffLineFormat.Item(ctrl), HelpInfoFormats)
            ElseIf Not TypeOf ctrl Is Form And Not ctrl.Parent Is Nothing Then
                Return CType(FindCurrentValue(ctrl.Parent, htHelpOffLineFormat, HelpProperty.htHelpFormatOffLine), HelpInfoFormats)
            Else
                Return Me._OffLineFormatDefault
            End If
        Else
            Return Me._OffLineFormatDefault
        End If
    End Function
    Public Sub SetHelpOffLineFormat(ByVal ctrl As Control, ByVal value As HelpInfoFormats)
        If value = HelpInfoFormats.Inherit Then
            If Not htHelpOffLineFormat Is Nothing Then
                If htHelpOffLineFormat.Contains(ctrl) Then htHelpOffLineFormat.Remove(ctrl)
            End If
        Else
            If htHelpOffLineFormat Is Nothing Then htHelpOffLineFormat = New Hashtable
            If Not htHelpOffLineFormat.Contains(ctrl) Then
                htHelpOffLineFormat.Add(ctrl, value)
            Else
                htHelpOffLineFormat.Item(ctrl) = value
            End If
        End If
    End Sub

    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("Specify the help navigator mode required for help on this control."), _
    DefaultValue(GetType(HelpContext), "Inherit")> _
    Public Function GetHelpNavigator(ByVal ctrl As Control) As HelpContext
        If Not ctrl Is Nothing Then
            If Not htHelpNavigator Is Nothing AndAlso htHelpNavigator.Contains(ctrl) Then
                Return CType(htHelpNavigator.Item(ctrl), HelpContext)
            ElseIf Not TypeOf ctrl Is Form And Not ctrl.Parent Is Nothing Then
                ' With no navigator set anywhere yet, the walk yields "2". A child control then
                ' reads TableOfContents, while a Form in the same state reads Inherit.
                Return CType(FindCurrentValue(ctrl.Parent, htHelpNavigator, HelpProperty.htHelpNavigator), HelpContext)
            Else
                Return HelpContext.Inherit
            End If
        Else
            Return HelpContext.Inherit
        End If
    End Function
    Public Sub SetHelpNavigator(ByVal ctrl As Control, ByVal value As HelpContext)
        If value = HelpContext.Inherit Then
            If Not htHelpNavigator Is Nothing Then
                If htHelpNavigator.Contains(ctrl) Then htHelpNavigator.Remove(ctrl)
            End If
        Else
            If htHelpNavigator Is Nothing Then htHelpNavigator = New Hashtable
            If Not htHelpNavigator.Contains(ctrl) Then
                htHelpNavigator.Add(ctrl, value)
            Else
                htHelpNavigator.Item(ctrl) = CType(value, HelpContext)
            End If
        End If
    End Sub

    <CategoryAttribute("Help Provider"), _
    DescriptionAttribute("Specify the help topic number to be used if your Navigator type is set to Topic. 0 Indicates no topic is assigned, so, the help system will attempt to use the closest topic in the heirarchy of controls.  Only used if the HelpNavigator property is set to 'Context'."), _
    DefaultValue(0)> _
    Public Function GetHelpTopicNum(ByVal ctrl As Control) As Integer
        If Not ctrl Is Nothing Then
            If Not htHelpTopicNum Is Nothing AndAlso htHelpTopicNum.Contains(ctrl) Then
                Return CInt(htHelpTopicNum.Item(ctrl))
            ElseIf Not TypeOf ctrl Is Form And Not ctrl.Parent Is Nothing Then
                ' A topic found on a parent is reused, so a control with no topic of its own gets
                ' its nearest ancestor's topic.
                Return CInt(FindCurrentValue(ctrl.Parent, htHelpTopicNum, HelpProperty.htHelpTopicNum))
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    Public Sub SetHelpTopicNum(ByVal ctrl As Control, ByVal value As Integer)
        ' Zero is the no-topic value, so setting 0 removes the entry and the control inherits the
        ' nearest ancestor's topic again.
        If value = 0 Then
            If Not htHelpTopicNum Is Nothing Then
                If htHelpTopicNum.Contains(ctrl) Then htHelpTopicNum.Remove(ctrl)
            End If
        Else
            If htHelpTopicNum Is Nothing Then htHelpTopicNum = New Hashtable
            If Not htHelpTopicNum.Contains(ctrl) Then
                htHelpTopicNum.Add(ctrl, value)
            Else
                htHelpTopicNum.Item(ctrl) = CInt(value)
            End If
        End If
    End Sub
#End Region

End Class
