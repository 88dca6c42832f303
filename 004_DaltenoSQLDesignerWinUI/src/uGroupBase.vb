''' <summary>
''' A user control that shows a group of rows in a query design panel, keeping nested rows and
''' groups in an inner container panel. It is paired with an engine group object, which supplies the
''' parent UI and the height of the children. DoResize sets this control's height and then asks the
''' parent UI to resize, so a size change travels up through every nesting level. Colors come from
''' the design panel passed in at construction. Setting BackColorIndex picks one of three group
''' colors and gives the same index to the direct child rows.
''' </summary>
<System.ComponentModel.ToolboxItem(False)> _
Public Class uGroupBase
    Inherits UserControl
    Implements Engine.Common.IUIGroup, Engine.Common.IUIObject
#Region "Private member variables"

    Private _DesignControl As uQueryPanel
    Private _engine As Engine.Common.IEngineGroup
    Private _backcolorindex As Engine.Common.ColorIndex
#End Region

#Region "Add/Remove Rows"

    Public Sub New()
        ' Passes Nothing for both arguments, so the banner keeps its designer colors and the
        ' BackColorIndex setter returns without doing anything.
        Me.New(Nothing, Nothing)
    End Sub

    Public Sub New(ByVal engine As Engine.Common.IEngineGroup, ByVal DesignControl As uQueryPanel)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._engine = engine
        Me._DesignControl = DesignControl

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        ' Banner colors are copied only when a design panel is supplied.
        If Me._DesignControl IsNot Nothing Then
            Me.lnk_BannerText.BackColor = Me._DesignControl.BannerColor
            Me.lnk_BannerText.LinkColor = Me._DesignControl.BannerLinkColor
            Me.lnk_BannerText.ForeColor = Me._DesignControl.BannerTextColor
            Me.Panel1.BackColor = Me._DesignControl.BannerColor
            Me.Panel2.BackColor = Me._DesignControl.BannerColor
            Me.pnl_Banner.BackColor = Me._DesignControl.BannerColor
        End If
    End Sub

    Friend Sub SetSelectedRow(ByVal mousepoint As Point)
        ' The mouse point is in screen coordinates and is converted to the container's
        ' coordinates. GetChildAtPoint only finds direct children, so a nested group recurses with
        ' the same screen point. If nothing is under the point, neither branch runs.
        Dim childRow As Control = Me.RowsContainer.GetChildAtPoint(Me.RowsContainer.PointToClient(mousepoint))
        If TypeOf (childRow) Is uRowBase Then
            Me._DesignControl.SelectedRow = CType(childRow, uRowBase)
        ElseIf TypeOf (childRow) Is uGroupBase Then
            CType(childRow, uGroupBase).SetSelectedRow(mousepoint)
        End If
    End Sub

    Public Sub Close() Implements Engine.Common.IUIObject.Close
        ' A top-level group detaches itself from its form parent. A nested group removes itself
        ' from the parent group's Rows, which needs ParentUI to be a uGroupBase.
        If Me._engine.ParentUI Is Nothing Then
            If Me.Parent IsNot Nothing Then
                Me.Parent.Controls.Remove(Me)
            End If
        Else
            CType(Me._engine.ParentUI, uGroupBase).Rows.Remove(Me)
        End If
    End Sub
#End Region


    Public Sub DoResize() Implements Engine.Common.IUIGroup.DoResize
        ' Match Height to ChildHeight
        Me.Height = Me._engine.ChildHeight() + 20 ' 8 + 8 + 3 + 1
        ' A height of exactly 20 means the child height was 0, so the group is given a minimum
        ' height of 38 instead.
        If Me.Height = 20 Then
            Me.Height = 28 + 10 'minheight 
        End If

        If Me._engine.ParentUI IsNot Nothing Then
            Me._engine.ParentUI.DoResize()
        End If
    End Sub


    Public Sub Add(ByVal item As Engine.Common.IUIObject) Implements Engine.Common.IUIGroup.Add
        ' The item must be a Control. It is placed in the inner container, not directly on this
        ' control.
        Me.Rows.Add(CType(item, Control))
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly _
       Property RowsContainer() As System.Windows.Forms.Panel
        Get
            Return Me.pnlRowContainer
        End Get
    End Property

    Public Property Indent() As Boolean Implements Engine.Common.IUIGroup.Indent
        Get
            Return Me.pnl_Indent.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.pnl_Indent.Visible = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly _
       Property Rows() As System.Windows.Forms.Control.ControlCollection
        Get
            Return Me.pnlRowContainer.Controls
        End Get
    End Property

    Public _
       Property BackColorIndex() As Engine.Common.ColorIndex _
       Implements Engine.Common.IUIObject.BackColorIndex
        Get
            Return Me._backcolorindex
        End Get
        Set(ByVal Value As Engine.Common.ColorIndex)
            ' Without a design panel, the value is not stored and the colors stay as they are.
            If Me._DesignControl Is Nothing Then
                Return
            End If

            Me._backcolorindex = Value

            ' Any other index leaves BackColor unchanged.
            Select Case Value
                Case Engine.Common.ColorIndex.One
                    Me.BackColor = Me._DesignControl.GroupColor1
                Case Engine.Common.ColorIndex.Two
                    Me.BackColor = Me._DesignControl.GroupColor2
                Case Engine.Common.ColorIndex.Three
                    Me.BackColor = Me._DesignControl.GroupColor3
            End Select

            If Me._engine.ParentUI IsNot Nothing Then
                ' The indent strip takes the parent's color, so the indentation blends into the
                ' surrounding group.
                Me.pnl_Indent.BackColor = CType(Me._engine.ParentUI, Control).BackColor
            End If
            For i As Int32 = 0 To Me.Rows.Count - 1
                ' Only rows receive the index; nested groups keep their own index.
                If TypeOf (Me.Rows(i)) Is uRowBase Then
                    CType(Me.Rows(i), uRowBase).BackColorIndex = Value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Height so the interface member maps to the control's real height.
    ''' </summary>
    Public Shadows Property Height() As Int32 Implements Engine.Common.IUIObject.Height
        Get
            Return MyBase.Height()
        End Get
        Set(ByVal Value As Int32)
            MyBase.Height = Value
        End Set
    End Property

    Public Property ShowAsInvalid() As Boolean Implements Engine.Common.IUIObject.ShowAsInvalid
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

End Class
