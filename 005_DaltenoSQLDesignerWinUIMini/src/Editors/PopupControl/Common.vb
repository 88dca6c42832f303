Namespace Editors.PopupControl
    Public Class Common
        'handles the requests to change the display string from the popup control
        Public Delegate Sub ValueEventHandler(ByVal sender As Object, ByVal e As ValueEventArgs)

        ''' <summary>
        ''' Carries the new display text to the editor. The value is fixed at construction and may
        ''' be Nothing.
        ''' </summary>
        Public Class ValueEventArgs
            Inherits System.EventArgs

            Private _value As String
            Public Sub New(ByVal value As String)
                _value = value
            End Sub
            Public ReadOnly Property Value() As String
                Get
                    Return _value
                End Get
            End Property

        End Class

    End Class
End Namespace
