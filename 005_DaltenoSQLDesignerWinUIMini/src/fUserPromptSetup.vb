' Edits a prompt text in a modal dialog. ShowForm fills the text box from Value and shows the
' form; it writes the text back through the ByRef Value only when the result is OK, then returns
' that result. The Cancel button sets Abort, which the Closing handler turns into Cancel with no
' question. Closing the window any other way arrives as Cancel; if the text changed, the user is
' asked whether to keep it. Yes gives OK, No gives Cancel, and Cancel gives Ignore and keeps the
' form open.
Partial Public Class fUserPromptSetup

    Private _InitialValue As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.DialogResult = DialogResult.Ignore

    End Sub

#Region " Methods "

    Public Shared Function ShowForm(ByRef Value As String) As System.Windows.Forms.DialogResult
        Using f As New fUserPromptSetup
            f._InitialValue = Value
            f.txt_Prompt.Text = Value
            f.ShowDialog()
            If f.DialogResult = DialogResult.OK Then
                Value = f.txt_Prompt.Text
            End If
            Return f.DialogResult
        End Using
    End Function

    Private Sub fUserPromptSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If Me.DialogResult = DialogResult.Cancel Then
            If _InitialValue <> txt_Prompt.Text Then
                Me.DialogResult = MessageBox.Show("Do you want to keep the Prompt Information that you have set ?", "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                If Me.DialogResult = DialogResult.Cancel Then
                    Me.DialogResult = DialogResult.Ignore
                    e.Cancel = True
                ElseIf Me.DialogResult = DialogResult.No Then
                    Me.DialogResult = DialogResult.Cancel
                Else
                    Me.DialogResult = DialogResult.OK
                End If
            End If
        ElseIf Me.DialogResult = DialogResult.Abort Then
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = DialogResult.Abort
        Me.Hide()
    End Sub

#End Region 'Methods

End Class
