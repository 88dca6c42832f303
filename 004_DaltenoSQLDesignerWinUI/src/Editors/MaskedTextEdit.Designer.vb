Namespace Editors

	Partial Class MaskedTextEdit

		Private components As System.ComponentModel.IContainer

		Protected Overrides Sub Dispose(disposing As Boolean)
			If disposing Then
				If components IsNot Nothing Then components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			components = New System.ComponentModel.Container
		End Sub

	End Class

End Namespace
