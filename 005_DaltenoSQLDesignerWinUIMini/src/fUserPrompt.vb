' Shows a modal dialog that asks the user for values of each condition marked as a user prompt.
' Display walks a condition group recursively and adds one uPromptValueEntry per prompt condition
' to a single shared form. It then shows that form once and reports whether the result is OK. Each
' entry's editors finish on validation and their errors appear in message boxes; these handlers
' are removed only when the form really closes.
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Common

Partial Public Class fUserPrompt

    Private _InitialValue As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.DialogResult = DialogResult.Ignore

    End Sub

#Region " Methods "

    Public Sub CreatePrompt(ByVal Condition As cCondition)

        If Condition IsNot Nothing Then

            ' The OK and Closing handlers find entries only among pnl_Main.Controls, so each entry
            ' is created with that panel.
            Dim um As New uPromptValueEntry(Condition, Me.pnl_Main)

            Dim i As Integer

            ' OnValidating mode lets a failed edit cancel validation and keep focus.
            For i = 0 To um.EditorControlCount - 1
                um(i).EndEditMode = SQLDesigner.Engine.Common.EndEditModes.OnValidating
                AddHandler um(i).ValidationError, AddressOf ValidationError
            Next

        End If
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        ' Abort marks the Cancel button, which the Closing handler turns into Cancel without
        ' asking.
        Me.DialogResult = DialogResult.Abort
        Me.Hide()
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click

        Dim value As Boolean = True

        ' And, not AndAlso, is used so SaveEditors runs on every entry even after one fails; any
        ' False keeps the dialog open.
        For Each c As Control In Me.pnl_Main.Controls
            If TypeOf c Is uPromptValueEntry Then
                value = value And CType(c, uPromptValueEntry).SaveEditors
            End If
        Next
        If Not value Then Exit Sub

        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub fPromptValueEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Cancel here means the window was closed some other way. The answers map as Yes to OK, No
        ' to Cancel, and Cancel to Ignore with the close stopped so the form stays open.
        If Me.DialogResult = DialogResult.Cancel Then
            Me.DialogResult = MessageBox.Show("Do you want to run the query with these values ?", "Run Query", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
            If Me.DialogResult = DialogResult.Cancel Then
                Me.DialogResult = DialogResult.Ignore
                e.Cancel = True
            ElseIf Me.DialogResult = DialogResult.No Then
                Me.DialogResult = DialogResult.Cancel
            Else
                Me.DialogResult = DialogResult.OK
            End If
        ElseIf Me.DialogResult = DialogResult.Abort Then
            ' A Cancel button press becomes Cancel without a question.
            Me.DialogResult = DialogResult.Cancel
        End If

        'guarantee correct unsubscription
        If Not e.Cancel Then
            ' Handlers are removed only when the close goes ahead, because a stopped close leaves
            ' the editors in use.
            Dim ui As uPromptValueEntry
            For Each c As Control In Me.pnl_Main.Controls
                If TypeOf c Is uPromptValueEntry Then
                    ui = CType(c, uPromptValueEntry)
                    For i As Integer = 0 To ui.EditorControlCount - 1
                        RemoveHandler ui(i).ValidationError, AddressOf ValidationError
                    Next
                End If
            Next
        End If
    End Sub

    Private Sub ValidationError(ByVal sender As SQLDesigner.Engine.Common.ICustomEditor, ByVal message As String)
        MessageBox.Show(message, "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
    End Sub

    Public Overloads Shared Function Display(ByVal Conditions As cConditionGroup) As Boolean
        ' Passing Nothing makes the private overload create, show and dispose its own form.
        Return Display(Conditions, Nothing)
    End Function

    Private Overloads Shared Function Display(ByVal Conditions As cConditionGroup, ByVal f As fUserPrompt) As Boolean

        Dim c As cCondition
        Dim formWasNull As Boolean

        ' formWasNull is True when a form was passed in, as in the recursive calls, which only add
        ' prompts and leave showing the form to the outermost call.
        If f Is Nothing Then
            f = New fUserPrompt
            formWasNull = False
        Else
            formWasNull = True
        End If


        For i As Integer = 0 To Conditions.ChildCount - 1
            ' Children are either conditions or nested groups; anything that is not a cCondition
            ' is cast to cConditionGroup and walked with the same form.
            If TypeOf Conditions.ChildCondition(i) Is cCondition Then
                c = CType(Conditions.ChildCondition(i), cCondition)

                If c.ValueSourceType = SQLDesigner.Engine.Common.ValueSourceTypes.UserPrompt Then

                    'Lazy programming
                    If Len(c.ValueSourceTitle) = 0 Then
                        ' Gives untitled prompts a default label.
                        c.ValueSourceTitle = "Please enter:"
                    End If

                    f.CreatePrompt(c)

                End If
            Else
                Display(CType(Conditions.ChildCondition(i), cConditionGroup), f)
            End If
        Next


        ' Only the outermost call shows and disposes the form, even if no prompt was added.
        ' Recursive calls fall through to the default False, which their caller ignores.
        If Not formWasNull Then
            Try
                f.ShowDialog()
                ' True when the close settles on OK, either through the OK button or a Yes answer
                ' to the close question.
                Return (f.DialogResult = DialogResult.OK)
            Finally
                f.Dispose()
            End Try
        End If

    End Function

#End Region 'Methods

End Class

''' <summary>
''' The True argument makes any use a compile error; Display ignores f and forwards to
''' fUserPrompt.Display.
''' </summary>
<System.Obsolete("This class is obsolete, You should use the Dalteno.SQLDesigner.WinUI.fUserPrompt.Display method instead.", True)> _
Public Class QueryUserPrompt

    <Obsolete("This method is obsolete, You should use Dalteno.SQLDesigner.WinUI.fUserPrompt.Display instead.")> _
    Public Overloads Shared Function Display(ByVal Conditions As cConditionGroup, ByVal f As fUserPrompt) As Boolean
        Return fUserPrompt.Display(Conditions)
    End Function

    <Obsolete("This class is obsolete, You should use Dalteno.SQLDesigner.WinUI.fUserPrompt instead.")> _
    Public Class fPromptValueEdit
        Inherits fUserPrompt
    End Class
End Class
