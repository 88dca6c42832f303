Imports Dalteno.SQLDesigner.Engine

'This property window can show any set of properties.
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.PropertyGrid))> _
Public Class uPropertyWindow
    'Where to store the pixel width of the property window while it is expanded
    Dim _ExpandedWidth As Integer

    'Is the form auto expand?
    Dim _AutoExpand As Boolean

    Dim _MouseOver As Boolean

    'Notes for current condition of auto expanding
    Dim _foldUnfold As Boolean
    'Stores PropertyBag associated to PropertyGrid
    Dim _schemaPropertyBag As cSchemaPropertyBag

    'So we dont handle changes until we have finished loading the control
    Dim _controlLoaded As Boolean

    'Splitter control added when we add this window to a control.
    Private SplitterControl As Splitter

    'Add an instance of the properties window to a control. Uses autodocking to
    'fit the properties window to a docking point.
    Public Shared Function AddInstanceTo(ByVal ctrl As Control) As uPropertyWindow
        'Dont add two instances.
        For Each cntrl As Control In ctrl.Controls
            If TypeOf cntrl Is uPropertyWindow Then
                ' Only one property window is allowed per container.
                Throw New Exception(String.Format("A property window already exists on the control '{0}'", ctrl.Name))
            End If
        Next

        'dock it to the right
        Dim ob As New uPropertyWindow
        ctrl.Controls.Add(ob)
        ob.Dock = DockStyle.Right

        'Add a splitter
        ob.SplitterControl = New Splitter
        ctrl.Controls.Add(ob.SplitterControl)
        ob.SplitterControl.Dock = DockStyle.Right
        ' Docking handles the back of the z-order first, so sending the splitter back and then the
        ' window makes the window take the outer right edge and puts the splitter on its inner
        ' side.
        ob.SplitterControl.SendToBack()

        'Put at the back of the z-order (so it sits behing the editor windows.
        ob.SendToBack()
        Return ob

    End Function

    'Removes an instance of the property window from a control
    Public Sub RemoveInstanceFrom(ByVal ctrl As Control)
        ' Each removal is checked first, so calling this twice does nothing more.
        If ctrl.Controls.Contains(Me) Then ctrl.Controls.Remove(Me)
        If ctrl.Controls.Contains(SplitterControl) Then ctrl.Controls.Remove(SplitterControl)
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub


    <System.ComponentModel.Browsable(False)> Public Property SchemaPropertyBag() As cSchemaPropertyBag
        Get
            If _schemaPropertyBag Is Nothing Then
                ' Created on first read and linked back to this window. A bag set through the
                ' setter is not linked.
                _schemaPropertyBag = New cSchemaPropertyBag
                _schemaPropertyBag.PropertyWindow = Me
            End If
            Return _schemaPropertyBag
        End Get
        Set(ByVal value As cSchemaPropertyBag)
            _schemaPropertyBag = value
        End Set
    End Property

    'Property grid control (Not browsable, so its properties won't be shown in the property grid.)
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property PropertyGrid() As System.Windows.Forms.PropertyGrid
        Get
            Return PropGrid
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public ReadOnly Property Caption() As System.Windows.Forms.Label
        Get
            Return lbl_Caption
        End Get
    End Property

    'Show the pin button
    <System.ComponentModel.DefaultValue(True), System.ComponentModel.Description("Show or hide the icon to pin the window.")> _
    Public Property ShowPinButton() As Boolean
        Get
            Return pic_pin.Visible
        End Get
        Set(ByVal Value As Boolean)
            pic_pin.Visible = Value
        End Set
    End Property

    'Show the captions' icon
    <System.ComponentModel.DefaultValue(True), System.ComponentModel.Description("Show or hide the icon to the left of the caption.")> _
    Public Property ShowPropertyIcon() As Boolean
        Get
            Return pic_CaptionPic.Visible
        End Get
        Set(ByVal Value As Boolean)
            pic_CaptionPic.Visible = Value
        End Set
    End Property

    'Show the whole caption, not just the text
    <System.ComponentModel.DefaultValue(True), System.ComponentModel.Description("Show or hide the caption bar.")> _
    <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
      Public Property ShowCaption() As Boolean
        Get
            Return pnl_FullCaption.Visible
        End Get
        Set(ByVal Value As Boolean)
            pnl_FullCaption.Visible = Value
        End Set
    End Property

    Public Sub SetSelectedObject(ByVal Caption As String, ByVal Properties As PropertyBag)
        ' The parameter hides the Caption property, so Me is needed here.
        Me.Caption.Text = Caption
        PropertyGrid.SelectedObject = Properties

    End Sub

    Private Sub pic_pin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_pin.Click
        Contract()
    End Sub

    Private Sub pic_Unpinned_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Unpinned.Click
        Expand()
    End Sub

    Private Sub pic_Unpinned_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Unpinned.MouseEnter
        ' Hovering on the strip for 250 ms expands the panel.
        tmr_Expand.Enabled = True
    End Sub

    'Expand the window
    Sub Expand()

        'Note that we are expanding ourselves, so we ignore the size changed event.
        _foldUnfold = True
        pnl_Contents.Visible = True
        pnl_Unpinned.Visible = False
        Me.Width = _ExpandedWidth
        _foldUnfold = False
    End Sub

    'hide the window (the pin has popped out)
    Sub Contract()

        'Note that we are contracting ourselves, so we ignore the size changed event.
        _foldUnfold = True
        pnl_Contents.Visible = False
        pnl_Unpinned.Visible = True
        ' Folding to the strip's width keeps the contents hidden while the strip stays clickable.
        Me.Width = pnl_Unpinned.Width
        _foldUnfold = False

    End Sub

    ''' <summary>
    ''' SynchronizingObject is Me, so this runs on the UI thread. The timer repeats unless disabled,
    ''' so it is switched off after one expand.
    ''' </summary>
    Private Sub tmr_Expand_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmr_Expand.Elapsed
        Expand()
        tmr_Expand.Enabled = False
    End Sub


    Private Sub pic_Unpinned_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Unpinned.MouseLeave
        ' Leaving the strip before the interval elapses cancels the pending expand.
        tmr_Expand.Enabled = False
    End Sub

    Private Sub uPropertyWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If UISettings.HasInstance Then
            ' Prefixing "0" lets an empty or missing setting parse as 0 instead of failing, e.g.
            ' "" becomes "0" and "250" becomes "0250", which is 250.
            Dim retVal As Integer = CInt("0" & UISettings.GetSetting("PropertyWindowWidth"))
            ' A stored width of 30 or less counts as no saved width, so the panel opens at 200
            ' pixels.
            If retVal > 30 Then
                _ExpandedWidth = retVal
            Else
                _ExpandedWidth = 200
            End If

            Expand()


            ' Set only after the first Expand, so that resize is never written back. Without
            ' UISettings this stays False and widths are never saved.
            _controlLoaded = True
        Else
            _ExpandedWidth = Me.Width
        End If


    End Sub

    Private Sub uPropertyWindow_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        'save the expanded width
        If Not _foldUnfold AndAlso _controlLoaded Then
            'not just expanded or contracted
            If Me.Width > 30 AndAlso Me.Width <> CInt("0" & UISettings.GetSetting("PropertyWindowWidth")) Then
                UISettings.SetSetting("PropertyWindowWidth", CStr(Me.Width))
                _ExpandedWidth = Me.Width

            End If
        End If
    End Sub

   
End Class
