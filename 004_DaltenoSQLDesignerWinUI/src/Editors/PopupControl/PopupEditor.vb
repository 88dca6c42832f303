Option Strict On
Option Explicit On 

Imports System.Windows.Forms
Imports Dalteno.SQLDesigner.WinUI.Editors.PopupControl
Imports Dalteno.SQLDesigner.Engine.Common
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace Editors.PopupControl
''' <summary>
''' The PopupEditor class allows you to edit a value in spot-on fashion using
''' a dropdown control to help set the value.
''' </summary>
<ToolboxItem(False)> Public MustInherit Class PopupEditor
    Inherits System.Windows.Forms.Control
    Implements ICustomEditorHasDataSource
    ''' <summary>
    ''' Used only by FocusForm, to send message 134 to the form that owns this editor.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As UInt32, ByVal lParam As UInt32) As Integer

    ''' <summary>
    ''' DropDown is raised before the popup is shown; setting Cancel keeps it hidden. CloseUp is
    ''' raised before it is hidden; setting Cancel keeps it open and leaves the text unchanged.
    ''' </summary>
    Public Event DropDown As CancelEventHandler
    Public Event CloseUp As CancelEventHandler
    Public Event PopupControlChanged As EventHandler
    Private _popup As PopupFormBase
    ''' <summary>
    ''' Last known popup visibility. IsDropDownShown's setter compares against this, not
    ''' _popup.Visible, to skip a redundant show or hide.
    ''' </summary>
    Private _popupState As Boolean
    ''' <summary>
    ''' True only while PopupHiding runs, so that OnCloseUp updates the text but does not hide a
    ''' popup that is already hiding.
    ''' </summary>
    Private _PopupIsClosing As Boolean
    ''' <summary>
    ''' These cached values are kept even with no popup assigned, so they can be pushed into a popup
    ''' assigned later.
    ''' </summary>
    Private _displayMember As String
    Private _valueMember As String
    Private _datasource As Object
    Private _value As Object
    Private components As System.ComponentModel.IContainer

    Public Sub New()

        Me.InitControls()
        ' The text changes only through the popup. The back colour is reset because a read-only
        ' TextBox otherwise takes the grey Control colour.
        Me.textEditor.ReadOnly = True
        Me.textEditor.BackColor = System.Drawing.SystemColors.Window

    End Sub

    ' Control initialization
    Private Sub InitControls()

        Me.pnlBorder = New System.Windows.Forms.Panel
        Me.textEditor = New System.Windows.Forms.TextBox
        Me.dropBtn = New ComboButton
        Me.pnlBorder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBorder
        '
        Me.pnlBorder.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBorder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBorder.Controls.Add(Me.textEditor)
        Me.pnlBorder.Controls.Add(Me.dropBtn)
        Me.pnlBorder.Dock = System.Windows.Forms.DockStyle.Fill
        ' Insets the text box 2 pixels from the left edge of the 3D border.
        Me.pnlBorder.DockPadding.Left = 2
        Me.pnlBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlBorder.Name = "pnlBorder"
        Me.pnlBorder.Size = New System.Drawing.Size(200, 20)
        Me.pnlBorder.TabStop = False
        '
        'textEditor
        '
        Me.textEditor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.textEditor.Dock = System.Windows.Forms.DockStyle.Top
        Me.textEditor.Location = New System.Drawing.Point(2, 0)
        Me.textEditor.Name = "textEditor"
        Me.textEditor.Size = New System.Drawing.Size(178, 13)
        Me.textEditor.TabIndex = 0
        Me.textEditor.Text = ""
        '
        'dropBtn
        '
        Me.dropBtn.Dock = System.Windows.Forms.DockStyle.Right
        Me.dropBtn.Location = New System.Drawing.Point(180, 0)
        Me.dropBtn.Name = "dropBtn"
        Me.dropBtn.Size = New System.Drawing.Size(16, 16)
        Me.TabStop = False
        Me.TabStop = True
        '
        'PopupEditor
        '
        Me.Controls.Add(Me.pnlBorder)
        Me.Name = "PopupEditor"
        ' SetBoundsCore forces the height to 20 whatever the caller asks, matching the 20-pixel
        ' panel.
        Me.Size = New System.Drawing.Size(200, 20)
        Me.pnlBorder.ResumeLayout(False)
        Me.ResumeLayout(False)


    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlBorder As System.Windows.Forms.Panel
    Friend WithEvents textEditor As System.Windows.Forms.TextBox

    Friend WithEvents dropBtn As ComboButton

    Private Sub dropBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dropBtn.Click
        Me.ShowDropDown()
    End Sub

    ''' <summary>
    ''' Open the DropDown Popup control
    ''' </summary>
    Public Sub ShowDropDown()
        Me.OnDropDown(New CancelEventArgs(False))
    End Sub

    ''' <summary>
    ''' Close the DropDOwn Popup control
    ''' </summary>
    Public Sub HideDropDown()
        Me.OnCloseUp(New CancelEventArgs(False))
    End Sub


    ''' <summary>
    ''' Set or return the PopupFormBase derived class used 
    ''' with this control.
    ''' </summary>
    Public Property PopupControl() As PopupFormBase
        Get
            Return _popup
        End Get
        Set(ByVal Value As PopupFormBase)
            ' Assigning the same instance again does nothing and raises no PopupControlChanged.
            If (Not _popup Is Value) Then

                ' Cleanup old popupcontrol if there is one
                If Not _popup Is Nothing Then
                    ' Detaching the old popup means it no longer drives this editor's text or
                    ' state. Its members are cleared so it keeps no reference to the data source
                    ' or to this editor.
                    RemoveHandler _popup.Hiding, AddressOf PopupHiding
                    RemoveHandler _popup.VisibleChanged, AddressOf Me.PopupVisibleChanged
                    RemoveHandler _popup.ChangeDisplayValue, AddressOf Me.ChangeDisplayValue

                    With _popup
                        .DisplayMember = ""
                        .ValueMember = ""
                        .DataSource = Nothing
                        .PopupEditor = Nothing
                    End With
                End If

                ' Set new popup
                _popup = Value

                ' Setup events and properties on the new popup control
                If Not Value Is Nothing Then
                    ' The editor is set first, and the members before DataSource, so a popup that
                    ' binds when DataSource is set already sees DisplayMember and ValueMember.
                    AddHandler _popup.Hiding, AddressOf PopupHiding
                    AddHandler _popup.VisibleChanged, AddressOf Me.PopupVisibleChanged
                    AddHandler _popup.ChangeDisplayValue, AddressOf Me.ChangeDisplayValue
                    With _popup
                        .PopupEditor = Me
                        .DisplayMember = Me._displayMember
                        .ValueMember = Me._valueMember
                        .DataSource = Me._datasource
                    End With
                End If
                ' Raised both when a popup is attached and when it is cleared to Nothing.
                Me.OnPopupControlChanged(New System.EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows and hides the DropDown control
    ''' </summary>
    Public Property IsDropDownShown() As Boolean
        Get
            Return _popup.Visible
        End Get
        Set(ByVal Value As Boolean)

            If Value = _popupState Then
                Exit Property
            End If
            If Value = True Then
                Me.ShowDropDown()
            Else
                Me.HideDropDown()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Value
    ''' </summary>
    Public Property Value() As Object
        Get
            ' While a popup is assigned, its Value is authoritative. _value is returned only when
            ' there is none.
            If _popup Is Nothing Then
                Return _value
            Else
                Return _popup.Value
            End If
        End Get

        Set(ByVal Value As Object)
            If Not _popup Is Nothing Then
                _popup.Value = Value
                _value = Value
            Else
                _value = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return the DataSource or set the DataSource for the control
    ''' </summary>
    ''' <remarks>
    ''' This is also the DATASOURCE for the popup control, you cannot 
    ''' set the popupcontrol's datasource separately from this property, if one
    ''' is set the other isnt
    ''' </remarks>
    Public Overridable Property DataSource() As Object Implements ICustomEditorHasDataSource.DataSource
        Get
            ' Same pattern as Value: the popup's copy wins while one is assigned.
            If _popup Is Nothing Then
                Return _datasource
            Else
                Return _popup.DataSource
            End If
        End Get

        Set(ByVal Value As Object)
            If Not _popup Is Nothing Then
                _popup.DataSource = Value
                _datasource = Value
            Else
                _datasource = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the display value of the popup control
    ''' </summary>
    Public ReadOnly Property DisplayValue() As String
        Get
            ' Returns Nothing, not an empty string, when no popup is assigned.
            If _popup Is Nothing Then
                Return Nothing
            Else
                Return _popup.DisplayValue
            End If
        End Get

    End Property
    ''' <summary>
    ''' Return or set the DisplayMember
    ''' </summary>
    Public Overridable Property DisplayMember() As String Implements ICustomEditorHasDataSource.DisplayMember
        Get
            Return _displayMember
        End Get
        Set(ByVal Value As String)
            If Not _popup Is Nothing Then
                _popup.DisplayMember = Value
                _displayMember = Value
            Else
                _displayMember = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Return or set the ValueMember
    ''' </summary>
    Public Overridable Property ValueMember() As String Implements ICustomEditorHasDataSource.ValueMember
        Get
            Return _valueMember
        End Get
        Set(ByVal Value As String)
            If Not _popup Is Nothing Then
                _popup.ValueMember = Value
                _valueMember = Value
            Else
                _valueMember = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Record the actual visible state of the drop down control
    ''' </summary>
    Friend Sub PopupVisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Keeps _popupState in step with the real visibility, whatever caused the change.
        _popupState = Me._popup.Visible
    End Sub

    ''' <summary>
    ''' The flag makes OnCloseUp raise CloseUp and refresh the text without calling
    ''' HideDropDownInternal again. A Cancel set by CloseUp handlers flows back through e to the
    ''' code that raised Hiding.
    ''' </summary>
    Friend Sub PopupHiding(ByVal sender As Object, ByVal e As CancelEventArgs)
        ' we are (already) hiding the popup
        _PopupIsClosing = True
        Me.OnCloseUp(e)
        _PopupIsClosing = False
        _popupState = True
    End Sub

    ''' <summary>
    ''' Fires when the popup control wants the textBox to change
    ''' </summary>
    Friend Sub ChangeDisplayValue(ByVal sender As Object, ByVal e As Common.ValueEventArgs)
        ' Updates the text while the popup stays open.
        Me.textEditor.Text = e.Value
    End Sub

    ''' <summary>
    ''' Displays the DropDown popup
    ''' </summary>
    Private Sub ShowDropDownInternal()
        ' With no popup or no parent, nothing is shown; the position below needs Parent.
        If Not _popup Is Nothing AndAlso Not Parent Is Nothing Then
            _popupState = True
            ' add the drop down to the owned forms collection, this will allow the click to focus the entire application
            Dim r As Form = Me.FindForm
            If Not r Is Nothing Then
                r.AddOwnedForm(_popup)
            End If
            ' Left and Bottom are in the parent's client coordinates, so the popup's top-left sits
            ' at the editor's bottom-left. Example: editor at Left 10, Top 30, height 20 gives
            ' Bottom 50, so the popup opens at the screen point of (10, 50) in the parent.
            _popup.Location = Parent.PointToScreen(New System.Drawing.Point(Left, Bottom))
            _popup.Show()
            If Not r Is Nothing Then
                ' Showing the popup activates it. This sends the owner form message 134 with
                ' wParam 1, per FocusForm's summary.
                Me.FocusForm(r.Handle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the DropDown popup
    ''' </summary>
    Private Sub HideDropDownInternal()
        If Not _popup Is Nothing AndAlso Not Parent Is Nothing Then
            ' When the popup refuses validation, it stays open and _popupState is left unchanged.
            If _popup.DoValidation = True Then
                _popupState = False
                Dim f As Form = Me.FindForm
                If Not f Is Nothing AndAlso Not _popup Is Nothing Then
                    f.RemoveOwnedForm(_popup)
                End If
                _popup.Hide()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Opens and displays the PopupControl
    ''' </summary>
    Protected Friend Sub OnDropDown(ByVal e As CancelEventArgs)
        ' DropDown is raised even when ShowDropDownInternal will then show nothing.
        RaiseEvent DropDown(Me, e)
        If e.Cancel = False Then
            Me.ShowDropDownInternal()
        End If
    End Sub

    ''' <summary>
    ''' Closes the PopupControl
    ''' </summary>
    Protected Friend Sub OnCloseUp(ByVal e As CancelEventArgs)

        ' When the popup refuses validation, CloseUp is not raised and the text is not refreshed.
        If _popup Is Nothing OrElse _popup.DoValidation = False Then
            Exit Sub
        End If

        RaiseEvent CloseUp(Me, e)
        If e.Cancel = False Then
            ' The text is refreshed on every accepted close-up, including the PopupHiding path.
            Me.textEditor.Text = _popup.DisplayValue
            If _PopupIsClosing = False Then
                Me.HideDropDownInternal()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires when popup changes
    ''' </summary>
    Protected Friend Sub OnPopupControlChanged(ByVal e As EventArgs)
        RaiseEvent PopupControlChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Focuses the parent form of this control
    ''' </summary>
    Protected Friend Sub FocusParentForm()
        Dim f As Form = Me.FindForm()
        If Not f Is Nothing Then
            FocusForm(f.Handle)
        End If
    End Sub

    ''' <summary>
    ''' Cretaes the effect of focusing the main form, from the 
    ''' dropdown popup control
    ''' </summary>
    ''' <param name="FormHandle">Must pass this edittextbox control's parent's form's handle</param>
    Private Sub FocusForm(ByVal FormHandle As IntPtr)
        ' 134 is the same number that PopupFormBase.DefWndProc checks as &H86. That check acts
        ' only when wParam is 0, so this call, with wParam 1, does not close the popup.
        ' Mono has no user32.dll, and there the window manager draws the owner's frame, so the
        ' cue is not needed.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Exit Sub
        SendMessage(FormHandle, 134, UInt32.Parse("1"), UInt32.Parse("0"))
    End Sub


    ''' <summary>
    ''' Watch for focus changes, and hide Dropdowncontrol if focus is OUT of this control
    ''' </summary>
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        ' Focus moving into the inner text box is not reported as this control losing focus.
        ' textEditor_LostFocus routes here, and by then Focused is False, so the base raises
        ' LostFocus.
        If Me.textEditor.Focused = False Then
            MyBase.OnLostFocus(e)
        End If
    End Sub

    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        MyBase.SetBoundsCore(x, y, width, 20, specified)
    End Sub

    Private Sub textEditor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textEditor.LostFocus
        Me.OnLostFocus(e)
    End Sub

    ''' <summary>
    ''' focus the texteditor, not the container 
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' Focus is forwarded so keystrokes reach textEditor_KeyDown.
        Me.textEditor.Focus()
    End Sub

    Private Sub textEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles textEditor.KeyDown
        If e.KeyCode = Keys.Escape Then
            CancelEditRequested()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Enter Then
            EndEditRequested()
            e.Handled = True
        Else
            ' Any key other than Escape or Enter opens the popup and is swallowed; the text box is
            ' read-only anyway.
            Me.ShowDropDown()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Derived editors decide what cancelling or ending the edit means.
    ''' </summary>
    Protected MustOverride Sub CancelEditRequested()
    Protected MustOverride Sub EndEditRequested()

    <ToolboxItem(False)> Public Class ComboButton
        Inherits Control

        Private components As System.ComponentModel.IContainer
        Private _mousedown As Boolean

        Public Sub New()
            InitializeComponent()
            ' Like a combo's button, a click leaves the focus in the text box. Mono would
            ' otherwise move it here, ending the edit while the click is still handled.
            SetStyle(ControlStyles.Selectable, False)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

#Region " Windows Form Designer generated code "

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

            Me.Name = "UserControl2"
            Me.Size = New System.Drawing.Size(32, 24)

        End Sub

#End Region

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

            Dim r As Rectangle = Me.ClientRectangle

            ' _mousedown is toggled by the mouse handlers, which invalidate so the pushed state is
            ' repainted.
            If (_mousedown) Then
                System.Windows.Forms.ControlPaint.DrawComboButton(e.Graphics, r, ButtonState.Pushed)
            Else
                System.Windows.Forms.ControlPaint.DrawComboButton(e.Graphics, r, ButtonState.Normal)
            End If

            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
            ' The combo glyph fills the whole client rectangle, so it must be redrawn at the new
            ' size.
            Me.Invalidate()
            MyBase.OnResize(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            _mousedown = True
            Me.Invalidate()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            _mousedown = False
            Me.Invalidate()
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            MyBase.OnClick(e)
        End Sub

    End Class

End Class
End Namespace
