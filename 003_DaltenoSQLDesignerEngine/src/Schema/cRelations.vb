Imports Dalteno.SQLDesigner.Engine.Schema

Namespace Schema

  ''' <summary>
  ''' Represents a collection of <see cref="cRelation">Relationships</see>
  ''' </summary>
  ''' <remarks>Relationships represent the allowed join definitions between <see cref="cTable">tables</see></remarks>
  Public Class cRelations
    Inherits CollectionBase

    ''' <summary>
    ''' Initializes a collection of cRelations for each <see cref="System.Data.DataRelation">DataRelation</see> on a parent DataTable
    ''' </summary>
    ''' <param name="parentTbl">The parent DataTable to check for child DataRelations</param>
    Public Sub New(ByVal parentTbl As DataTable)
      If Not parentTbl Is Nothing Then
        ' Each cRelation constructor already registers itself with both tables. Add ignores
        ' duplicates, so the calls here do not create double entries.
        For Each rel As DataRelation In parentTbl.ChildRelations
          Dim cRel As New cRelation(rel)
          Add(cRel)
          CType(rel.ChildTable.ExtendedProperties("cTable"), cTable).ParentRelations.Add(cRel)
        Next
        ' This collection then becomes the parent table's child relation list.
        CType(parentTbl.ExtendedProperties("cTable"), cTable).ChildRelations = Me
      End If
    End Sub

    ''' <summary>
    ''' Adds a relationship to the collection
    ''' </summary>
    ''' <param name="Relation">The relationship to add</param>
    Public Sub Add(ByVal Relation As cRelation)
      ' Duplicates are ignored, so a relation appears once per list.
      If Not List.Contains(Relation) Then
        List.Add(Relation)
      End If
    End Sub

    ''' <summary>
    ''' Clears all relationships
    ''' </summary>
    Public Sub Clear()
      ' Walks backwards because Remove shrinks the list.
      For item As Integer = (Count - 1) To 0 Step -1
        Me.Remove(Me.Item(item))
      Next
    End Sub

    ''' <summary>
    ''' Removes a relationship from the collection, and the underlying DataRelationship
    ''' </summary>
    ''' <param name="Relation">The relationship to remove</param>
    Public Sub Remove(ByVal Relation As cRelation)
      If List.Contains(Relation) Then
        ' The relation leaves this list before the opposite side is touched, so the nested Remove
        ' on the other collection finds it gone and does not call back.
        List.Remove(Relation)
      End If

      ' Which side this collection is decides which opposite list, and which table's constraint
      ' named after the relation, are cleaned up here.
      If Object.ReferenceEquals(Relation.ChildTable.ParentRelations, Me) Then
        If Relation.ParentTable.ChildRelations.Contains(Relation) Then Relation.ParentTable.ChildRelations.Remove(Relation)
        If Relation.ParentTable.DataTbl.Constraints.Contains(Relation.DataRel.RelationName) Then Relation.ParentTable.DataTbl.Constraints.Remove(Relation.DataRel.RelationName)
      ElseIf Object.ReferenceEquals(Relation.ParentTable.ChildRelations, Me) Then
        If Relation.ChildTable.ParentRelations.Contains(Relation) Then Relation.ChildTable.ParentRelations.Remove(Relation)
        If Relation.ChildTable.DataTbl.Constraints.Contains(Relation.DataRel.RelationName) Then Relation.ChildTable.DataTbl.Constraints.Remove(Relation.DataRel.RelationName)
      End If

      ' The DataSet relation is only removed while still registered, so whichever nested call runs
      ' first drops it.
      If Relation.ParentTable.DataTbl.DataSet.Relations.Contains(Relation.DataRel.RelationName) Then Relation.ParentTable.DataTbl.DataSet.Relations.Remove(Relation.DataRel)

      If Relation.RelationUI IsNot Nothing Then
        ' Cleared after closing so a second Remove does not close the UI again.
        Relation.RelationUI.Close()
        Relation.RelationUI = Nothing
      End If
    End Sub

    Public Function Item(ByVal Index As Integer) As cRelation
      If Not (List.Item(Index) Is Nothing) Then
        Return CType(List.Item(Index), cRelation)
      Else
        Throw New ArgumentOutOfRangeException("Index", String.Format("Item {0} was requested and the collection contains only {1} items.", _
          Index, Count))
      End If
    End Function

    ''' <summary>
    ''' Tests if the specified relationship is contained in the list
    ''' </summary>
    ''' <param name="Relation">The relationship to search for</param>
    Public Function Contains(ByVal Relation As cRelation) As Boolean
      Return List.Contains(Relation)
    End Function

    ''' <summary>
    ''' Checks if the collection contains any relation that includes the specified field as either a parent or child component
    ''' </summary>
    ''' <param name="field">the field to check for</param>
    Public Function Contains(ByVal field As cField) As Boolean
      ' True if any relation uses the field as parent or child.
      For Each rel As cRelation In Me
        If rel.Contains(field) Then Return True
      Next
      Return False
    End Function
  End Class
End Namespace
