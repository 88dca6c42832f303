' User control that shows one query condition as a row: a label for the field name, a label for
' the comparison name, then the comparison's DisplayTemplate expanded from left to right into text
' labels and value editors. Each placed control is docked Left and brought to front, so it lands
' to the right of the ones before it. Editors are kept in _editors in placement order and exposed
' through the default indexer and the count. SaveEditors calls EndEdit on each of them.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports C4SE_BL = Dalteno.SQLDesigner.Engine.Common

<ToolboxItem(False)> _
Public Class uPromptValueEntry

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Adds itself to the host, docked at the top, then builds the row from the condition.
    ''' </summary>
    Public Sub New(ByVal Condition As Engine.Query.cCondition, ByVal HostControl As Control)
        Me.New()
        Me.Prompt = Condition.ValueSourceTitle
        _condition = Condition
        HostControl.Controls.Add(Me)
        Me.Dock = DockStyle.Top
        PlaceConditionValues()
        Me.BringToFront()
    End Sub

    Public Property Prompt() As String
        Get
            Return Me.lbl_GroupPrompt.Text
        End Get
        Set(ByVal Value As String)
            Me.lbl_GroupPrompt.Text = Value
        End Set
    End Property

    Private _condition As Engine.Query.cCondition
    ''' <summary>
    ''' Setting this only replaces the stored reference; controls already placed stay as they were
    ''' built.
    ''' </summary>
    Public Property Condition() As Engine.Query.cCondition
        Get
            Return _condition
        End Get
        Set(ByVal Value As Engine.Query.cCondition)
            _condition = Value
        End Set
    End Property

    ''' <summary>
    ''' The loop relies on each PlaceNextConditionValuePart call shortening frag, ending with an
    ''' empty string once the template is used up.
    ''' </summary>
    Private Sub PlaceConditionValues()
        Dim frag As String

        Dim ctl As Label = New Label
        ctl.Text = _condition.ComparisonField.DisplayName & Space(1)
        ctl.TabStop = False
        ctl.Tag = Nothing
        ctl.AutoSize = True
        pnl_ValuesArea.Controls.Add(ctl)
        ctl.Dock = DockStyle.Left
        ctl.BringToFront()

        ctl = New Label
        ctl.Text = _condition.ComparisonType.DisplayName & Space(1)
        ctl.TabStop = False
        ctl.Tag = Nothing
        ctl.AutoSize = True
        pnl_ValuesArea.Controls.Add(ctl)
        ctl.Dock = DockStyle.Left
        ctl.BringToFront()

        frag = _condition.ComparisonType.DisplayTemplate
        Do While Len(frag) > 0
            PlaceNextConditionValuePart(frag)
        Loop
    End Sub

    Private Sub PlaceNextConditionValuePart(ByRef fmt As String)
        ' set the next fmt (and make sure that on return from this call that
        ' fmt contains the remaining format string to be processed, or empty
        ' string
        Dim idx As Integer = fmt.IndexOf("@") + 1
        ' idx is 1 when fmt starts with "@" and 0 when no "@" is left. For example, "between @1
        ' and @2" gives a " between  " label and leaves "@1 and @2". Next comes editor 1, leaving
        ' " and @2", then an " and  " label, then editor 2, after which fmt is empty.
        Select Case idx
            Case 1
                Dim t As Control
                ' LCase makes "@L" match "@l" as well.
                Select Case LCase$(Mid$(fmt, 1, 2))
                    Case "@1", "@2", "@3", "@4", "@5", "@6", "@7", "@8", "@9"
                        t = PlaceControl(Condition, CInt(Mid$(fmt, 2, 1)))
                        ' When the condition takes one value, the first editor is stretched to the
                        ' panel width minus its left edge minus 50.
                        If CInt(Mid$(fmt, 2, 1)) = 1 AndAlso Condition.ConditionValueCount = 1 Then
                            t.Width = pnl_ValuesArea.Width - t.Left - 50
                        End If
                    Case "@l"
                        t = PlaceControl(Condition, -1)
                        t.Width = pnl_ValuesArea.Width - t.Left - 50
                    ' An "@" followed by anything other than a digit or "l" is shown as literal
                    ' text up to the next "@" or the end. For example, "@x to@2" gives the label "
                    ' @x to " and leaves "@2"; a lone "@" gives " @ " and an empty fmt.
                    Case Else
                        fmt = Mid$(fmt, 2)
                        idx = fmt.IndexOf("@") + 1
                        Dim ctl As Label = New Label
                        If idx > 0 Then
                            ctl.Text = " @" & Mid$(fmt, 1, idx - 1) & Space(1)
                            fmt = Mid$(fmt, idx)
                        Else
                            ctl.Text = " @" & fmt & Space(1)
                            fmt = String.Empty
                        End If
                        ctl.TabStop = False
                        ctl.Tag = Nothing
                        pnl_ValuesArea.Controls.Add(ctl)
                        ctl.Dock = DockStyle.Left
                        ctl.BringToFront()
                        ' Returns here so the two-character trim below does not apply to text
                        ' already consumed.
                        Exit Sub
                End Select
                ' Drops the two-character token just handled.
                If Len(fmt) > 2 Then
                    fmt = Mid$(fmt, 3)
                Else
                    fmt = String.Empty
                End If
            ' Text before the next "@", or all of the text when none remains, becomes one padded
            ' label.
            Case Else
                Dim ctl As Label = New Label
                If idx > 0 Then
                    ctl.Text = Space(1) & Mid$(fmt, 1, idx - 1) & Space(1)
                    fmt = Mid$(fmt, idx)
                Else
                    ctl.Text = Space(1) & fmt & Space(1)
                    fmt = String.Empty
                End If
                ctl.TabStop = False
                ctl.Tag = Nothing
                ctl.AutoSize = True
                pnl_ValuesArea.Controls.Add(ctl)
                ctl.Dock = DockStyle.Left
                ctl.BringToFront()
        End Select
    End Sub

    ''' <summary>
    ''' Grows by one slot per placed editor and stays Nothing until the first one.
    ''' </summary>
    Private _editors As Control()
    Private Function PlaceControl(ByVal Condition As Engine.Query.cCondition, ByVal Index As Integer) As Control
        ' Index -1 comes from "@l" and is passed to GetEditor as True. CType needs the returned
        ' control to implement ICustomEditor.
        Dim ctl As Control = Editors.Helpers.GetEditor(Condition, (Index = -1), False)
        With CType(ctl, C4SE_BL.ICustomEditor)
            ' Shifts the 1-based template number down by one, so "@1" gives 0 and "@l" gives -2.
            .ConditionIndex = Index - 1
            .Condition = Condition
        End With
        pnl_ValuesArea.Controls.Add(ctl)
        ctl.Dock = DockStyle.Left
        ctl.BringToFront()
        If _editors Is Nothing Then
            ReDim _editors(0)
        Else
            ReDim Preserve _editors(_editors.GetUpperBound(0) + 1)
        End If
        _editors(_editors.GetUpperBound(0)) = ctl
        Return ctl
    End Function

    Default Public ReadOnly Property EditorControl(ByVal Index As Integer) As C4SE_BL.ICustomEditor
        Get
            ' Indexes past the last editor return Nothing instead of raising an error.
            If Index <= _editors.GetUpperBound(0) Then
                Return CType(_editors(Index), C4SE_BL.ICustomEditor)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property EditorControlCount() As Integer
        Get
            If _editors Is Nothing Then
                Return 0
            Else
                Return _editors.Length
            End If
        End Get
    End Property

    Public Function SaveEditors() As Boolean
        Dim MainResult As Boolean = True
        For e As Integer = 0 To EditorControlCount - 1
            ' And, rather than AndAlso, calls EndEdit on every editor even after one fails. The
            ' result is True only if all succeed, and True when there are no editors.
            MainResult = MainResult And Me.EditorControl(e).EndEdit()
        Next
        Return MainResult
    End Function

End Class
