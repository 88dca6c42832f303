' Builds the input row for one query condition: a prompt label on top, then a left-to-right strip
' in pnl_ValuesArea holding the field name, the operator name and the parts of the operator's
' DisplayTemplate. The template is consumed piece by piece: "@1" to "@9" and "@l" become editor
' controls, and any other text becomes labels. Each editor is also appended to _editors, which
' backs the indexed EditorControl property and SaveEditors.
Imports Dalteno.SQLDesigner.Engine.Query
<Global.System.ComponentModel.ToolboxItem(False)> Public Class uPromptValueEntry

    Public Sub New()
        MyBase.New()
        Call Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Condition must be assigned before PlaceConditionValues, which reads _condition. Dock is set
    ''' before placing values because editors are sized from pnl_ValuesArea.Width. BringToFront
    ''' makes this row dock below rows already docked to the top of the host.
    ''' </summary>
    Public Sub New( _
        ByVal Condition As cCondition, _
        ByVal HostControl As Control)

        Me.New()

        Me.Prompt = Condition.ValueSourceTitle
        Me.Condition = Condition
        HostControl.Controls.Add(Me)
        Me.Dock = DockStyle.Top
        PlaceConditionValues()
        Me.BringToFront()

    End Sub

    Public Property Prompt() As String
        Get
            Return lbl_GroupPrompt.Text
        End Get
        Set(ByVal Value As String)
            lbl_GroupPrompt.Text = Value
        End Set
    End Property


    Private _condition As cCondition
    ''' <summary>
    ''' Setting this after construction does not rebuild the strip; the editors keep the condition
    ''' they were given.
    ''' </summary>
    Public Property Condition() As cCondition
        Get
            Return _condition
        End Get
        Set(ByVal Value As cCondition)
            _condition = Value
        End Set
    End Property

    Private Sub PlaceConditionValues()
        Dim fmt As String
        Dim lbl As Label
        ' draw first two labels for the "Field" and "Operator" 

        lbl = New Label
        lbl.Text = Me._condition.ComparisonField.DisplayName & " "
        lbl.TabStop = False
        lbl.Tag = Nothing
        lbl.AutoSize = True
        pnl_ValuesArea.Controls.Add(lbl)
        ' Each part is docked left and then brought to front, so it docks after its siblings and
        ' the parts read left to right in the order they were added.
        lbl.Dock = DockStyle.Left
        lbl.BringToFront()

        lbl = New Label
        lbl.Text = Me._condition.ComparisonType.DisplayName & " "
        lbl.TabStop = False
        lbl.Tag = Nothing
        lbl.AutoSize = True
        pnl_ValuesArea.Controls.Add(lbl)
        lbl.Dock = DockStyle.Left
        lbl.BringToFront()

        ' import displayTemplate
        fmt = Me._condition.ComparisonType.DisplayTemplate

        ' process code blocks in displayTemplate
        Do While Len(fmt) > 0
            ' Each call removes at least one character from fmt, so the loop ends once the
            ' template is used up.
            Call PlaceNextConditionValuePart(fmt)
        Loop

    End Sub

    Private Sub PlaceNextConditionValuePart(ByRef fmt As String)

        Dim intPos As Integer
        Dim ctl As Control
        Dim lbl As Label
        intPos = fmt.IndexOf("@") + 1
        If intPos = 1 Then
            ' if index
            Select Case LCase(Mid(fmt, 1, 2))
                ' Only a single digit is read, so "@12" places editor 1 and leaves "2" as literal
                ' text.
                Case "@1", "@2", "@3", "@4", "@5", "@6", "@7", "@8", "@9"
                    ' specify editor control
                    ctl = PlaceControl(Me.Condition, CInt(Mid(fmt, 2, 1)))

                    ' A lone first value stretches to leave 50 pixels at the right of the panel.
                    ' For example, with a panel width of 600 and Left of 180, the width is 370.
                    If CInt(Mid(fmt, 2, 1)) = 1 AndAlso Me.Condition.ConditionValueCount = 1 Then
                        ctl.Width = pnl_ValuesArea.Width - ctl.Left - 50
                    End If

                ' LCase lets "@L" match here too.
                Case "@l" ' specify exception (last) editor control
                    ctl = PlaceControl(Me.Condition, -1)
                    ctl.Width = pnl_ValuesArea.Width - ctl.Left - 50
                ' An "@" that is not a known code is shown as literal text, with its "@" kept, up
                ' to the next "@".
                Case Else ' display the literal that follows
                    fmt = Mid(fmt, 2)
                    ' find next coded section
                    intPos = fmt.IndexOf("@") + 1
                    lbl = New Label
                    If intPos > 0 Then
                        ' display text up to next part
                        lbl.Text = " @" & Mid(fmt, 1, intPos - 1) & " "
                        fmt = Mid(fmt, intPos)
                    Else
                        ' display remainder
                        lbl.Text = " @" & fmt & " "
                        fmt = String.Empty
                    End If
                    ' make label non-selectable
                    lbl.TabStop = False
                    lbl.Tag = Nothing
                    pnl_ValuesArea.Controls.Add(lbl)
                    lbl.Dock = DockStyle.Left
                    lbl.BringToFront()
                    Exit Sub
            End Select
            ' Drops the two-character code that was just placed.
            If Len(fmt) > 2 Then
                fmt = Mid(fmt, 3)
            Else
                fmt = String.Empty
            End If

        Else ' there is no first place holder. Insert this text as-is into the value area.

            lbl = New Label
            If intPos > 0 Then
                ' display text up to next part
                lbl.Text = " " & Mid(fmt, 1, intPos - 1) & " "
                fmt = Mid(fmt, intPos)
            Else
                ' display remainder
                lbl.Text = " " & fmt & " "
                fmt = String.Empty
            End If

            ' make label non-selectable
            lbl.TabStop = False
            lbl.Tag = Nothing
            lbl.AutoSize = True
            pnl_ValuesArea.Controls.Add(lbl)
            lbl.Dock = DockStyle.Left
            lbl.BringToFront()

        End If


    End Sub

    Private Function PlaceControl(Condition As cCondition, Index As Integer) As Control
        Dim ctl As Control
        Dim itfx As Engine.Common.ICustomEditor

        ctl = WinUI.Mini.Editors.Helpers.GetEditor(Condition, Index = -1)
        itfx = ctl
        itfx.ConditionIndex = Index - 1
        itfx.Condition = Condition
        itfx = Nothing
        pnl_ValuesArea.Controls.Add(ctl)
        ctl.Dock = DockStyle.Left
        ctl.BringToFront()

        ' The array grows by one per editor, so its positions follow placement order rather than
        ' template numbers.
        If _editors Is Nothing Then
            ReDim _editors(0)
        Else
            ReDim Preserve _editors(_editors.GetUpperBound(0) + 1)
        End If
        _editors(_editors.GetUpperBound(0)) = ctl

        Return ctl

    End Function

    Private _editors() As Control
    ''' <summary>
    ''' Index is the placement position; an index past the end returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property EditorControl(ByVal Index As Integer) As Engine.Common.ICustomEditor
        Get
            If Index <= _editors.GetUpperBound(0) Then
                Return CType(_editors(Index), Engine.Common.ICustomEditor)
            Else ' not found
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

    ''' <summary>
    ''' Returns True only if every editor's EndEdit does, and True when there are no editors. And,
    ''' unlike AndAlso, still calls EndEdit on each remaining editor after one fails.
    ''' </summary>
    Public Function SaveEditors() As Boolean

        Dim intCount As Integer
        SaveEditors = True
        For intCount = 0 To EditorControlCount - 1
            SaveEditors = SaveEditors And Me.EditorControl(intCount).EndEdit
        Next

    End Function
End Class
