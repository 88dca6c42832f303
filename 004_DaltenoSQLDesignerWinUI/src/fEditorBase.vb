''' <summary>
''' Base for dialog editors, whose overridable Value returns Nothing and ignores assignments.
''' </summary>
Public Class fEditorBase
  Public Overridable Property Value() As Object
    Get
      Return Nothing
    End Get
    Set(ByVal v As Object)
    End Set
  End Property
End Class
