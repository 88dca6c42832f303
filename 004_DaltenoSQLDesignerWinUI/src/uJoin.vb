' Draws and manages the small 16x16 marker that stands for one relation between two table controls
' on a schema panel, showing a join-type icon and a context menu. Draw takes the bounds of the
' parent and child table controls, picks the facing edges, draws the connecting line and moves the
' marker to the line's midpoint, recording which side the parent sits on for CorrectJoinPic. The
' panel reference is picked up in OnParentChanged; activation, hover events, the properties editor
' and the custom context-menu request only take effect while it is set. The menu toggles write the
' relation's include-all flags, and the JoinType setter keeps the icon and check marks in step
' with the join.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Schema

<System.ComponentModel.ToolboxItem(False)> Public Class uJoin
    Implements IRelationObject

    ' *** Instance Variables ***
    Private _relation As cRelation
    Private _parentTable As cTable
    Private _childTable As cTable
    ''' <summary>
    ''' Combined with the panel's read-only state in the EnableContextMenu getter, so a read-only
    ''' panel suppresses the menu even when this is True.
    ''' </summary>
    Private _enableContextMenu As Boolean = True
    Private _JoinType As joinType
    ' *** Instance Variables ***


    ' *** Shared Variables ***
    Private SchemaPanel As uSchemaPanel
    ''' <summary>
    ''' Set by Draw: True when the parent table starts no further right than the child, False
    ''' otherwise; CorrectJoinPic uses it to swap the outer-join icons.
    ''' </summary>
    Private _IsLeftOfChild As Boolean
    ''' <summary>
    ''' Shared by every marker: the one-pixel pen for ordinary lines, the two-pixel pen below for
    ''' the panel's active marker.
    ''' </summary>
    Private Shared InactiveRelationshipPen As New Pen(Color.Black, 1)
    Private Shared ActiveRelationshipPen As New Pen(Color.Black, 2)
    ' *** Shared Variables ***


    ' *** Constructors ***
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub


    ''' <summary>
    ''' Throws ArgumentNullException for a Nothing relation; menu captions take the two tables'
    ''' alias names.
    ''' </summary>
    Public Sub New(ByVal Relation As cRelation)
        Me.New()

        If Not Relation Is Nothing Then
            _relation = Relation
            _parentTable = Relation.ParentTable
            _childTable = Relation.ChildTable

            mnu_SelectLeft.Text = "Select All Rows From " & _parentTable.AliasName
            mnu_SelectRight.Text = "Select All Rows From " & _childTable.AliasName
            ' Goes through the property rather than the field so the icon and menu checks match
            ' the relation's join from the start.
            Me.JoinType = Relation.Join
        Else
            Throw New ArgumentNullException("Relation")
        End If
    End Sub
    ' *** Constructors ***


    ' *** Private Methods ***
    Private Sub CorrectJoinPic()
        ' Inner and full outer keep the image set by the JoinType setter; only the two one-sided
        ' joins swap images 1 and 2 depending on which side the parent table was drawn.
        If JoinType = joinType.INNER Then
            ' Do Nothing
        ElseIf JoinType = joinType.LeftOuter Then
            If _IsLeftOfChild = True Then
                pic_Join.Image = iml_JoinImages.Images(1)
            Else
                pic_Join.Image = iml_JoinImages.Images(2)
            End If
        ElseIf JoinType = joinType.RightOuter Then
            ' Mirror the left join image
            If _IsLeftOfChild = True Then
                pic_Join.Image = iml_JoinImages.Images(2)
            Else
                pic_Join.Image = iml_JoinImages.Images(1)
            End If
        End If
    End Sub

    Private Sub mnu_SelectLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SelectLeft.Click
        ' The check is flipped first so the relation receives the new state.
        mnu_SelectLeft.Checked = Not mnu_SelectLeft.Checked
        ' The relation's Join setter hands the new join type back to this marker, its RelationUI,
        ' which sets JoinType and the icon.
        _relation.IncludeAllFromParent = mnu_SelectLeft.Checked
        ' Runs after the relation update so the icon uses the side recorded by the last Draw.
        CorrectJoinPic()
    End Sub

    Private Sub mnu_SelectRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_SelectRight.Click
        mnu_SelectRight.Checked = Not mnu_SelectRight.Checked
        _relation.IncludeAllFromChild = mnu_SelectRight.Checked
        CorrectJoinPic()
    End Sub

    Private Sub mnu_Properties_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Properties.Click
        If SchemaPanel IsNot Nothing Then
            SchemaPanel.ShowRelationsEditor(_relation)
        Else
            System.Windows.Forms.MessageBox.Show("Unable to display Relations Editor" & _
                                                 vbCrLf & vbCrLf & _
                                                 "The SchemaPanel reference was not set", "Schema Designer", _
                                                 MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub mnu_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_Delete.Click
        ' Deletion goes through the parent table's ChildRelations collection rather than acting on
        ' this control directly.
        _relation.ParentTable.ChildRelations.Remove(_relation)
    End Sub
    ' *** Private Methods ***


    ' *** Other Procedures ***
    Public Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim ts As System.Drawing.Rectangle
        Dim tc As System.Drawing.Rectangle
        ' Without both tables and their TableUI controls no line is drawn and the marker keeps its
        ' position, but it is still shown and its icon corrected.
        If Not _parentTable Is Nothing AndAlso Not _parentTable.TableUI Is Nothing AndAlso Not _childTable Is Nothing AndAlso Not _childTable.TableUI Is Nothing Then
            ts = CType(_parentTable.TableUI, System.Windows.Forms.Control).Bounds
            tc = CType(_childTable.TableUI, System.Windows.Forms.Control).Bounds


            Dim SourcePoint As New Point
            Dim ChildPoint As New Point
            ' Horizontal overlap: both ends use the same side edge. Example: parent 100–200, child
            ' 150–300 gives SourcePoint.X 200, ChildPoint.X 300, Left = 250 − 9 = 241; the 9
            ' offset roughly centres the 16-pixel marker.
            If ts.Left < tc.Right AndAlso tc.Left <= ts.Right Then
                If ts.Left > tc.Left Then
                    SourcePoint.X = ts.Left
                    ChildPoint.X = tc.Left
                    _IsLeftOfChild = False
                Else
                    SourcePoint.X = ts.Right
                    ChildPoint.X = tc.Right
                    _IsLeftOfChild = True
                End If

                Left = CInt(ChildPoint.X + (SourcePoint.X - ChildPoint.X) / 2) - 9
            ElseIf tc.Left > ts.Right Then
                SourcePoint.X = ts.Right
                ChildPoint.X = tc.Left
                _IsLeftOfChild = True

                Left = CInt(ChildPoint.X + (SourcePoint.X - ChildPoint.X) / 2) - 9
            Else
                ' Child wholly to the left: line runs from the parent's left edge to the child's
                ' right edge.
                SourcePoint.X = ts.Left
                ChildPoint.X = tc.Right

                Left = CInt(SourcePoint.X + (ChildPoint.X - SourcePoint.X) / 2) - 9
                _IsLeftOfChild = False
            End If

            ' Parent below child joins the parent's top to the child's bottom; every other case,
            ' including vertical overlap, joins the parent's bottom to the child's top.
            If ts.Top > tc.Bottom Then
                SourcePoint.Y = ts.Top
                ChildPoint.Y = tc.Bottom
                Top = CInt(ChildPoint.Y + (SourcePoint.Y - ChildPoint.Y) / 2) - 9
            Else
                SourcePoint.Y = ts.Bottom
                ChildPoint.Y = tc.Top
                Top = CInt(SourcePoint.Y + (ChildPoint.Y - SourcePoint.Y) / 2) - 9
            End If

            ' The thicker pen marks this relation as the panel's active object, which MouseDown
            ' sets.
            If SchemaPanel IsNot Nothing AndAlso SchemaPanel.ActiveObject IsNot Nothing AndAlso Object.ReferenceEquals(Me, SchemaPanel.ActiveObject) = True Then
                g.DrawLine(ActiveRelationshipPen, SourcePoint.X, SourcePoint.Y, ChildPoint.X, ChildPoint.Y)
            Else
                g.DrawLine(InactiveRelationshipPen, SourcePoint.X, SourcePoint.Y, ChildPoint.X, ChildPoint.Y)
            End If
        End If

        CorrectJoinPic()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Clears the relation's back-reference and leaves the panel but keeps this marker's own
    ''' references; Close instead drops those references without touching RelationUI.
    ''' </summary>
    Public Sub CloseUI() Implements IRelationObject.CloseUI
        _relation.RelationUI = Nothing

        If Me.Parent IsNot Nothing Then
            Me.Parent.Controls.Remove(Me)
        End If
    End Sub

    Public Sub Close() Implements IRelationObject.Close
        _relation = Nothing
        _parentTable = Nothing
        _childTable = Nothing

        If Me.Parent IsNot Nothing Then
            Me.Parent.Controls.Remove(Me)
        End If
    End Sub

    Public ReadOnly Property Relation() As cRelation
        Get
            Return _relation
        End Get
    End Property


    ''' <summary>
    ''' Every size request is forced to 16x16, which the −9 centring in Draw relies on.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        width = 16
        height = 16
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        ' The panel is expected to be the grandparent; any other parent chain leaves SchemaPanel
        ' Nothing, which disables activation, hover events and the properties editor.
        If Me.Parent IsNot Nothing AndAlso TypeOf Me.Parent.Parent Is uSchemaPanel Then
            SchemaPanel = CType(Me.Parent.Parent, uSchemaPanel)
            Me.BackColor = Me.Parent.Parent.BackColor
        Else
            SchemaPanel = Nothing
        End If
        MyBase.OnParentChanged(e)
    End Sub
    ' *** Other Procedures ***


    ' *** Event Procedures ***
    <System.ComponentModel.DefaultValue(True), System.ComponentModel.Description("Display context menu on right click")> _
    Public Property EnableContextMenu() As Boolean
        Get
            Return _enableContextMenu AndAlso (SchemaPanel Is Nothing OrElse SchemaPanel.ReadOnly = False)
        End Get
        Set(ByVal Value As Boolean)
            _enableContextMenu = Value

            If Value = True Then
                pic_Join.Cursor = Windows.Forms.Cursors.Hand
            Else
                pic_Join.Cursor = Windows.Forms.Cursors.Default
            End If
        End Set
    End Property

    Public Property JoinType() As joinType Implements IRelationObject.JoinType
        Get
            Return _JoinType
        End Get
        Set(ByVal Value As joinType)
            ' Image indices 0–3 follow inner, left, right and full outer; a value outside these
            ' cases is still stored but leaves the icon and checks unchanged.
            Select Case Value
                Case joinType.INNER
                    pic_Join.Image = iml_JoinImages.Images(0)

                    mnu_SelectLeft.Checked = False
                    mnu_SelectRight.Checked = False

                Case joinType.LeftOuter
                    pic_Join.Image = iml_JoinImages.Images(1)

                    mnu_SelectLeft.Checked = True
                    mnu_SelectRight.Checked = False

                Case joinType.RightOuter
                    pic_Join.Image = iml_JoinImages.Images(2)

                    mnu_SelectLeft.Checked = False
                    mnu_SelectRight.Checked = True

                Case joinType.FullOuter
                    pic_Join.Image = iml_JoinImages.Images(3)

                    mnu_SelectLeft.Checked = True
                    mnu_SelectRight.Checked = True
            End Select

            _JoinType = Value
        End Set
    End Property

    Private Sub pic_Join_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic_Join.MouseDown
        Dim Location As New Point(e.X, e.Y)

        ' Activate Control
        If SchemaPanel IsNot Nothing Then
            SchemaPanel.ActiveObject = Me
            SchemaPanel.Redraw()
        End If


        ' The panel gets first chance at the right-click; the built-in menu appears only without a
        ' panel or when its request event returns False.
        If e.Button = MouseButtons.Right And EnableContextMenu = True Then
            ' Location is relative to pic_Join, so it is converted to screen coordinates for the
            ' panel.
            If SchemaPanel Is Nothing OrElse SchemaPanel.RaiseSchemaElementContextMenuRequestEvent(_relation, pic_Join.PointToScreen(Location)) = False Then
                cm_Context.Show(Me, Location)
            End If
        End If
    End Sub

    Private Sub pic_Join_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Join.MouseEnter
        If SchemaPanel IsNot Nothing Then
            ' Enter reports the relation with the screen position; leave uses the overload without
            ' a relation.
            SchemaPanel.RaiseSchemaElementMouseHoverEvent(_relation, Control.MousePosition)
        End If
    End Sub

    Private Sub pic_Join_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Join.MouseLeave
        If SchemaPanel IsNot Nothing Then
            SchemaPanel.RaiseSchemaElementMouseHoverEvent(Control.MousePosition)
        End If
    End Sub
    ' *** Event Procedures ***

End Class
