' A WinForms user control that shows one condition group of the query designer and mirrors its
' engine group object. The constructor stores the engine group and design panel and applies the
' engine's conjunction through GroupBehavior. For a parameters group it then swaps in a fixed
' banner. The banner link, pad, close icon and conjunction menu handlers all return early when the
' panel is read-only. Otherwise they open the conjunction menu, ask the engine for a new
' condition, remove the group, or set the engine's conjunction. Setting GroupBehavior rewrites the
' banner and relabels the child rows.
Option Strict Off
Option Explicit On
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

<System.ComponentModel.ToolboxItem(False)> _
Public Class uCriteriaGroup
    Inherits uGroupBase
    Implements Dalteno.SQLDesigner.Engine.Common.IConditionGroup

#Region " Private Member Variables" ' The engine stuff
    Private _DesignControl As uQueryPanel
    Private _engineGroup As Dalteno.SQLDesigner.Engine.Query.cConditionGroup

    ''' <summary>
    ''' The prefix "Choose records where " is 21 characters, so the inserted phrase always starts at
    ''' index 21, which is why every LinkArea in GroupBehavior starts there.
    ''' </summary>
    Private Const BannerText As String = "Choose records where {0} apply"
#End Region

    Sub New(ByVal engine As cConditionGroup, ByVal DesignControl As uQueryPanel)
        MyBase.new(engine, DesignControl)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        _engineGroup = engine
        _DesignControl = DesignControl

        ' A group with no parent is the outermost one, so it offers no close icon.
        If engine.Parent Is Nothing Then
            pic_GroupClose.Visible = False
        End If

        ' This runs before the parameters check, so in that mode the banner text set here is
        ' overwritten.
        GroupBehavior = engine.GroupBehavior

        If engine.Mode = ConditionsModes.Parameters Then
            pic_Pad.Visible = False
            pic_GroupClose.Visible = False
            lnk_BannerText.LinkArea = New LinkArea(0, 0)
            lnk_BannerText.Text = "Please also supply the following parameters for this query:"
            pnl_GroupThickTopBorder.Visible = True
        End If

        DoResize()
    End Sub

    Private Sub lnk_BannerText_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_BannerText.LinkClicked
        If _DesignControl.ReadOnly Then Return

        ' A mouse click lands inside the label and opens the menu at the cursor. Any other
        ' activation, such as from the keyboard, places the menu under the link instead.
        If lnk_BannerText.ClientRectangle.Contains(lnk_BannerText.PointToClient(Control.MousePosition)) Then
            cm_GroupBehavior.Show(lnk_BannerText, lnk_BannerText.PointToClient(Cursor.Position))
        Else
            Dim x As Integer
            Using g As Graphics = lnk_BannerText.CreateGraphics()
                ' Measures the text before the link, e.g. "Choose records where " when the link
                ' starts at 21, giving the horizontal pixel offset of the link.
                x = CInt(g.MeasureString(lnk_BannerText.Text.Substring(0, lnk_BannerText.Links(0).Start), lnk_BannerText.Font).Width)
            End Using

            cm_GroupBehavior.Show(lnk_BannerText, lnk_BannerText.PointToClient(Me.PointToScreen(New Point(x, lnk_BannerText.Bottom))))
        End If
    End Sub

    Private Sub pic_Pad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Pad.Click
        If _DesignControl.ReadOnly Then Return

        ' Adding a row can scroll the panel, so the position is captured first and restored below.
        Dim intpoint As Point = _DesignControl.AutoScrollPosition
        With _engineGroup
            Dim objCondition As cCondition = .NewCondition()
            DirectCast(objCondition.UIObject, uRowBase).Selected = True

            ' Put the row into view if necessary
            If intpoint <> _DesignControl.AutoScrollPosition Then
                ' AutoScrollPosition reads back negative offsets but is set with positive ones,
                ' hence the negation.
                _DesignControl.AutoScrollPosition = New Point(-intpoint.X, -intpoint.Y)
            End If
            If Not (objCondition.UIObject Is Nothing) Then
                ' After restoring the position, the new row is scrolled to only if it is not
                ' already visible.
                If Not (_DesignControl.IsControlInScrollView(CType(objCondition.UIObject, uCriteriaRow))) Then
                    _DesignControl.ScrollControlIntoView(CType(objCondition.UIObject, uCriteriaRow))
                End If
            End If
        End With

    End Sub


    Private Sub pic_GroupClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_GroupClose.Click
        If _DesignControl.ReadOnly Then Return

        With _engineGroup
            ' Get rid of this group and the rows within it.
            If .ChildConditions.Count > 0 Then
                ' The third button, Cancel, is the default, so pressing Enter deletes nothing. Yes
                ' passes False to Remove and No passes True.
                Select Case MessageBox.Show("Delete the conditions in this group as well ?", "Delete Conditions ?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                    Case DialogResult.Yes
                        .Remove(False)
                    Case DialogResult.No
                        .Remove(True)
                    Case DialogResult.Cancel
                        ' Do nothing
                End Select
            Else
                ' An empty group is removed the same way as the Yes answer.
                .Remove(False)
            End If
        End With
    End Sub

    Private Sub cm_GroupBehaviors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cm_GroupBehavior_All.Click, cm_GroupBehavior_Any.Click, cm_GroupBehavior_NotAll.Click, cm_GroupBehavior_NotAny.Click
        If _DesignControl.ReadOnly Then Return

        ' One handler serves all four menu items and tells them apart by the sender reference.
        If sender Is cm_GroupBehavior_All Then
            _engineGroup.GroupBehavior = GroupConjunctionTypes.AllConjunction
        ElseIf sender Is cm_GroupBehavior_Any Then
            _engineGroup.GroupBehavior = GroupConjunctionTypes.AnyConjunction
        ElseIf sender Is cm_GroupBehavior_NotAll Then
            _engineGroup.GroupBehavior = GroupConjunctionTypes.NotAllConjunction
        ElseIf sender Is cm_GroupBehavior_NotAny Then
            _engineGroup.GroupBehavior = GroupConjunctionTypes.NotAnyConjunction
        End If
    End Sub

    Public WriteOnly Property GroupBehavior() As GroupConjunctionTypes Implements Common.IConditionGroup.GroupBehavior
        Set(ByVal Value As GroupConjunctionTypes)
            Select Case Value
                Case GroupConjunctionTypes.AllConjunction
                    lnk_BannerText.Text = String.Format(BannerText, "all of the following")
                    ' Example: "all of the following" is 20 characters long, so the link covers
                    ' indexes 21 to 40. The "do not" phrases are 27 characters long.
                    lnk_BannerText.LinkArea = New LinkArea(21, 20)
                Case GroupConjunctionTypes.AnyConjunction
                    lnk_BannerText.Text = String.Format(BannerText, "any of the following")
                    lnk_BannerText.LinkArea = New LinkArea(21, 20)
                Case GroupConjunctionTypes.NotAllConjunction
                    lnk_BannerText.Text = String.Format(BannerText, "all of the following do not")
                    lnk_BannerText.LinkArea = New LinkArea(21, 27)
                Case GroupConjunctionTypes.NotAnyConjunction
                    lnk_BannerText.Text = String.Format(BannerText, "any of the following do not")
                    lnk_BannerText.LinkArea = New LinkArea(21, 27)
            End Select
            RefreshRowLabels()
        End Set
    End Property

    ''' <summary>
    ''' The first row gets an empty conjunction label. Every later uCriteriaRow shows the engine
    ''' group's DisplayName, and rows of other types are left unchanged.
    ''' </summary>
    Protected Friend Sub RefreshRowLabels()
        Dim i As Integer

        If Rows.Count > 0 Then
            If TypeOf Rows(0) Is uCriteriaRow Then
                DirectCast(Rows(0), uCriteriaRow).ConjunctionLabel = String.Empty
            End If
            For i = 1 To Rows.Count - 1
                If TypeOf Rows(i) Is uCriteriaRow Then
                    DirectCast(Rows(i), uCriteriaRow).ConjunctionLabel = _engineGroup.DisplayName
                End If
            Next
        End If

    End Sub
End Class
