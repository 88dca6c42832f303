''' <summary>
''' Renumbers the TabIndex of every control under a container by position.
''' </summary>
Public Class TabOrderManager
    Private ReadOnly _container As Control

    Public Enum TabScheme
        ''' <summary>Row by row: by Top, then by Left.</summary>
        AcrossFirst
    End Enum

    Public Sub New(ByVal container As Control)
        _container = container
    End Sub

    Public Sub SetTabOrder(ByVal scheme As TabScheme)
        SetTabOrder(_container, scheme)
    End Sub

    Private Shared Sub SetTabOrder(ByVal parent As Control, ByVal scheme As TabScheme)
        Dim children As New List(Of Control)(parent.Controls.Cast(Of Control))
        children.Sort(Function(a, b) If(a.Top <> b.Top, a.Top.CompareTo(b.Top), a.Left.CompareTo(b.Left)))
        For i As Integer = 0 To children.Count - 1
            children(i).TabIndex = i
            SetTabOrder(children(i), scheme)
        Next
    End Sub
End Class
