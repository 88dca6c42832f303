Namespace Schema

    ''' <summary>
    ''' The global list of regular expressions (Description, Value, ID) that value editors can
    ''' validate against. Positions stay stable: editors mirror the list's indexes.
    ''' </summary>
    Public Class cRegExLib
        Private ReadOnly _items As New List(Of Common.StringTriplet)

        Public ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As Common.StringTriplet
            Get
                Return _items(index)
            End Get
            Set(ByVal value As Common.StringTriplet)
                _items(index) = value
            End Set
        End Property

        Public ReadOnly Property Items() As IEnumerable(Of Common.StringTriplet)
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Appends an expression; its ID is generated, since IDs are not read back on load.
        ''' </summary>
        Public Sub Add(ByVal Description As String, ByVal Value As String)
            _items.Add(New Common.StringTriplet(Description, Value, Guid.NewGuid.ToString))
        End Sub

        Public Sub Remove(ByVal index As Integer)
            _items.RemoveAt(index)
        End Sub
    End Class

End Namespace
