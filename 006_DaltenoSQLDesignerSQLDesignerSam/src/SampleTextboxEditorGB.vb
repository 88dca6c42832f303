Imports Dalteno.SQLDesigner.WinUI.Editors
Imports Dalteno.SQLDesigner.Engine.Query

''' <summary>
''' Single-value editor built on GenericEditorBase; its value is exactly the text of txtText.
''' </summary>
Public Class SampleTextboxEditorGB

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
                ' Handled is what stops the '-' from being typed; the reported error does not
                ' block it.
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Value maps straight to the text box, with no validation or conversion here.
    ''' </summary>
    Public Overrides Property Value() As String
        Get
            Return Me.txtText.Text
        End Get
        Set(ByVal Value As String)
            Me.txtText.Text = Value
        End Set
    End Property
End Class
