Namespace Editors
	Partial Class GenericEditorBase
		Inherits System.Windows.Forms.UserControl

		Protected Overrides Sub Dispose(disposing As Boolean)
			If disposing Then
				If components IsNot Nothing Then components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private components As System.ComponentModel.IContainer

		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			'
			'GenericEditorBase
			'
			Me.Name = "GenericEditorBase"
			Me.Size = New System.Drawing.Size(232, 32)

		End Sub

	End Class

End Namespace
