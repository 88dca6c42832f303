Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Common

Public Class fUserPrompt
    Private _InitialValue As String

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Ignore is the starting value, so the Closing handler can tell that neither OK nor Cancel
        ' was pressed.
        Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Setups the prompt proper to request the user to enter in a prompted value.
    ''' </summary>
    ''' <param name="Condition"></param>
    ''' <remarks></remarks>
    Public Sub CreatePrompt(ByVal Condition As cCondition)
        Dim Editors As uPromptValueEntry
        If Condition IsNot Nothing Then
            Editors = New uPromptValueEntry(Condition, pnl_Main)

            ' Each editor ends editing when its row is left and reports validation failures
            ' through a message box. These handlers are removed again in the Closing handler.
            For ctrlIndex = 0 To Editors.EditorControlCount - 1
                With Editors.EditorControl(ctrlIndex)
                    .EndEditMode = EndEditModes.OnValidating
                    AddHandler .ValidationError, AddressOf ValidationError
                End With
            Next

        End If
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Hide()
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim Valid As Boolean = True

        For Each Cntrl As Control In pnl_Main.Controls
            If TypeOf Cntrl Is uPromptValueEntry Then
                ' And is used instead of AndAlso so that SaveEditors runs on every entry, even
                ' after one has failed.
                Valid = Valid And DirectCast(Cntrl, uPromptValueEntry).SaveEditors()
            End If
        Next
        If Not Valid Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Closing through the window's close box arrives here as Cancel, and the Cancel button arrives
    ''' as Abort. Both end as Cancel, unless the user answers Yes (which gives OK) or Cancel (which
    ''' keeps the form open).
    ''' </summary>
    Private Sub fPromptValueEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Need to check that the value(s) entered are both valid AND present and correct, based on the type of value entry
        'they are.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Me.DialogResult = System.Windows.Forms.MessageBox.Show("Do you want to run the query with these values ?", "Run Query", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button3)
            If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                'This one's a lot harder, do we not permit the user to run the query with this prompt value ?
                Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
                ' The form stays open. DialogResult is reset to Ignore so that a later close is
                ' asked about again.
                e.Cancel = True
            ElseIf Me.DialogResult = System.Windows.Forms.DialogResult.No Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        ElseIf Me.DialogResult = System.Windows.Forms.DialogResult.Abort Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

        ' Handlers are only detached when the form will really close, because a cancelled close
        ' leaves the editors in use.
        If e.Cancel = False Then
            'Subsequently, As this doesn't happen in the CmdButPush section, we must do it here.
            For Each Cntrl As Control In pnl_Main.Controls
                If TypeOf Cntrl Is uPromptValueEntry Then
                    Dim cPrompt As uPromptValueEntry = Cntrl
                    For ctrlIndex = 0 To cPrompt.EditorControlCount - 1
                        With cPrompt.EditorControl(ctrlIndex)
                            RemoveHandler .ValidationError, AddressOf ValidationError
                        End With
                    Next
                End If
            Next
        End If
    End Sub

    Private Sub ValidationError(ByVal sender As ICustomEditor, ByVal message As String)
        System.Windows.Forms.MessageBox.Show(message, "Validation Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
    End Sub

    Public Sub Populate(ByVal promptData As QueryUserInputEventArgs)
        Populate(promptData.ConditionGroup, promptData.SchemaParameters)
    End Sub

    ''' <summary>
    '''     Performs the actual display of the controls for the cCondition objects, creating a prompt for each one.
    ''' </summary>
    ''' <param name="Conditions">The <see cref="cConditionGroup"/> containing the conditions to be used for resolving the query.</param>
    ''' <remarks>
    '''     This function is not public, it is for internal use only - followed by the public <see cref="Display"/> methods that 
    '''     create a prompt dialog in the case of an orphan call.
    ''' </remarks>
    Private Sub Populate(ByVal Conditions As cConditionGroup, ByVal SchemaParameters As cConditionGroup)
        Dim Condition As cCondition
        If Conditions IsNot Nothing Then
            For Index = 0 To Conditions.ChildCount - 1
                ' Any child that is not a cCondition is treated as a nested cConditionGroup and
                ' walked recursively. Schema parameters are only taken from the top level.
                If TypeOf Conditions.ChildCondition(Index) Is cCondition Then
                    Condition = DirectCast(Conditions.ChildCondition(Index), cCondition)
                    If Condition.ValueSourceType = ValueSourceTypes.UserPrompt Then
                        ' A prompted condition with no title gets a default label, and the default
                        ' is written back to the condition.
                        If Len(Condition.ValueSourceTitle) = 0 Then Condition.ValueSourceTitle = "Please enter:"
                        CreatePrompt(Condition)
                    End If
                Else
                    Populate(DirectCast(Conditions.ChildCondition(Index), cConditionGroup), Nothing)
                End If
            Next
        End If
        If SchemaParameters IsNot Nothing Then
            For Index As Integer = 0 To SchemaParameters.ChildCount - 1
                ' Every schema parameter is expected to be a cCondition. Nothing entries are
                ' skipped.
                Condition = DirectCast(SchemaParameters.ChildCondition(Index), cCondition)
                If Condition IsNot Nothing AndAlso Condition.ValueSourceType = ValueSourceTypes.UserPrompt Then
                    If Len(Condition.ValueSourceTitle) = 0 Then Condition.ValueSourceTitle = "Please enter:"
                    CreatePrompt(Condition)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    '''     Deprecated, see <see cref="Display(QueryUserInputEventArgs)"/>, if creating a prompt dialog for a query
    '''     with parameters it will not be compatible with the current release.
    ''' </summary>
    ''' <param name="Conditions">The condition group to display the prompt for</param>
    ''' <returns>The prompt dialog's return value</returns>
    <Obsolete("This method is obsolete, You should use the overload that takes in the QueryUserInputEventArgs object to ensure support for new features.", False)> _
    Public Shared Function Display(ByVal Conditions As cConditionGroup) As Boolean

        Dim promptData As New QueryUserInputEventArgs(Conditions, Nothing)

        Return Display(promptData)

    End Function

    ''' <summary>
    '''     Creates an instance of the prompt and populates it given the hashtable open it
    ''' </summary>
    ''' <param name="promptData">A populated hashtable of the parameters being requested by the query</param>
    ''' <returns>True if the user used the prompt to enter a value, or, false if the user cancels the entry</returns>
    Public Shared Function Display(ByVal promptData As QueryUserInputEventArgs) As Boolean

        Return Display(promptData, Nothing)

    End Function

    ''' <summary>
    '''     Handles the actual displaying or reusing of the prompt with the values loaded.
    ''' </summary>
    ''' <param name="promptData">A populated hashtable of the parameters being requested by the query</param>
    ''' <param name="f">An instance of the prompt (can be ner) to display.</param>
    ''' <returns>A boolean value indicating whether or not the user used this prompt to enter a value (true) or whether they decided ot cancel (false)</returns>
    Private Shared Function Display(ByVal promptData As QueryUserInputEventArgs, ByVal f As fUserPrompt) As Boolean
        Dim NewInstance As Boolean
        If f Is Nothing Then
            f = New fUserPrompt
            NewInstance = False
        Else
            NewInstance = True
        End If

        f.Populate(promptData)
        ' The form is only shown modally when this method created it. A form passed in is only
        ' populated, and the method then returns False.
        If Not NewInstance Then
            Try
                f.ShowDialog()
                ' True is returned only for OK, which includes answering Yes to the close-box
                ' question. Cancel, Abort and No all return False.
                Return (f.DialogResult = System.Windows.Forms.DialogResult.OK)
            Finally
                f.Dispose()
            End Try
        End If
    End Function
End Class
