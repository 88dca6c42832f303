' Keeps the list of cTable wrappers for a schema's DataSet and handles their teardown. Adding a
' DataSet or a DataTable wraps each table, which registers itself in the table's
' ExtendedProperties, and then builds child relations for it. Remove detaches fields, relations,
' constraints and the drawn table, then drops the table from both the DataSet and this list.
Option Explicit On
Option Strict On
Option Compare Binary

Imports Dalteno.SQLDesigner.Engine.Common


Namespace Schema


    Public Class cTables
        Inherits CollectionBase

        Private _schemaDset As DataSet

        Public Sub New(ByVal SchemaDataset As DataSet)
            _schemaDset = SchemaDataset
        End Sub

        ''' <summary>
        ''' Gives the position of the DataTable within its own DataSet, which matches this list only
        ''' while both hold the tables in the same order.
        ''' </summary>
        Public Function IndexOf(ByVal Table As cTable) As Integer
            Return Table.DataTbl.DataSet.Tables.IndexOf(Table.DataTbl)
        End Function

        Public Sub Add(ByVal Table As cTable)
            MyBase.List.Add(Table)
        End Sub

        ''' <summary>
        ''' Every table is wrapped before any child relations are built, so each table already
        ''' carries its cTable entry when a cRelations is created.
        ''' </summary>
        Public Sub Add(ByVal DSet As DataSet)
            If DSet Is Nothing Then
                Exit Sub
            End If
            Dim tbl As DataTable
            For Each tbl In DSet.Tables
                Me.Add(New cTable(tbl))
            Next
            For Each tbl In DSet.Tables
                CType(tbl.ExtendedProperties("cTable"), cTable).ChildRelations = New cRelations(tbl)
            Next
        End Sub

        Public Sub Add(ByVal DTbl As DataTable)
            If DTbl Is Nothing Then
                Exit Sub
            End If
            Me.Add(New cTable(DTbl))
            CType(DTbl.ExtendedProperties("cTable"), cTable).ChildRelations = New cRelations(DTbl)
        End Sub

        Public Sub Remove(ByVal Table As cTable)
            If Table Is Nothing Then
                Exit Sub
            End If
            ' The schema is read before the table leaves the DataSet, because afterward the lookup
            ' through the DataSet is no longer available.
            Dim S As cSchema = Table.Schema
            Table.Fields.Clear()
            Table.ChildRelations.Clear()
            Table.ParentRelations.Clear()
            Dim c As ConstraintCollection = Me._schemaDset.Tables(Table.DataTbl.TableName).Constraints
            ' Walks backwards so RemoveAt does not shift constraints not yet visited; constraints
            ' that CanRemove refuses are left in place.
            For iConstraintNum As Integer = (c.Count - 1) To 0 Step -1
                If c.CanRemove(c(iConstraintNum)) Then
                    c.RemoveAt(iConstraintNum)
                End If
            Next
            If Table.TableUI IsNot Nothing Then
                Table.Schema.GUI.RemoveTable(Table)
            End If
            Me._schemaDset.Tables.Remove(Table.DataTbl)
            MyBase.List.Remove(Table)
            If S IsNot Nothing Then
                S.NeedsSaving = True
                S.RaiseSchemaTableRemoved()
            End If
        End Sub

        ''' <summary>
        ''' Removes from the end because Remove shrinks the list; being Shadows, it runs only
        ''' through a cTables reference, not through CollectionBase.
        ''' </summary>
        Public Shadows Sub Clear()
            For i As Integer = (Me.Count - 1) To 0 Step -1
                Me.Remove(Me.Item(i))
            Next
        End Sub

        Public Function Item(ByVal Index As Integer) As cTable
            If MyBase.List.Item(Index) IsNot Nothing Then
                Return CType(MyBase.List.Item(Index), cTable)
            Else
                Throw New ArgumentOutOfRangeException("Index", String.Format("Item {0} was requested and the collection contains only {1} items.", Index, Me.Count))
            End If
        End Function

        Public Function Contains(ByVal Table As cTable) As Boolean
            Return MyBase.List.Contains(Table)
        End Function

    End Class

End Namespace
