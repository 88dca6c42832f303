''' <summary>
''' Dialog whose OK and Cancel buttons set the matching DialogResult and hide the form, so the
''' caller can read the choice afterwards.
''' </summary>
Public Class fSchemaProperties

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Hiding instead of closing leaves the form instance and its entered values available to
        ' the caller.
        Me.Hide()
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
End Class
