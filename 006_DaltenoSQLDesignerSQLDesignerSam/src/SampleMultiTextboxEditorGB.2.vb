Imports Dalteno.SQLDesigner.WinUI.Editors
Imports Dalteno.SQLDesigner.Engine.Query

Public Class SampleMultiTextboxEditorGB

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Sub KeyPressHandle(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtText.KeyPress
        ''' <description>
        ''' handle pressing certain keys
        ''' </description>
        ''' <remarks>
        ''' pressing the ENTER key will ENDEDIT
        ''' pressing the ESC key will CANCELEDIT
        ''' pressing the minus button will throw a custom validation error...
        ''' </remarks>
        Select Case e.KeyChar
            Case System.Convert.ToChar(Keys.Return)

                Me.EndEdit()
                ' Handled keeps the Enter and Escape characters out of the text box.
                e.Handled = True
            Case System.Convert.ToChar(Keys.Escape)
                Me.CancelEdit()
                e.Handled = True
            Case "-"
                ' Uh oh... minus button pressed
                ' Handle this as you see fit. For this sample app, throw a simple
                ' custom validation error, using the built-in support for
                ' throwing such an error.
                OnValidationError("The '-' character is not allowed in this field")
                ' Handled is what keeps the '-' from being typed; raising the error alone does not
                ' block it.
                e.Handled = True
        End Select
    End Sub

    Public Overrides Property ValueArray() As String()
        Get
            ' An upper bound of 1 gives two elements, so the getter always returns exactly two
            ' strings, empty when a box is empty.
            Dim retStrArr(1) As String
            retStrArr(0) = Me.txtText.Text
            retStrArr(1) = Me.txtText2.Text
            Return retStrArr
        End Get
        Set(ByVal Value As String())
            ' Set the textbox contents to reflect the input string...
            If Not Value Is Nothing Then
                ' A null or empty array leaves both boxes unchanged. One element updates only the
                ' first box and keeps the second box's old text. Elements past index 1 are
                ' ignored.
                If Value.Length = 1 Then
                    Me.txtText.Text = Value(0)
                ElseIf Value.Length > 1 Then
                    Me.txtText.Text = Value(0)
                    Me.txtText2.Text = Value(1)
                End If
            End If
        End Set
    End Property
End Class
