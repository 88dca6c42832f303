' A form base for drop-down content that a PopupEditor hosts. Derived forms override the value,
' display and data members and DoValidation, and report text changes through UpdateDisplayValue,
' which raises ChangeDisplayValue for the attached editor. The editor sets PopupEditor when it
' attaches the form. While that reference is set and PreventClose is false, receiving message &H86
' with wParam 0 asks the editor to close the drop-down.
Imports System.ComponentModel

Namespace Editors.PopupControl

    Public Class PopupFormBase

        Private _popupEditor As PopupEditor
        Private _preventClose As Boolean
        ''' <summary>
        ''' Kept protected so derived forms can read the member names directly, as MultiSelectList
        ''' does when binding its list.
        ''' </summary>
        Protected dispMember, valMember As String

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
            'when the popup is deactivated, close the drop down of the owning editor
            If _popupEditor IsNot Nothing Then
                ' Setting DialogResult and calling HideDropDown sends the close through the
                ' editor's OnCloseUp, so validation and CloseUp cancellation still apply; the
                ' message is passed on to the base handler in every case.
                If Not _preventClose Then
                    If m.Msg = &H86 Then
                        If m.WParam.ToInt32() = 0 Then
                            Me.DialogResult = DialogResult.OK
                            Me._popupEditor.HideDropDown()
                        End If
                    End If
                End If
            End If
            MyBase.DefWndProc(m)
        End Sub

        '---------- begin ICustomEdit interface -------------
        Public Overridable ReadOnly Property DisplayValue() As String
            Get
                ' Base defaults: no display text, no value and no data source, and the setters
                ' discard what they are given, so a derived form must override these to hold data.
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
        '---------- end ICustomEdit interface -------------


        Public Overridable Function DoValidation() As Boolean
            ' Returning False blocks OnCloseUp and HideDropDownInternal in the editor, keeping the
            ' popup open.
            Return True
        End Function

        ''' <summary>
        ''' The public entry point for derived forms; OnUpdateDisplayValue can be overridden to
        ''' change how the event is raised.
        ''' </summary>
        Public Sub UpdateDisplayValue(ByVal value As String)
            OnUpdateDisplayValue(value)
        End Sub

        'Components should make this propery true if they want to prevent the popup
        'from closing when it loses activation.
        Public Property PreventClose() As Boolean
            Get
                ' Read only by DefWndProc, so it blocks closing on deactivation alone; an explicit
                ' HideDropDown still closes the popup.
                Return Me._preventClose
            End Get
            Set(ByVal Value As Boolean)
                Me._preventClose = Value
            End Set
        End Property

        Public Overridable Property DisplayMember() As String
            Get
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


        Friend Property PopupEditor() As PopupEditor
            Get
                Return Me._popupEditor
            End Get
            Set(ByVal Value As PopupEditor)
                ' Set and cleared by PopupEditor.PopupControl; while Nothing, DefWndProc leaves
                ' deactivation alone.
                _popupEditor = Value
            End Set
        End Property

        ''' <summary>
        ''' Handled by the editor's PopupHiding, which runs OnCloseUp without hiding the popup
        ''' again.
        ''' </summary>
        Friend Event Hiding As System.ComponentModel.CancelEventHandler
        <Description("Informs the main control of a new display value")> _
        Public Event ChangeDisplayValue As Common.ValueEventHandler


        Protected Friend Overridable Sub OnUpdateDisplayValue(ByVal value As String)
            RaiseEvent ChangeDisplayValue(Me, New Common.ValueEventArgs(value))
        End Sub

    End Class
End Namespace
