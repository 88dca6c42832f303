' Holds a value and label pair for use as a list item. ToString returns the display text, while
' ValueMember and Reference carry data the caller reads back from the chosen item.
Imports System.Windows.Forms

Public Class CommonUI

    Public Class ListBoxMember
        Private _valMember As Object
        Private _disp As String
        Private _reference As String

        Public Sub New(ByVal valMember As Object, ByVal dispMember As String)
            ' Chains to the three-argument constructor, so Reference starts as an empty string
            ' rather than Nothing.
            Me.New(valMember, dispMember, String.Empty)
        End Sub

        Public Sub New(ByVal valMember As Object, ByVal dispMember As String, ByVal Reference As String)
            _valMember = valMember
            _disp = dispMember
            _reference = Reference
        End Sub

        Public Property ValueMember() As Object
            Get
                Return _valMember
            End Get
            Set(ByVal Value As Object)
                _valMember = Value
            End Set
        End Property

        Public Property DisplayMember() As String
            Get
                Return _disp
            End Get
            Set(ByVal Value As String)
                _disp = Value
            End Set
        End Property

        Public Property Reference() As String
            Get
                Return _reference
            End Get
            Set(ByVal Value As String)
                _reference = Value
            End Set
        End Property

        ''' <summary>
        ''' Controls that render items through ToString show DisplayMember here instead of the type
        ''' name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _disp
        End Function

    End Class

End Class
