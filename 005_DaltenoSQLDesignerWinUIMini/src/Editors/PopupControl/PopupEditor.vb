' A read-only text box with a combo button that owns a PopupFormBase and shows it as an owned
' drop-down form just below itself. DisplayMember, ValueMember and DataSource are cached here and
' copied into the popup when it is attached. Value writes go to the cache and to any attached
' popup, so properties can be set before or after PopupControl. Opening and closing both go
' through OnDropDown and OnCloseUp, which raise cancellable events; closing also requires the
' popup's DoValidation to pass before the text box takes the popup's DisplayValue. Escape and
' Return are handed to derived classes through the two abstract requests, and any other key opens
' the drop-down.
Imports System.ComponentModel

Namespace Editors.PopupControl

    <ToolboxItem(False)> _
    Public MustInherit Class PopupEditor
        Inherits System.Windows.Forms.Control
        Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditorHasDataSource

        ''' <summary>
        ''' DropDown is raised before the popup is shown and CloseUp before it is hidden; setting
        ''' Cancel in either handler stops that step.
        ''' </summary>
        Public Event DropDown As System.ComponentModel.CancelEventHandler
        Public Event CloseUp As System.ComponentModel.CancelEventHandler

        Public Event PopupControlChanged As System.EventHandler

        Private _popup As PopupFormBase
        ''' <summary>
        ''' _popupState records whether this editor treats the drop-down as open; IsDropDownShown
        ''' compares against it rather than against Visible.
        ''' </summary>
        Private _popupState As Boolean
        ''' <summary>
        ''' Set while the popup's own Hiding event is being handled, so OnCloseUp updates the text
        ''' without hiding the popup a second time.
        ''' </summary>
        Private _PopupIsClosing As Boolean

        Private _displayMember As String
        Private _valueMember As String

        ''' <summary>
        ''' These cached values stand in for the popup's values while none is attached.
        ''' </summary>
        Private _datasource As Object
        Private _value As Object

        Public Sub New()
            MyBase.New()
            InitControls()

            ' The text box is read-only because text comes only from the popup; the Window back
            ' colour keeps it from looking like a disabled field.
            Me.textEditor.ReadOnly = True
            Me.textEditor.BackColor = System.Drawing.SystemColors.Window
        End Sub

        ''' <summary>
        ''' Called from the text box's KeyDown for Escape and Return, so derived editors decide what
        ''' cancelling or finishing an edit means.
        ''' </summary>
        Protected MustOverride Sub CancelEditRequested()
        Protected MustOverride Sub EndEditRequested()

        Private Sub dropBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dropBtn.Click
            ShowDropDown()
        End Sub

        Public Sub ShowDropDown()
            OnDropDown(New System.ComponentModel.CancelEventArgs(False))
        End Sub

        Public Sub HideDropDown()
            OnCloseUp(New System.ComponentModel.CancelEventArgs(False))
        End Sub

        Public Property PopupControl() As PopupFormBase
            Get
                Return Me._popup
            End Get
            Set(ByVal Value As PopupFormBase)
                ' Assigning the same popup again does nothing, which avoids subscribing its events
                ' twice and raising PopupControlChanged needlessly.
                If Me._popup Is Value Then
                    Exit Property
                End If
                ' A replaced popup is unsubscribed and stripped of its members, data source and
                ' back-reference; with PopupEditor cleared, its DefWndProc no longer closes this
                ' editor's drop-down.
                If Not Me._popup Is Nothing Then
                    RemoveHandler _popup.Hiding, AddressOf PopupHiding
                    RemoveHandler _popup.VisibleChanged, AddressOf PopupVisibleChanged
                    RemoveHandler _popup.ChangeDisplayValue, AddressOf ChangeDisplayValue

                    With _popup
                        .DisplayMember = String.Empty
                        .ValueMember = String.Empty
                        .DataSource = Nothing
                        .PopupEditor = Nothing
                    End With
                End If
                Me._popup = Value
                If Not Value Is Nothing Then
                    AddHandler _popup.Hiding, AddressOf PopupHiding
                    AddHandler _popup.VisibleChanged, AddressOf PopupVisibleChanged
                    AddHandler _popup.ChangeDisplayValue, AddressOf ChangeDisplayValue

                    ' PopupEditor and the member names are set before DataSource because a popup
                    ' such as MultiSelectList reads dispMember and valMember while binding its
                    ' data source.
                    With _popup
                        .PopupEditor = Me
                        .DisplayMember = Me._displayMember
                        .ValueMember = Me._valueMember
                        .DataSource = Me._datasource
                    End With
                End If
                OnPopupControlChanged(New System.EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' The getter reads the popup's Visible and needs a popup attached; the setter only acts
        ''' when the requested state differs from _popupState, routing through the same paths as the
        ''' button and the close logic.
        ''' </summary>
        Public Property IsDropDownShown() As Boolean
            Get
                Return Me._popup.Visible
            End Get
            Set(ByVal Value As Boolean)
                If Value <> Me._popupState Then
                    If Value Then
                        ShowDropDown()
                    Else
                        HideDropDown()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Reads prefer the attached popup; writes go to both the popup and the cache, so the cache
        ''' still holds the last value set if the popup is later removed.
        ''' </summary>
        Public Property Value() As Object
            Get
                If Me._popup Is Nothing Then
                    Return Me._value
                Else
                    Return Me._popup.Value
                End If
            End Get
            Set(ByVal Value As Object)
                If Not Me._popup Is Nothing Then
                    Me._popup.Value = Value
                    Me._value = Value
                Else
                    Me._value = Value
                End If
            End Set
        End Property

        Public Overridable Property DataSource() As Object Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditorHasDataSource.DataSource
            Get
                If Me._popup Is Nothing Then
                    Return Me._datasource
                Else
                    Return Me._popup.DataSource
                End If
            End Get
            Set(ByVal Value As Object)
                If Not Me._popup Is Nothing Then
                    Me._popup.DataSource = Value
                    Me._datasource = Value
                Else
                    Me._datasource = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Without a popup there is no display text, so Nothing is returned.
        ''' </summary>
        Public ReadOnly Property DisplayValue() As String
            Get
                If Me._popup Is Nothing Then
                    Return Nothing
                Else
                    Return Me._popup.DisplayValue
                End If
            End Get
        End Property

        Public Overridable Property DisplayMember() As String Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditorHasDataSource.DisplayMember
            Get
                Return _displayMember
            End Get
            Set(ByVal Value As String)

                If Me._popup Is Nothing Then
                    _displayMember = Value
                Else
                    Me._popup.DisplayMember = Value
                    _displayMember = Value
                End If
            End Set
        End Property

        Public Overridable Property ValueMember() As String Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditorHasDataSource.ValueMember
            Get
                Return _valueMember
            End Get
            Set(ByVal Value As String)
                If Me._popup Is Nothing Then
                    _valueMember = Value
                Else
                    Me._popup.ValueMember = Value
                    _valueMember = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Keeps _popupState in step with the popup's visibility whatever caused the change,
        ''' including the popup hiding itself.
        ''' </summary>
        Friend Sub PopupVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Me._popupState = Me._popup.Visible
        End Sub

        ''' <summary>
        ''' Routes a Hiding raised by the popup through OnCloseUp so that CloseUp listeners and the
        ''' text update still run, while _PopupIsClosing stops OnCloseUp from calling
        ''' HideDropDownInternal on a popup that is already hiding.
        ''' </summary>
        Friend Sub PopupHiding(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            'Protect from re-entrant calls back
            _PopupIsClosing = True
            Me.OnCloseUp(e)
            _PopupIsClosing = False
            Me._popupState = True
        End Sub

        ''' <summary>
        ''' Mirrors each display-text change the popup reports, so the text box follows edits while
        ''' the drop-down is still open.
        ''' </summary>
        Friend Sub ChangeDisplayValue(ByVal sender As Object, ByVal e As Common.ValueEventArgs)
            textEditor.Text = e.Value
        End Sub

        ''' <summary>
        ''' Needs both a popup and a parent. Making the popup an owned form of the containing form
        ''' keeps it above that form. Left and Bottom are in the parent's client coordinates, so an
        ''' editor at Left 10 and Bottom 30 in a parent whose client origin is at screen point (100,
        ''' 200) places the popup at (110, 230).
        ''' </summary>
        Private Sub ShowDropDownInternal()
            If Me._popup IsNot Nothing AndAlso Me.Parent IsNot Nothing Then
                _popupState = True
                Dim pForm As Form = Me.FindForm
                If Not pForm Is Nothing Then pForm.AddOwnedForm(_popup)
                _popup.Location = Me.Parent.PointToScreen(New Point(Me.Left, Me.Bottom))
                _popup.Show()
                ' Sends the owning form the same message number that PopupFormBase.DefWndProc
                ' watches, but with wParam 1 instead of 0.
                If Not pForm Is Nothing Then FocusForm(pForm.Handle)
            End If
        End Sub

        Private Sub HideDropDownInternal()
            ' Hiding happens only if DoValidation passes, so a popup with invalid input stays
            ' open; ownership is removed before the form is hidden.
            If Not Me._popup Is Nothing AndAlso Not Me.Parent Is Nothing AndAlso Me._popup.DoValidation Then
                Me._popupState = False
                Dim pForm As Form = Me.FindForm
                If Not pForm Is Nothing Then
                    If Not Me._popup Is Nothing Then pForm.RemoveOwnedForm(_popup)
                End If
                Me._popup.Hide()
            End If
        End Sub

        ''' <summary>
        ''' Listeners can cancel the drop-down; otherwise the popup is shown only when a popup and a
        ''' parent exist.
        ''' </summary>
        Protected Friend Sub OnDropDown(ByVal e As System.ComponentModel.CancelEventArgs)
            RaiseEvent DropDown(Me, e)
            If Not e.Cancel Then
                ShowDropDownInternal()
            End If
        End Sub

        Protected Friend Sub OnCloseUp(ByVal e As System.ComponentModel.CancelEventArgs)
            ' Expects a popup to be attached. Validation is checked before CloseUp is raised, so
            ' listeners never see a close that the popup would refuse; the text box takes
            ' DisplayValue only when the close is not cancelled.
            If Me._popup.DoValidation Then
                RaiseEvent CloseUp(Me, e)
                If Not e.Cancel Then
                    Me.textEditor.Text = Me._popup.DisplayValue
                    If Not _PopupIsClosing Then
                        HideDropDownInternal()
                    End If
                End If
            End If
        End Sub

        Protected Friend Sub OnPopupControlChanged(ByVal e As System.EventArgs)
            RaiseEvent PopupControlChanged(Me, e)
        End Sub

        ''' <summary>
        ''' Gives derived code a way to send the containing form the same wParam 1 message used
        ''' after showing the drop-down.
        ''' </summary>
        Protected Friend Sub FocusParentForm()
            Dim mForm As Form = Me.FindForm
            If Not mForm Is Nothing Then
                Me.FocusForm(mForm.Handle)
            End If
        End Sub

#Region "Handle Focus"
        ''' <summary>
        ''' Win32 SendMessage from user32, used only by FocusForm.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32.dll")> _
        Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As UInt32, ByVal lParam As UInt32) As Integer
        End Function

        Private Sub FocusForm(ByVal FormHandle As IntPtr)
            SendMessage(FormHandle, &H86, UInt32.Parse("1"), UInt32.Parse("0"))
        End Sub

        ''' <summary>
        ''' Focus moving from this control into its own text box is not reported as lost focus; the
        ''' text box's LostFocus is forwarded below, so loss is reported once focus leaves the text
        ''' box.
        ''' </summary>
        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            If Me.textEditor.Focused Then Exit Sub
            MyBase.OnLostFocus(e)
        End Sub

        ''' <summary>
        ''' The height is always forced to 20, whatever height is requested; x, y and width pass
        ''' through.
        ''' </summary>
        Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
            MyBase.SetBoundsCore(x, y, width, 20, specified)
        End Sub

        Private Sub textEditor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textEditor.LostFocus
            Me.OnLostFocus(e)
        End Sub

        ''' <summary>
        ''' Focus given to the control is passed straight to the inner text box.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            Me.textEditor.Focus()
        End Sub

#End Region

        ''' <summary>
        ''' Escape and Return become cancel and end requests for the derived class; every other key,
        ''' including arrows and letters, opens the drop-down, and all keys are marked handled
        ''' because the text box is read-only.
        ''' </summary>
        Private Sub textEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles textEditor.KeyDown
            If e.KeyCode = Keys.Escape Then
                Me.CancelEditRequested()
                e.Handled = True
                Exit Sub
            End If
            If e.KeyCode = Keys.Return Then
                Me.EndEditRequested()
                e.Handled = True
                Exit Sub
            End If
            Me.ShowDropDown()
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Draws the standard combo drop-down arrow, shown pushed while the mouse button is held
        ''' down on it.
        ''' </summary>
        <ToolboxItem(False)> _
        Public Class ComboButton
            Inherits System.Windows.Forms.Control

            Public Sub New()
                Me.InitializeComponent()
            End Sub

#Region "Draw Button"
            Private _mousedown As Boolean
            Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
                Dim rect As Rectangle = Me.ClientRectangle
                If _mousedown Then
                    ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Pushed)
                Else
                    ControlPaint.DrawComboButton(e.Graphics, rect, ButtonState.Normal)
                End If
                MyBase.OnPaint(e)
            End Sub

            ''' <summary>
            ''' Repaints on resize because the arrow is drawn to fill the whole client rectangle.
            ''' </summary>
            Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
                Me.Invalidate()
                MyBase.OnResize(e)
            End Sub

            Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
                Me._mousedown = True
                Me.Invalidate()
                MyBase.OnMouseDown(e)
            End Sub

            Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
                Me._mousedown = False
                Me.Invalidate()
                MyBase.OnMouseUp(e)
            End Sub

            Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
                MyBase.OnClick(e)
            End Sub
#End Region
        End Class
    End Class
End Namespace
