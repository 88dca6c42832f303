' Wraps one schema item, a table, a field, a value function or a plain group label, as a node that
' can hold child nodes, so callers can build a tree or menu of schema elements. The item is kept
' as an untyped object next to a SchemaElementTypes tag, and each typed accessor casts it only
' when the tag matches, returning Nothing or 0 otherwise. Children are added one at a time into a
' collection created on the first add. Sort reorders them so groups come before other kinds and
' fields follow their DisplayOrder. ExtCount is a counter that this class only stores on behalf of
' callers.
Option Explicit On
Option Strict On
Option Compare Binary

Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

Namespace Schema


    Public Class cSchemaElement
        Private _SchemaElementType As SchemaElementTypes
        ''' <summary>
        ''' Holds a cTable, cField, cValueFunction or group label according to _SchemaElementType.
        ''' The two must agree, because every accessor casts by the tag and a mismatch makes CType
        ''' throw.
        ''' </summary>
        Private _SchemaObject As Object
        ''' <summary>
        ''' Selects which comparison label ToString shows for a function element; it stays 0 when
        ''' the two-argument constructor is used.
        ''' </summary>
        Private _ValueFunctionIndex As Integer
        ''' <summary>
        ''' Stays Nothing until the first AddChild, so Children can return Nothing while NumChildren
        ''' returns 0.
        ''' </summary>
        Private _myChildren As GenericCollection
        Private _extCount As Integer

        ''' <summary>
        ''' Chains to the general constructor, then keeps the index that ToString uses to pick the
        ''' function's comparison label.
        ''' </summary>
        Sub New(ByVal SchemaElementType As SchemaElementTypes, ByVal ValueFunction As cValueFunction, ByVal ValueFunctionIndex As Integer)
            Me.New(SchemaElementType, CType(ValueFunction, Object))
            Me._ValueFunctionIndex = ValueFunctionIndex
        End Sub

        Sub New(ByVal SchemaElementType As SchemaElementTypes, ByVal SchemaObject As Object)
            Me._SchemaElementType = SchemaElementType
            Me._SchemaObject = SchemaObject
        End Sub

        Public ReadOnly Property SchemaElementType() As SchemaElementTypes
            Get
                Return _SchemaElementType
            End Get
        End Property

        ''' <summary>
        ''' A field element answers with the table that owns the field, so callers get a table for
        ''' both tables and fields; functions and groups give Nothing.
        ''' </summary>
        Public ReadOnly Property TableObject() As cTable
            Get
                Select Case _SchemaElementType
                    Case SchemaElementTypes.TableElement
                        Return CType(_SchemaObject, cTable)
                    Case SchemaElementTypes.FieldElement
                        Return CType(_SchemaObject, cField).Table
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        Public ReadOnly Property FieldObject() As cField
            Get
                If Me._SchemaElementType = SchemaElementTypes.FieldElement Then
                    Return CType(Me._SchemaObject, cField)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property ValueFunction() As cValueFunction
            Get
                If Me._SchemaElementType = SchemaElementTypes.FunctionElement Then
                    Return CType(Me._SchemaObject, cValueFunction)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reports 0 for any element that is not a function, whatever index was passed in.
        ''' </summary>
        Public ReadOnly Property ValueFunctionIndex() As Integer
            Get
                If Me._SchemaElementType = SchemaElementTypes.FunctionElement Then
                    Return Me._ValueFunctionIndex
                Else
                    Return 0
                End If
            End Get
        End Property

        ''' <summary>
        ''' Because this shadows rather than overrides Object.ToString, only calls made through a
        ''' cSchemaElement reference reach it; code holding the element as Object gets the base
        ''' text. For a function shown with its comparison, index 1 with
        ''' ComparisonTypesDisplayName(1) = "Less than" and DisplayName "Today" gives "Less than
        ''' Today".
        ''' </summary>
        Public Shadows Function ToString() As String
            Select Case _SchemaElementType
                Case SchemaElementTypes.TableElement
                    Return CType(_SchemaObject, cTable).DisplayName
                Case SchemaElementTypes.FieldElement
                    Return CType(_SchemaObject, cField).DisplayName
                Case SchemaElementTypes.FunctionElement
                    If CType(_SchemaObject, cValueFunction).ShowComparisonInMenu Then
                        Return CType(_SchemaObject, cValueFunction).ComparisonTypesDisplayName(_ValueFunctionIndex) & " " & CType(_SchemaObject, cValueFunction).DisplayName
                    Else
                        Return CType(_SchemaObject, cValueFunction).DisplayName
                    End If
                Case SchemaElementTypes.GroupElement
                    Return Convert.ToString(_SchemaObject)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' A Nothing child is ignored, and the child collection is created on first use.
        ''' </summary>
        Public Sub AddChild(ByVal ChildElement As cSchemaElement)
            If ChildElement Is Nothing Then
                Exit Sub
            End If
            If _myChildren Is Nothing Then
                _myChildren = New GenericCollection
            End If
            _myChildren.Add(ChildElement)
        End Sub

        Public Function NumChildren() As Integer
            If (_myChildren Is Nothing) Then
                Return 0
            Else
                Return _myChildren.Count
            End If
        End Function

        ''' <summary>
        ''' Only an index at or above the count is checked here; an element with no children throws
        ''' for any index.
        ''' </summary>
        Public ReadOnly Property Child(ByVal Index As Integer) As cSchemaElement
            Get
                If _myChildren IsNot Nothing Then
                    If Index < _myChildren.Count Then
                        Return CType(_myChildren(Index), cSchemaElement)
                    Else
                        Throw New ArgumentOutOfRangeException("Index", String.Format("Index out of range. Schema Element has {0} children, but, child {1} was requested.", _myChildren.Count, Index))
                    End If
                Else
                    Throw New ArgumentOutOfRangeException("Index", String.Format("Schema Element has no children, but, child {0} was requested.", Index))
                End If
            End Get
        End Property

        Public ReadOnly Property Children() As GenericCollection
            Get
                Return _myChildren
            End Get
        End Property

        Public Property ExtCount() As Integer
            Get
                Return _extCount
            End Get
            Set(ByVal Value As Integer)
                _extCount = Value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing while no child has been added.
        ''' </summary>
        Public Sub Sort()
            If _myChildren IsNot Nothing Then
                _myChildren.Sort(New cSchemaElementComparer)
            End If
        End Sub

        Private Class cSchemaElementComparer
            Implements IComparer

            ''' <summary>
            ''' Two fields sort by DisplayOrder ascending, e.g. 2 against 5 gives -3. A group as x
            ''' sorts before any non-group y, and a non-group x sorts after a group y. Every other
            ''' pair compares equal.
            ''' </summary>
            Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                ' Arguments that are not cSchemaElement throw ArgumentException; AddChild only
                ' accepts cSchemaElement, so a collection filled through it sorts without this
                ' error.
                Dim SchX As cSchemaElement
                Dim SchY As cSchemaElement
                If TypeOf x Is cSchemaElement Then
                    SchX = CType(x, cSchemaElement)
                Else
                    Throw New ArgumentException("Object is not of type cSchemaElement", "x")
                End If
                If TypeOf y Is cSchemaElement Then
                    SchY = CType(y, cSchemaElement)
                Else
                    Throw New ArgumentException("Object is not of type cSchemaElement", "y")
                End If
                If SchX.SchemaElementType = SchY.SchemaElementType AndAlso _
                        SchX.SchemaElementType = SchemaElementTypes.FieldElement Then
                    Return SchX.FieldObject.DisplayOrder - SchY.FieldObject.DisplayOrder
                ElseIf SchX.SchemaElementType = SchemaElementTypes.GroupElement AndAlso _
                        Not (SchY.SchemaElementType = SchemaElementTypes.GroupElement) Then
                    Return -1
                ElseIf SchY.SchemaElementType = SchemaElementTypes.GroupElement AndAlso _
                        Not (SchX.SchemaElementType = SchemaElementTypes.GroupElement) Then
                    Return 1
                End If
                Return 0
            End Function

        End Class

    End Class

End Namespace
