Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine.Common

Namespace Editors.PopupControl
''' <summary>
''' Popup forms derive from me, provided so as to generally inform the client
''' who may then get access to DisplayMember, ValueMember, Value, Setvalue, getDisplayValue, and DataSOurce
''' </summary>
Partial Public Class PopupFormBase
    Implements System.Windows.Forms.IMessageFilter

    ''' <summary>
    ''' Set by PopupEditor.PopupControl when this popup is attached, and cleared to Nothing when it
    ''' is detached.
    ''' </summary>
    Private _popupEditor As PopupEditor
    Private _preventClose As Boolean

    Protected dispMember As String
    Protected valMember As String

    Friend Event Hiding As CancelEventHandler
    <Description("Informs the main control of a new display value")> Public Event ChangeDisplayValue As Common.ValueEventHandler

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Required to catch the fact that the popup editor should disappear 
    ''' basically the same behaviour as a combo
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)

        ' With no editor attached, or PreventClose set, every message goes straight to the base
        ' and the popup never closes itself.
        If Me._popupEditor Is Nothing OrElse Me._preventClose = True Then
            GoTo jumpover
        End If

        ' Message &H86 (134) with wParam 0 is the cue to close, like a combo losing focus.
        If m.Msg = &H86 Then
            If m.WParam.ToInt32 = 0 Then
                ' HideDropDown goes through OnCloseUp, so DoValidation and CloseUp handlers can
                ' still keep the popup open after DialogResult is set.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                _popupEditor.HideDropDown()
            End If
        End If
jumpover:
        MyBase.DefWndProc(m)
    End Sub

    ''' <summary>
    ''' Mono's X11 driver sends no &amp;H86 when the popup loses activation (without a window manager,
    ''' no activation at all). There a click outside the popup and its editor closes it the same
    ''' way, before the click reaches its target.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            If Visible Then
                Application.AddMessageFilter(Me)
            Else
                Application.RemoveMessageFilter(Me)
                ' As the owner's activation does on Windows, focus goes back to the editor's text
                ' box, so that Enter or a click elsewhere ends the edit.
                If Me._popupEditor IsNot Nothing Then Me._popupEditor.textEditor.Focus()
            End If
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' &H201 and &H204 are WM_LBUTTONDOWN and WM_RBUTTONDOWN.
        If (m.Msg = &H201 OrElse m.Msg = &H204) AndAlso Me._popupEditor IsNot Nothing AndAlso Me._preventClose = False _
           AndAlso Not Bounds.Contains(MousePosition) AndAlso Not Me._popupEditor.RectangleToScreen(Me._popupEditor.ClientRectangle).Contains(MousePosition) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            _popupEditor.HideDropDown()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Base defaults are an empty display, a Nothing value, and an ignored data source; derived
    ''' forms override these.
    ''' </summary>
    Public Overridable ReadOnly Property DisplayValue() As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overridable Property Value() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    Public Overridable Property DataSource() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Returning False blocks closing in both PopupEditor.OnCloseUp and HideDropDownInternal.
    ''' </summary>
    Public Overridable Function DoValidation() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Send details of a new showing value
    ''' </summary>
    Public Sub UpdateDisplayValue(ByVal value As String)
        ' Raises ChangeDisplayValue, which PopupEditor copies into its text box.
        Me.OnUpdateDisplayValue(value)
    End Sub

    ''' <summary>
    ''' Set to true to prevent the popup from closing, call from container
    ''' </summary>
    Public Property PreventClose() As Boolean
        Get
            Return _preventClose
        End Get
        Set(ByVal value As Boolean)
            _preventClose = value
        End Set
    End Property

    ''' <summary>
    ''' For those wishing to popupate on demand rather than led candy, the 
    ''' container will set these two properties prior to display call.
    ''' </summary>
    Public Overridable Property DisplayMember() As String
        Get
            ' Plain storage: PopupEditor pushes its members here on attach and clears them to ""
            ' on detach.
            Return dispMember
        End Get
        Set(ByVal Value As String)
            dispMember = Value
        End Set
    End Property

    Public Overridable Property ValueMember() As String
        Get
            Return valMember
        End Get
        Set(ByVal Value As String)
            valMember = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by the container, so that derrived class can 
    ''' force the focus back to the main form
    ''' </summary>
    Friend Property PopupEditor() As PopupEditor
        Get
            Return _popupEditor
        End Get
        Set(ByVal value As PopupEditor)
            _popupEditor = value
        End Set
    End Property

    Protected Friend Overridable Sub OnUpdateDisplayValue(ByVal value As String)
        RaiseEvent ChangeDisplayValue(Me, New Common.ValueEventArgs(value))
    End Sub

End Class
End Namespace
