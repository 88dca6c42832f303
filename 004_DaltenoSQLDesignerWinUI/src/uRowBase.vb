' A row control that lives in a uGroupBase on a uQueryPanel and picks its background from three
' sources: the group colour, the selected-row colour and the invalid colour. The Selected,
' ShowAsInvalid and BackColorIndex setters share the stored flags and index to decide which colour
' wins. Selecting a row closes the panel's active editor and makes it the panel's SelectedRow.
' GroupBaseObject must be set before Close, the Height setter or deselection, because each of
' these uses it.
Imports Dalteno.SQLDesigner.Engine.Common

<System.ComponentModel.ToolboxItem(False)> _
Partial Public Class uRowBase
    Inherits System.Windows.Forms.UserControl
    Implements IUIObject

#Region "  Variables  "
    ''' <summary>
    ''' Set only by the second constructor; while it is Nothing, BackColorIndex stores nothing and
    ''' SetBGInvalid changes no colour.
    ''' </summary>
    Protected DesignControl As uQueryPanel
    Private _linkCount As Integer
    Private _linkCollection As GenericCollection
    Private _groupBaseObject As uGroupBase
    Private _selected As Boolean
    Private _backcolorindex As ColorIndex
    Private _ShowAsInvalid As Boolean
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    Public Sub New(ByVal DesignControl As uQueryPanel)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.DesignControl = DesignControl
        _linkCollection = New GenericCollection()

        ' With user painting and double buffering inside WM_PAINT, repaints after a colour change
        ' are drawn in one pass, and transparent back colours are allowed.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    ''' <summary>
    ''' Runs the overridable Closing hook first, while the row is still in its group, and only then
    ''' removes it from the group's Rows.
    ''' </summary>
    Public Sub Close() Implements IUIObject.Close
        Closing()
        _groupBaseObject.Rows.Remove(Me)
    End Sub

    Protected Overridable Sub Closing()
    End Sub

#Region "Public Properties"
    Public Shadows Property Height() As Integer Implements IUIObject.Height
        Get
            Return MyBase.Height
        End Get
        Set(ByVal Value As Integer)
            MyBase.Height = Value
            ' The group lays itself out again after a height change.
            _groupBaseObject.DoResize()
        End Set
    End Property

    Property GroupBaseObject() As uGroupBase
        Get
            Return _groupBaseObject
        End Get
        Set(ByVal Value As uGroupBase)
            _groupBaseObject = Value
        End Set
    End Property

    Public Property BackColorIndex() As ColorIndex Implements IUIObject.BackColorIndex
        Get
            Return _backcolorindex
        End Get
        Set(ByVal Value As ColorIndex)
            ' With no panel the index is not stored either, so the getter keeps its old value.
            If DesignControl Is Nothing Then Exit Property
            _backcolorindex = Value
            ' The invalid colour wins over the group colour, but the index is still stored so it
            ' can be restored when the flag is cleared.
            If ShowAsInvalid Then
                SetBGInvalid()
                Exit Property
            End If

            ' Any value other than One, Two or Three leaves BackColor unchanged.
            Select Case Value
                Case ColorIndex.One
                    Me.BackColor = DesignControl.GroupColor1
                Case ColorIndex.Two
                    Me.BackColor = DesignControl.GroupColor2
                Case ColorIndex.Three
                    Me.BackColor = DesignControl.GroupColor3
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overridable Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal Value As Boolean)
            ' Only a change from unselected to selected closes the active editor, so setting True
            ' on a row that is already selected does not.
            If Value = True AndAlso _selected = False Then
                DesignControl.CloseActiveEditor(True)
            End If
            _selected = Value

            ' While selected, the selected-row colour wins even over the invalid colour. On
            ' deselection the invalid colour wins, otherwise the row takes the group's current
            ' BackColor rather than the colour from its index.
            If Value Then
                If Not DesignControl.SelectedRow Is Me Then
                    DesignControl.SelectedRow = Me
                End If

                'set backcolor of row
                Me.BackColor = DesignControl.SelectedRowColor
            Else 'setback to groupbase backcolor
                If ShowAsInvalid Then
                    SetBGInvalid()
                    Exit Property
                Else
                    Me.BackColor = _groupBaseObject.BackColor
                End If
            End If
        End Set
    End Property

    Public Property ShowAsInvalid() As Boolean Implements IUIObject.ShowAsInvalid
        Get
            Return _ShowAsInvalid
        End Get
        Set(ByVal Value As Boolean)
            ' The flag is stored before the colour update so that the BackColorIndex setter below
            ' sees it already cleared.
            _ShowAsInvalid = Value
            If Value Then
                SetBGInvalid()
            Else
                ' Re-assigning the stored index runs its setter again now that the invalid
                ' flag is cleared, which restores the group colour; a selected row takes the
                ' selected-row colour.
                Me.BackColorIndex = Me.BackColorIndex
                If _selected Then Me.BackColor = DesignControl.SelectedRowColor
            End If
        End Set
    End Property

#End Region

#Region "Private Methods"

    Private Sub SetBGInvalid()
        If Not DesignControl Is Nothing Then
            Me.BackColor = DesignControl.InvalidColor
        End If
    End Sub

#End Region

End Class
