' Stores a field's value-editor settings as entries in its data column's extended properties: an
' editor type number plus three delimited strings for field, mask and validation properties. On
' first use, the three strings are parsed into one shared collection of cPropertyElement objects.
' Setting an element's value rewrites the string for that element's category from the collection.
' A change to any stored value flags the schema for saving unless the table is non-persistent.
' Elements are created through PropElement or PropElements, which make sure the collection exists
' first.
Imports Dalteno.SQLDesigner.Engine.Common
Namespace Schema
Public Class cValueEditorData
    Private _field As cField
    Private _propElements As GenericCollection
    Public Sub New(ByVal Field As cField)
        _field = Field
    End Sub

    Public Enum PropElementType
        FieldProp = 0
        MaskProp
        ValidationProp
    End Enum

    Public Property ValueEditorType As ValueEditorTypes
        Get
            ' A missing entry is added with 0, so even reading the type writes to the extended
            ' properties.
            If Not _field.DataCol.ExtendedProperties.Contains("ValueEditorType") Then _field.DataCol.ExtendedProperties.Add("ValueEditorType", 0)
            Return CType(CInt(_field.DataCol.ExtendedProperties("ValueEditorType")), ValueEditorTypes)
        End Get
        Set(value As ValueEditorTypes)
            ' Comparing first means assigning the type it already has leaves NeedsSaving
            ' untouched.
            If ValueEditorType <> value Then
                If _field.DataCol.ExtendedProperties.Contains("ValueEditorType") Then _field.DataCol.ExtendedProperties("ValueEditorType") = CInt(value) Else _field.DataCol.ExtendedProperties.Add("ValueEditorType", CInt(value))
                If Not _field.Table.NonPersistentTable Then _field.Table.Schema.NeedsSaving = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' All three strings share one stored form: items joined by Chr(20), each item being either
    ''' Name Chr(18) Value or a bare value. An absent key reads as empty.
    ''' </summary>
    Private Property ValueEditorSpec As String
        Get
            If _field.DataCol.ExtendedProperties.Contains("ValueEditorSpec") Then
                Return CStr(_field.DataCol.ExtendedProperties("ValueEditorSpec"))
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If ValueEditorSpec <> value Then
                If _field.DataCol.ExtendedProperties.Contains("ValueEditorSpec") Then _field.DataCol.ExtendedProperties("ValueEditorSpec") = value Else _field.DataCol.ExtendedProperties.Add("ValueEditorSpec", value)
                If Not _field.Table.NonPersistentTable Then _field.Table.Schema.NeedsSaving = True
            End If
        End Set
    End Property

    Public ReadOnly Property HasEditorProperties As Boolean
        Get
            ' Tests only the field-property string; the mask and validation strings have their own
            ' checks below.
            If Len(ValueEditorSpec) > 0 Then Return True Else Return False
        End Get
    End Property

    Private Property ValueEditorValidationData As String
        Get
            If _field.DataCol.ExtendedProperties.Contains("ValueEditorValidationData") Then
                Return CStr(_field.DataCol.ExtendedProperties("ValueEditorValidationData"))
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If ValueEditorValidationData <> value Then
                If _field.DataCol.ExtendedProperties.Contains("ValueEditorValidationData") Then _field.DataCol.ExtendedProperties("ValueEditorValidationData") = value Else _field.DataCol.ExtendedProperties.Add("ValueEditorValidationData", value)
                If Not _field.Table.NonPersistentTable Then _field.Table.Schema.NeedsSaving = True
            End If
        End Set
    End Property

    Public ReadOnly Property HasValidation As Boolean
        Get
            If Len(ValueEditorValidationData) > 0 Then Return True Else Return False
        End Get
    End Property

    Private Property ValueEditorMaskData As String
        Get
            If _field.DataCol.ExtendedProperties.Contains("ValueEditorMaskData") Then
                Return CStr(_field.DataCol.ExtendedProperties("ValueEditorMaskData"))
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If ValueEditorMaskData <> value Then
                If _field.DataCol.ExtendedProperties.Contains("ValueEditorMaskData") Then _field.DataCol.ExtendedProperties("ValueEditorMaskData") = value Else _field.DataCol.ExtendedProperties.Add("ValueEditorMaskData", value)
                If Not _field.Table.NonPersistentTable Then _field.Table.Schema.NeedsSaving = True
            End If
        End Set
    End Property

    Public ReadOnly Property HasMask As Boolean
        Get
            If Len(ValueEditorMaskData) > 0 Then Return True Else Return False
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Indexes the array returned by GetEnumNames with the numeric editor type.
        Return GetEnumNames(GetType(ValueEditorTypes))(CInt(ValueEditorType))
    End Function

    Public ReadOnly Property Field As cField
        Get
            Return _field
        End Get
    End Property

    Private Sub InitAllPropertyElements()
        ' The collection is assigned before parsing because each new cPropertyElement adds itself
        ' to _propElements in its constructor.
        If _propElements Is Nothing Then
            _propElements = New GenericCollection
            BuildPropertyElements(PropElementType.ValidationProp, ValueEditorValidationData)
            BuildPropertyElements(PropElementType.MaskProp, ValueEditorMaskData)
            BuildPropertyElements(PropElementType.FieldProp, ValueEditorSpec)
        End If
    End Sub

    Public Function PropElement(ByVal ElementType As PropElementType, ByVal Prop As String) As cPropertyElement
        If _propElements Is Nothing Then InitAllPropertyElements()
        ' Matching is exact on category and case-insensitive on name. A miss creates a new empty
        ' element that stays in the collection, but empty values are skipped when the string is
        ' rebuilt.
        For Each Element As cPropertyElement In _propElements
            If Element.PType = ElementType AndAlso Element.KeyName = LCase(Prop) Then Return Element
        Next
        Return New cPropertyElement(ElementType, Prop, String.Empty, Me)
    End Function

    Private Sub BuildPropertyElements(ByVal ElementCategory As PropElementType, ByVal PropString As String)
        If Len(PropString) > 0 Then
            Dim Props() As String = Split(PropString, Chr(20))
            Dim NewNode As cPropertyElement
            For ctr As Integer = LBound(Props) To UBound(Props)
                Dim Pieces() As String = Split(Props(ctr), Chr(18))
                ' Example: "Min" Chr(18) "5" splits into two pieces and yields element Min with
                ' value 5. "A" Chr(18) "B" Chr(18) "C" gives three pieces and falls to the
                ' bare-value branch, keeping only "A". All bare items of a category map to its one
                ' unnamed element, so the last one wins. A repeated name likewise overwrites the
                ' earlier value.
                If UBound(Pieces) = 1 Then
                    NewNode = PropElement(ElementCategory, Pieces(0))
                    ' Writes the field directly instead of going through PropValue, so parsing
                    ' does not rewrite the stored string or flag the schema.
                    NewNode._Value = Pieces(1)
                Else
                    NewNode = PropElement(ElementCategory, String.Empty)
                    NewNode._Value = Pieces(0)
                End If
            Next
        End If
    End Sub

    Public ReadOnly Property PropElements As GenericCollection
        Get
            If _propElements Is Nothing Then InitAllPropertyElements()
            Return _propElements
        End Get
    End Property

    Public Class cPropertyElement
        Public PType As PropElementType
        Public Name As String
        Friend _Value As String
        Private _veData As cValueEditorData
        Public Sub New(ByVal PropertyType As PropElementType, ByVal PropName As String, ByVal PropValue As String, ByVal Parent As cValueEditorData)
            PType = PropertyType
            Name = PropName
            _Value = PropValue
            _veData = Parent
            ' Parent._propElements must already exist; PropElement and InitAllPropertyElements
            ' create it before any element is built.
            Parent._propElements.Add(Me)
        End Sub

        Public Function KeyName() As String
            Return LCase(Name)
        End Function

        Public Property PropValue As String
            Get
                Return _Value
            End Get
            Set(value As String)
                _Value = value
                ' A value that is blank after trimming removes the element, so it drops out of the
                ' rebuilt string. A later lookup by that name creates a fresh empty element.
                If Len(Trim(_Value)) = 0 AndAlso _veData._propElements.IndexOf(Me) >= 0 Then _veData._propElements.RemoveAt(_veData._propElements.IndexOf(Me))
                ' Rebuilds only this element's category from all elements of that category. The
                ' result is assigned through the private setter, which flags NeedsSaving only if
                ' the string changed.
                Select Case PType
                    Case PropElementType.ValidationProp
                        _veData.ValueEditorValidationData = BuildParentString(PType)
                    Case PropElementType.MaskProp
                        _veData.ValueEditorMaskData = BuildParentString(PType)
                    Case PropElementType.FieldProp
                        _veData.ValueEditorSpec = BuildParentString(PType)
                End Select
            End Set
        End Property

        Public Overrides Function ToString() As String
            If Len(Name) > 0 Then
                ' Unnamed elements serialize as the bare value, matching the single-piece branch
                ' of the parser.
                Return Name & Chr(18) & _Value
            Else
                Return _Value
            End If
        End Function

        Private Function BuildParentString(ByVal ParentStringType As PropElementType) As String
            Dim Result As String = String.Empty
            For Each PropElement As cPropertyElement In _veData._propElements
                If PropElement.PType = ParentStringType AndAlso Len(PropElement.PropValue) > 0 Then
                    ' The separator goes only between items: Min=5 and Max=9 give "Min" Chr(18)
                    ' "5" Chr(20) "Max" Chr(18) "9".
                    If Len(Result) > 0 Then Result &= Chr(20)
                    Result &= PropElement.ToString
                End If
            Next
            Return Result
        End Function
    End Class
End Class
End Namespace
