''' <summary>
''' Attribute holding a dialog title and an editor type; DialogUITypeEditor reads it from the edited
''' property to create and caption its modal editor.
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class DialogUIEditorAttribute
  Inherits System.Attribute

  Private _title As String
  Private _EditorType As Type
  ' Constructor.
  Public Sub New(ByVal Title As String, ByVal EditorType As System.Type)
    _title = Title
    _EditorType = EditorType
  End Sub

  Public ReadOnly Property Title() As String
    Get
      Return _title
    End Get
  End Property
  Public ReadOnly Property EditorType() As System.Type
    Get
      Return _EditorType
    End Get
  End Property
End Class
