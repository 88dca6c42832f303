Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine.Query

Namespace Schema

  ''' <summary>
  ''' Represents a collection of <see cref="cField">field definitions</see>
  ''' </summary>
  Public Class cFields
    Inherits CollectionBase

    ''' <summary>
    ''' Initializes the list of cFields from an existing <see cref="DataTable">DataTable</see>
    ''' </summary>
    Public Sub New(ByVal tbl As DataTable)
      ' A null table gives an empty collection with no UI refresh. Relations use this to hold
      ' their parent and child field lists.
      If Not tbl Is Nothing Then
        For Each col As DataColumn In tbl.Columns
          Dim field As New cField(col)
          Add(field)
        Next
        CreateUIObjects()
      End If
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reaches the owning table through the first field. Does nothing on an empty collection,
    ''' without a GUI, or without a table UI.
    ''' </summary>
    Public Sub CreateUIObjects()
      If List.Count > 0 _
      AndAlso Me.Item(0).Table.Schema.HasGUI Then
        If Not (Me.Item(0).Table.TableUI Is Nothing) Then
          Me.Item(0).Table.TableUI.RefreshNames()
        End If
      End If
    End Sub

    ''' <summary>
    ''' Adds a <see cref="cField">field</see> to the collection
    ''' </summary>
    ''' <param name="FieldObj">the field to add to the collection</param>
    Public Sub Add(ByVal FieldObj As cField)
      List.Add(FieldObj)
    End Sub

    ''' <summary>
    ''' Clears all fields
    ''' </summary>
    Public Sub Clear()
      ' Walks backwards because each Remove shrinks the list. If a Remove throws, the fields at
      ' lower indexes stay in place.
      For item As Integer = (Count - 1) To 0 Step -1
        Me.Remove(Me.Item(item))
      Next
    End Sub

    ''' <summary>
    ''' Removes a <see cref="cField">field</see> from the collection, and the underlying DataTable/DataSet.
    ''' </summary>
    ''' <param name="FieldObj">The field to remove</param>
    ''' <remarks>This method will remove any expressions or primary keys that depend on the specified field</remarks>
    Public Sub Remove(ByVal FieldObj As cField)
      If Not FieldObj Is Nothing Then
        ' While a relation or constraint still holds the column, those are stripped first and the
        ' check is then repeated.
        If Not FieldObj.Table.DataTbl.Columns.CanRemove(FieldObj.DataCol) Then
          RemoveDependanciesForField(FieldObj)
        End If

        If FieldObj.Table.DataTbl.Columns.CanRemove(FieldObj.DataCol) Then
          List.Remove(FieldObj)
          If FieldObj.Table.Schema.HasGUI _
          AndAlso Not (FieldObj.Table Is Nothing) _
          AndAlso Not (FieldObj.Table.TableUI Is Nothing) Then
            FieldObj.Table.TableUI.RemoveField(FieldObj)
          End If
          FieldObj.Table.DataTbl.Columns.Remove(FieldObj.DataCol)
        Else
          Throw New ArgumentException(String.Format("Unable to delete the field '{0}', due to a relationship that could not be deleted or an expression column that depends on this field.", FieldObj.DisplayName))
        End If
      End If
    End Sub

    Public Function Item(ByVal Index As Integer) As cField
      If Not (List.Item(Index) Is Nothing) Then
        Return CType(List.Item(Index), cField)
      Else
        Throw New ArgumentOutOfRangeException("Index", String.Format("Item {0} was requested and the collection contains only {1} items.", _
          Index, Count))
      End If
    End Function

    ''' <summary>
    ''' Checks if the ccollection contains the specified field object
    ''' </summary>
    ''' <param name="Field">The field object to check for</param>
    Public Function Contains(ByVal Field As cField) As Boolean
      Return List.Contains(Field)
    End Function

    ''' <summary>
    ''' The first field in collection order whose field name or alias equals the text wins. Returns
    ''' Nothing when nothing matches.
    ''' </summary>
    Public Function FindByName(ByVal FieldName As String) As cField
      For Each field As cField In Me
        If field.FieldName = FieldName Then Return field
        If field.AliasName = FieldName Then Return field
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Finds the actual datacolumn objects for a collection of cField objects against their parent DataTable
    ''' </summary>
    Public Shared Function FieldsToDataColumns(ByVal Fields() As cField) As DataColumn()
      ' The result keeps the input order. Each column is looked up by name in that field's own
      ' table, and an empty array gives an empty result.
      Dim columns(UBound(Fields)) As DataColumn
      For item As Integer = 0 To UBound(Fields)
        columns(item) = Fields(item).Table.DataTbl.Columns.Item(Fields(item).FieldName)
      Next item
      Return columns
    End Function

    Public Shared Function FieldsToNames(ByVal Fields() As cField) As String()
      Dim result(UBound(Fields)) As String
      For item As Integer = 0 To UBound(Fields)
        result(item) = Fields(item).FieldName
      Next
      Return result
    End Function

    Public Shared Function RemoveDependanciesForField(ByVal Field As cField) As Boolean
      ' Dependent relations and the Unique flag are only cleared when the column's table belongs
      ' to a DataSet.
      If Not (Field.DataCol.Table.DataSet Is Nothing) Then
        Dim deps() As cRelation = Field.Table.GetDependentRelationsForField(Field)
        If Not (deps Is Nothing) Then
          For depitem As Integer = 0 To deps.Length - 1
            deps(depitem).Remove()
          Next
        End If
        Field.DataCol.Unique = False
      End If
      If Not Field.DataCol.Table.Columns.CanRemove(Field.DataCol) Then
        Dim cc As ConstraintCollection = Field.DataCol.Table.Constraints
        Dim uc As UniqueConstraint

        ' Walks backwards because matching constraints are removed during the loop. Only unique
        ' constraints that include this column are dropped, and only while the column is not
        ' flagged Unique.
        For index As Integer = (cc.Count - 1) To 0 Step -1
          If TypeOf (cc(index)) Is UniqueConstraint Then
            uc = CType(cc(index), UniqueConstraint)
            For colndx As Integer = 0 To (uc.Columns.Length - 1)
              If uc.Columns(colndx) Is Field.DataCol _
              AndAlso Not (Field.DataCol.Unique) Then
                cc.Remove(uc)
                Exit For
              End If
            Next
          End If
        Next
      End If
      ' True when nothing is left that blocks removing the column.
      Return Field.DataCol.Table.Columns.CanRemove(Field.DataCol)
    End Function
  End Class
End Namespace
