' Modal dialog that edits a prompt string passed by reference and writes it back only when the
' dialog ends with OK. The buttons just set DialogResult and hide the form. The Closing handler
' then turns Abort into Cancel. When a Cancel close finds changed text, it asks whether to keep
' the changes. ShowForm reads the final DialogResult after ShowDialog returns.
Option Strict On
Option Explicit On
Imports System.ComponentModel

Public Class fUserPromptSetup

  Private _InitialValue As String

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

    Me.DialogResult = Windows.Forms.DialogResult.Ignore

  End Sub

  Public Overloads Shared Function ShowForm(ByRef Value As String) As DialogResult
    Using frm As New fUserPromptSetup
      ' Kept so the Closing handler can tell whether the user changed the text.
      frm._InitialValue = Value
      frm.txt_Prompt.Text = Value
      frm.ShowDialog()
      ' Any other result, including Cancel after the save prompt, leaves the caller's Value
      ' untouched.
      If frm.DialogResult = DialogResult.OK Then
        Value = frm.txt_Prompt.Text
      End If
      Return frm.DialogResult
    End Using
  End Function

  Private Sub fUserPromptSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    If Me.DialogResult = DialogResult.Cancel Then
      If _InitialValue <> Me.txt_Prompt.Text Then
        ' Button3 is the default, so pressing Enter picks Cancel and keeps the dialog open; Yes
        ' maps to OK and No to Cancel below.
        Me.DialogResult = MessageBox.Show("Do you want to keep the Prompt Information that you have set ?", "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
        If Me.DialogResult = DialogResult.Cancel Then
          ' Vetoing the close keeps the form open with the edited text.
          Me.DialogResult = Windows.Forms.DialogResult.Ignore
          e.Cancel = True
        ElseIf Me.DialogResult = DialogResult.No Then
          Me.DialogResult = DialogResult.Cancel
        Else
          Me.DialogResult = DialogResult.OK
        End If
      End If
    ElseIf Me.DialogResult = DialogResult.Abort Then
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End If
  End Sub

  Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Hide()
  End Sub

  Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Abort
    Me.Hide()
  End Sub

End Class
