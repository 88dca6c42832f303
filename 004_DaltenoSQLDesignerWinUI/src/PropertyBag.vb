Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' One property that a PropertyBag shows in a PropertyGrid.
''' </summary>
Public Class PropertySpec
  ''' <summary>
  ''' These are the extra attributes from AddAttributeRange; GetProperties merges them with the
  ''' category, description and the others.
  ''' </summary>
  Private ReadOnly _attributes As New List(Of Attribute)

  Public Sub New(ByVal name As String, ByVal displayName As String, ByVal type As Type, ByVal category As String, ByVal description As String)
    Me.Name = name
    Me.DisplayName = displayName
    Me.Type = type
    Me.Category = category
    Me.Description = description
  End Sub

  Public Sub New(ByVal name As String, ByVal displayName As String, ByVal type As Type, ByVal category As String, ByVal description As String, ByVal defaultValue As Object)
    Me.New(name, displayName, type, category, description)
    Me.DefaultValue = defaultValue
  End Sub

  ''' <param name="typeConverter">The name of a TypeConverter type; empty for the type's own converter.</param>
  Public Sub New(ByVal name As String, ByVal displayName As String, ByVal type As Type, ByVal category As String, ByVal description As String, ByVal defaultValue As Object, ByVal editor As Type, ByVal typeConverter As String)
    Me.New(name, displayName, type, category, description, defaultValue)
    Me.Editor = editor
    Me.TypeConverter = typeConverter
  End Sub

  Public ReadOnly Property Name As String
  Public ReadOnly Property DisplayName As String
  Public ReadOnly Property Type As Type
  Public ReadOnly Property Category As String
  Public ReadOnly Property Description As String
  ''' <summary>
  ''' DefaultValue is the only writable setting; ShouldSerializeValue compares the current value
  ''' against it.
  ''' </summary>
  Public Property DefaultValue As Object
  Public ReadOnly Property Editor As Type
  Public ReadOnly Property TypeConverter As String

  ''' <summary>
  ''' Returns a new array on each call, so changing it does not change the spec.
  ''' </summary>
  Public ReadOnly Property Attributes As Attribute()
    Get
      Return _attributes.ToArray
    End Get
  End Property

  ''' <summary>
  ''' Adds attributes to the descriptor the grid sees, and returns the spec itself.
  ''' </summary>
  Public Function AddAttributeRange(ByVal ParamArray attrs() As Attribute) As PropertySpec
    ' Returns Me so a call can chain, e.g. New
    ' PropertySpec(...).AddAttributeRange(ReadOnlyAttribute.Yes), which makes the descriptor's
    ' IsReadOnly True.
    _attributes.AddRange(attrs)
    Return Me
  End Function
End Class

Public Class PropertySpecCollection
  Inherits System.Collections.ObjectModel.Collection(Of PropertySpec)

  Public Sub AddRange(ByVal specs() As PropertySpec)
    For Each spec As PropertySpec In specs
      Add(spec)
    Next
  End Sub

  ''' <summary>
  ''' With Count 0 this declares specs(-1), an empty array, so an empty collection gives an empty
  ''' result.
  ''' </summary>
  Public Function ToArray() As PropertySpec()
    Dim specs(Count - 1) As PropertySpec
    CopyTo(specs, 0)
    Return specs
  End Function
End Class

Public Class PropertySpecEventArgs
  Inherits EventArgs

  Public Sub New(ByVal prop As PropertySpec, ByVal value As Object)
    Me.Prop = prop
    Me.Value = value
  End Sub

  Public ReadOnly Property Prop As PropertySpec
  ''' <summary>
  ''' Value is writable so a GetValue handler can fill it in.
  ''' </summary>
  Public Property Value As Object
End Class

''' <summary>
''' A set of properties for a PropertyGrid whose values are read and written through the GetValue
''' and SetValue events.
''' </summary>
Public Class PropertyBag
  Implements ICustomTypeDescriptor

  ''' <summary>
  ''' The bag stores no values. A GetValue handler must set e.Value, and a SetValue handler must
  ''' keep the value itself.
  ''' </summary>
  Public Event GetValue As PropertySpecEventHandler
  Public Event SetValue As PropertySpecEventHandler

  ''' <summary>
  ''' The collection is read each time GetProperties runs, so specs added later show up the next
  ''' time the grid asks for properties.
  ''' </summary>
  Public ReadOnly Property Properties As New PropertySpecCollection

  Private Function OnGetValue(ByVal spec As PropertySpec) As Object
    ' e.Value starts as Nothing; if no handler sets it, the grid shows Nothing. With several
    ' handlers, the last assignment wins.
    Dim e As New PropertySpecEventArgs(spec, Nothing)
    RaiseEvent GetValue(Me, e)
    Return e.Value
  End Function

  Private Sub OnSetValue(ByVal spec As PropertySpec, ByVal value As Object)
    RaiseEvent SetValue(Me, New PropertySpecEventArgs(spec, value))
  End Sub

  ''' <summary>
  ''' Ties one spec to the bag. The component argument of every override is ignored, and all reads
  ''' and writes go through the bag's events.
  ''' </summary>
  Private Class PropertySpecDescriptor
    Inherits PropertyDescriptor
    Private ReadOnly _bag As PropertyBag
    Private ReadOnly _spec As PropertySpec

    Public Sub New(ByVal spec As PropertySpec, ByVal bag As PropertyBag, ByVal attrs() As Attribute)
      MyBase.New(spec.Name, attrs)
      _bag = bag
      _spec = spec
    End Sub

    Public Overrides ReadOnly Property ComponentType As Type
      Get
        Return _bag.GetType
      End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
      Get
        ' Attributes here are the merged array built in GetProperties, so only a spec given
        ' ReadOnlyAttribute.Yes is read-only.
        Return Attributes.Matches(ReadOnlyAttribute.Yes)
      End Get
    End Property

    Public Overrides ReadOnly Property PropertyType As Type
      Get
        Return _spec.Type
      End Get
    End Property

    ''' <summary>
    ''' With no reset, the grid offers no Reset command, and ResetValue does nothing.
    ''' </summary>
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
      Return False
    End Function

    Public Overrides Function GetValue(ByVal component As Object) As Object
      Return _bag.OnGetValue(_spec)
    End Function

    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
      _bag.OnSetValue(_spec, value)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
      ' The grid shows a value in bold when this is True. The shared Equals compares values, so a
      ' boxed 5 against a default of 5 gives False. Nothing against Nothing also gives False. Each
      ' call raises GetValue again.
      Return Not Equals(GetValue(component), _spec.DefaultValue)
    End Function
  End Class

  ''' <summary>
  ''' The filter argument is ignored: every spec becomes a descriptor. Its own attributes come
  ''' first, then those built from its settings.
  ''' </summary>
  Private Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
    Dim descriptors As New List(Of PropertyDescriptor)
    For Each spec As PropertySpec In Properties
      Dim attrs As New List(Of Attribute)(spec.Attributes)
      ' A Nothing category adds no CategoryAttribute, so the grid uses its default category.
      If spec.Category IsNot Nothing Then attrs.Add(New CategoryAttribute(spec.Category))
      If spec.Description IsNot Nothing Then attrs.Add(New DescriptionAttribute(spec.Description))
      If spec.DisplayName IsNot Nothing Then attrs.Add(New DisplayNameAttribute(spec.DisplayName))
      ' The editor is registered as a UITypeEditor, the base type the grid asks for.
      If spec.Editor IsNot Nothing Then attrs.Add(New EditorAttribute(spec.Editor, GetType(UITypeEditor)))
      ' The converter is named by type name and resolved through TypeDescriptor. An empty name
      ' adds nothing, so the property type's own converter applies.
      If Not String.IsNullOrEmpty(spec.TypeConverter) Then attrs.Add(New TypeConverterAttribute(spec.TypeConverter))
      descriptors.Add(New PropertySpecDescriptor(spec, Me, attrs.ToArray))
    Next
    Return New PropertyDescriptorCollection(descriptors.ToArray)
  End Function

  Private Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
    Return GetProperties(New Attribute() {})
  End Function

  ''' <summary>
  ''' Passing True describes the bag's real type without calling back into this
  ''' ICustomTypeDescriptor implementation, which would otherwise recurse.
  ''' </summary>
  Private Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
    Return TypeDescriptor.GetAttributes(Me, True)
  End Function

  Private Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
    Return TypeDescriptor.GetClassName(Me, True)
  End Function

  Private Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
    Return TypeDescriptor.GetComponentName(Me, True)
  End Function

  Private Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
    Return TypeDescriptor.GetConverter(Me, True)
  End Function

  Private Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
    Return TypeDescriptor.GetDefaultEvent(Me, True)
  End Function

  ''' <summary>
  ''' No property is marked as the default.
  ''' </summary>
  Private Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
    Return Nothing
  End Function

  Private Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
    Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
  End Function

  Private Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
    Return TypeDescriptor.GetEvents(Me, True)
  End Function

  Private Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
    Return TypeDescriptor.GetEvents(Me, attributes, True)
  End Function

  ''' <summary>
  ''' The bag owns every property, so the grid passes the bag as the component to each descriptor.
  ''' </summary>
  Private Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
    Return Me
  End Function
End Class
