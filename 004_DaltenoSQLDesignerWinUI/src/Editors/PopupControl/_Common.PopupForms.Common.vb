Namespace Editors.PopupControl
''' <summary>
''' Common only nests the event types, so callers refer to them as Common.ValueEventArgs and
''' Common.ValueEventHandler.
''' </summary>
Public Class Common
    ''' <summary>
    ''' Carries one string, fixed at construction, for ValueEventHandler.
    ''' </summary>
    Public Class ValueEventArgs
        Inherits System.EventArgs
        ''' <summary>
        ''' Set only in the constructor, so Value returns whatever was passed, Nothing included.
        ''' </summary>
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
    ''' <summary>
    ''' Handlers read the string through e.Value.
    ''' </summary>
    Public Delegate Sub ValueEventHandler(ByVal sender As Object, ByVal e As ValueEventArgs)
End Class
End Namespace
