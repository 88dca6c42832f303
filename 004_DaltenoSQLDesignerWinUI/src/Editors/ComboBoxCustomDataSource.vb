' Wraps a ComboBox so that callers set DataSource, DisplayMember and ValueMember as usual, while
' the base control is bound to a private BindingList of WrapperItem objects with fixed Display and
' Value properties. RebuildList reads each source item through the real members and drops items
' matched by the shared filter list. It then puts a placeholder at index 0 unless some kept item
' has a blank value. When the source is an IBindingList, its ListChanged events patch the wrapper
' list in place, and a Reset falls back to a full rebuild. The SelectedReal properties translate
' the selection back to source terms by skipping the placeholder.
Imports System.ComponentModel

Namespace Editors
Public Class ComboBoxCustomDataSource
    Inherits ComboBox
    ''' <summary>
    ''' this should be set to a blank string on a blank combo - otherwise it triggers 
    ''' 'controls painted Inside Of The Bind...' at runtime
    ''' </summary>
    ''' <returns></returns>
    Public Property PlaceholderText As String
        Get
            Return _placeholderText
        End Get
        Set(Value As String)
            _placeholderText = Value
            ' Only the text is stored on the field; UpdatePlaceholder pushes it into the list
            ' already built, and each later rebuild reads it again when it inserts a new
            ' placeholder.
            UpdatePlaceholder()
        End Set
    End Property

    ''' <summary>
    ''' this will be treated as the actual datasource
    ''' </summary>
    ''' <returns></returns>
    Public Overloads Property DataSource As Object
        Get
            Return _realDataSource
        End Get
        Set(Value As Object)
            ' The old list's handler is removed before the field is overwritten, since afterwards
            ' nothing would be left to detach it from; subscribing and rebuilding then work on the
            ' new source.
            UnsubscribeFromSource()
            _realDataSource = Value
            SubscribeToSource()
            RebuildList()
        End Set
    End Property
    ''' <summary>
    ''' The Member from the Datasource to be used as the display value
    ''' </summary>
    ''' <returns></returns>
    Public Overloads Property DisplayMember As String
        Get
            Return _realDisplayMember
        End Get
        Set(Value As String)
            _realDisplayMember = Value
            ' Any member change rebuilds every wrapper, because Display and Value are copied out
            ' of the source items at wrap time rather than read live.
            RebuildList()
        End Set
    End Property
    ''' <summary>
    ''' The Member from the Datasource to ber used as the associated value
    ''' </summary>
    ''' <returns></returns>
    Public Overloads Property ValueMember As String
        Get
            Return _realValueMember
        End Get
        Set(Value As String)
            _realValueMember = Value
            RebuildList()
        End Set
    End Property

    Private _realDataSource As Object
    Private _realDisplayMember As String
    Private _realValueMember As String
    Private _placeholderText As String = ""
    ''' <summary>
    ''' This is what the base ComboBox is actually bound to; each rebuild replaces it with a new
    ''' list rather than clearing it.
    ''' </summary>
    Private _wrapperList As BindingList(Of WrapperItem)
    ''' <summary>
    ''' True only while RebuildList runs; it stops a nested rebuild and makes OnSourceListChanged
    ''' ignore events raised meanwhile.
    ''' </summary>
    Private _suppressEvents As Boolean
    ''' <summary>
    ''' Holds the source only when it is an IBindingList, so the ListChanged handler can be detached
    ''' later.
    ''' </summary>
    Private _boundList As IBindingList
    ''' <summary>
    ''' Set by every rebuild and consumed by the next BindingContextChanged that finds items.
    ''' </summary>
    Private _pendingSelect As Boolean

    ''' <summary>
    ''' ComboBoxCustomDataSource.AddFilter(objLTBis, Nothing) - remove all ltbi's 
    ''' ComboBoxCustomDataSource.AddFilter(objLTBis, 2) - removes ltbi's with a value of 2
    ''' </summary>
    ''' <returns></returns>
    Private Shared _filters As New List(Of ItemFilter)

    ''' <summary>
    ''' One entry of the bound list: the source item plus the display and value pulled from it at
    ''' wrap time. Only Display raises PropertyChanged, which is what lets UpdatePlaceholder rename
    ''' the first entry in place.
    ''' </summary>
    Public Class WrapperItem
        Implements INotifyPropertyChanged

        ' ——— Backing fields & events ———
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ' ——— Public, data‑bound properties ———
        Public Property Display As String
            Get
                Return _display
            End Get
            Set(Value As String)
                _display = Value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Display)))
            End Set
        End Property

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(Value As Object)
                _value = Value
            End Set
        End Property

        Public Property RealItem As Object
            Get
                Return _realItem
            End Get
            Set(Value As Object)
                _realItem = Value
            End Set
        End Property

        Public Property IsPlaceholder As Boolean
            Get
                Return _isPlaceholder
            End Get
            Set(Value As Boolean)
                _isPlaceholder = Value
            End Set
        End Property
        ' ——— Ctor ———
        Public Sub New(display As Object, value As Object, realItem As Object, isPlaceholder As Boolean)
            ' A null display becomes an empty string; any other object is stored as its ToString
            ' text.
            _display = If(display?.ToString(), String.Empty)
            _value = value
            _realItem = realItem
            _isPlaceholder = isPlaceholder
        End Sub
        Private _display As String
        Private _value As Object
        Private _realItem As Object
        Private _isPlaceholder As Boolean
    End Class

    ''' <summary>
    ''' Returns Nothing both when nothing is selected and when the placeholder is.
    ''' </summary>
    Public ReadOnly Property SelectedRealItem As Object
        Get
            Dim wrapper As WrapperItem = TryCast(SelectedItem, WrapperItem)
            If wrapper Is Nothing OrElse wrapper.IsPlaceholder Then Return Nothing
            Return wrapper.RealItem
        End Get
    End Property

    Public ReadOnly Property SelectedRealValue As Object
        Get
            Dim wrapper As WrapperItem = TryCast(SelectedItem, WrapperItem)
            If wrapper Is Nothing OrElse wrapper.IsPlaceholder Then Return Nothing
            Return wrapper.Value
        End Get
    End Property

    ''' <summary>
    ''' SelectedIndex equivalent without the placeholder offset.
    ''' </summary>
    ''' <returns></returns>
    Public Property SelectedRealIndex As Integer
        Get
            ' Assumes the placeholder sits at index 0: base index 3 gives 2, and base index 0 or
            ' -1 gives -1.
            Return If(SelectedIndex > 0, SelectedIndex - 1, -1)
        End Get
        Set(value As Integer)
            ' Setting -1 selects base index 0, the placeholder slot; setting 0 selects base index
            ' 1.
            SelectedIndex = value + 1
        End Set
    End Property
    ''' <summary>
    ''' Only IBindingList sources get live updates; any other enumerable is read once per rebuild.
    ''' </summary>
    Private Sub SubscribeToSource()
        _boundList = TryCast(_realDataSource, IBindingList)
        If _boundList IsNot Nothing Then
            AddHandler _boundList.ListChanged, AddressOf OnSourceListChanged
        End If
    End Sub
    Private Sub UnsubscribeFromSource()
        If _boundList IsNot Nothing Then
            RemoveHandler _boundList.ListChanged, AddressOf OnSourceListChanged
            _boundList = Nothing
        End If
    End Sub
    Private Sub OnSourceListChanged(sender As Object, e As ListChangedEventArgs)
        ' Changes raised while a rebuild runs are ignored, since the rebuild reads the whole
        ' source afresh.
        If _suppressEvents Then Return

        ' Source index n maps to wrapper index n + 1 while the placeholder sits at 0, else to n.
        ' This holds only while no source item was dropped by a filter.
        Dim offset As Integer = If(_wrapperList.Count > 0 AndAlso _wrapperList(0).IsPlaceholder, 1, 0)
        Select Case e.ListChangedType
            Case ListChangedType.ItemAdded
                ' With a placeholder present, a source item added at index 2 is inserted at
                ' wrapper index 3.
                Dim realItem = GetItemAt(e.NewIndex)
                Dim wrap = CreateWrapper(realItem)
                _wrapperList.Insert(e.NewIndex + offset, wrap)

            Case ListChangedType.ItemDeleted
                _wrapperList.RemoveAt(e.NewIndex + offset)

            Case ListChangedType.ItemChanged
                Dim realItem = GetItemAt(e.NewIndex)
                Dim wrap = CreateWrapper(realItem)
                ' The wrapper is replaced rather than edited, since Value and RealItem raise no
                ' PropertyChanged.
                _wrapperList(e.NewIndex + offset) = wrap

            Case ListChangedType.ItemMoved
                ' A move is done as a remove followed by an insert, both shifted by the same
                ' offset.
                Dim moved = _wrapperList(e.OldIndex + offset)
                _wrapperList.RemoveAt(e.OldIndex + offset)
                _wrapperList.Insert(e.NewIndex + offset, moved)

            Case ListChangedType.Reset
                ' A Reset carries no usable index, so the whole list is rebuilt.
                RebuildList()
        End Select
    End Sub

    ''' <summary>
    ''' Indexed access needs an IList; for any other source, or an index out of range, Nothing is
    ''' returned and the caller wraps it as an empty entry.
    ''' </summary>
    Private Function GetItemAt(index As Integer) As Object
        Dim list = TryCast(_realDataSource, IList)
        If list IsNot Nothing AndAlso index >= 0 AndAlso index < list.Count Then
            Return list(index)
        End If
        Return Nothing
    End Function
    Private Sub RebuildList()
        If _suppressEvents Then Return
        _suppressEvents = True
        Try
            ' The selected value is captured from the old list before it is replaced, then
            ' restored by value once the new list is bound.
            Dim keep = SelectedRealValue
            _wrapperList = New BindingList(Of WrapperItem)
            Dim hasBlank As Boolean = False
            If _realDataSource IsNot Nothing Then
                Dim enumerable = TryCast(_realDataSource, IEnumerable)
                If enumerable IsNot Nothing Then
                    For Each item In enumerable
                        Dim wrapper = CreateWrapper(item)
                        If Not IsExcluded(wrapper.Display, wrapper.Value) Then
                            _wrapperList.Add(wrapper)
                            ' An item whose value is Nothing or prints as empty already serves as
                            ' the blank choice, so no placeholder is added; e.g. a source
                            ' containing a row with value "" is shown without an extra entry.
                            If wrapper.Value Is Nothing OrElse String.IsNullOrEmpty(wrapper.Value.ToString()) Then
                                hasBlank = True
                            End If
                        End If
                    Next
                End If
            End If
            If hasBlank = False Then
                _wrapperList.Insert(0, New WrapperItem(_placeholderText, Nothing, Nothing, True))
            End If
            ' The base members are set before DataSource, so the base binds straight to the
            ' wrapper's Display and Value properties.
            MyBase.DisplayMember = "Display"
            MyBase.ValueMember = "Value"
            MyBase.DataSource = _wrapperList
            If Not keep Is Nothing Then Me.SelectedValue = keep
            _pendingSelect = True

        Finally
            ' Cleared in Finally so that an exception while binding doesn't leave the control
            ' ignoring every later source change and rebuild.
            _suppressEvents = False
        End Try
    End Sub

    Protected Overrides Sub OnBindingContextChanged(e As EventArgs)
        MyBase.OnBindingContextChanged(e)
        ' Runs after the control joins a binding context; with a rebuild pending and any items
        ' present, it selects index 0, which is the placeholder when one was inserted.
        If _pendingSelect AndAlso Items.Count > 0 Then
            _pendingSelect = False
            SelectedIndex = 0
        End If
    End Sub

    Private Sub UpdatePlaceholder()
        ' Before the first rebuild there is no list. Afterwards the first entry's Display is
        ' rewritten in place, raising PropertyChanged for the binding, and the control repaints.
        If _wrapperList IsNot Nothing AndAlso _wrapperList.Count > 0 Then
            _wrapperList(0).Display = _placeholderText
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Display and value are read once here, so later changes on the source item reach the list
    ''' only through an ItemChanged event or a rebuild.
    ''' </summary>
    Private Function CreateWrapper(item As Object) As WrapperItem
        Dim dispVal = GetPropertyValue(item, _realDisplayMember)
        Dim valVal = GetPropertyValue(item, _realValueMember)
        Return New WrapperItem(dispVal, valVal, item, False)
    End Function

    ''' <summary>
    ''' A blank member name, or one not found among the item's TypeDescriptor properties, falls back
    ''' to item.ToString(); e.g. "Name" on an object with a Name property returns that value, while
    ''' "Nmae" returns the ToString text.
    ''' </summary>
    Private Function GetPropertyValue(item As Object, propName As String) As Object
        If item Is Nothing Then
            Return Nothing
        ElseIf String.IsNullOrEmpty(propName) Then
            Return item.ToString()
        Else
            Dim props = TypeDescriptor.GetProperties(item)
            Dim propDesc = props(propName)
            Return If(propDesc IsNot Nothing, propDesc.GetValue(item), item.ToString())
        End If
    End Function
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            ' Detaches from the source list so that the source's event no longer holds a reference
            ' to this control.
            UnsubscribeFromSource()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Adds to the list shared by all instances; a Nothing match means any value, so
    ''' AddFilter(Nothing, Nothing) excludes every item.
    ''' </summary>
    Public Shared Sub AddFilter(displayMatch As Object, valueMatch As Object, Optional ignoreDisplayCase As Boolean = True, Optional ignoreValueCase As Boolean = True)
        AddFilter(New ItemFilter() With {
                  .DisplayMatch = displayMatch,
                  .ValueMatch = valueMatch,
                  .IgnoreDisplayCase = ignoreDisplayCase,
                  .IgnoreValueCase = ignoreValueCase})
    End Sub

    Public Shared Sub AddFilter(itm As ItemFilter)
        _filters.Add(itm)
    End Sub
    Public Shared Sub ClearFilters()
        _filters.Clear()
    End Sub
    ''' <summary>
    ''' Replaces the filters rather than appending to them; passing Nothing leaves no filters.
    ''' </summary>
    Public Shared Sub SetFilters(filters As IEnumerable(Of ItemFilter))
        ' snapshot the caller’s collection
        _filters = New List(Of ItemFilter)(If(filters, Enumerable.Empty(Of ItemFilter)()))
    End Sub
    ''' <summary>
    ''' An item is excluded as soon as any one filter matches it.
    ''' </summary>
    Private Shared Function IsExcluded(displayVal As Object, valueVal As Object) As Boolean
        For Each f In _filters
            If f.Matches(displayVal, valueVal) Then Return True
        Next
        Return False
    End Function

    Public Class ItemFilter
        Public Property DisplayMatch As Object
        Public Property ValueMatch As Object
        Public Property IgnoreDisplayCase As Boolean = True
        Public Property IgnoreValueCase As Boolean = True

        ''' <summary>
        ''' Both sides must match; with DisplayMatch Nothing and ValueMatch 2, any item whose value
        ''' equals 2 is excluded, whatever its display text.
        ''' </summary>
        Public Function Matches(display As Object, value As Object) As Boolean
            Return MatchesSingle(display, DisplayMatch, IgnoreDisplayCase) AndAlso
                         MatchesSingle(value, ValueMatch, IgnoreValueCase)
        End Function
        ''' <summary>
        ''' Object.Equals on boxed values is type-sensitive, so an Integer 2 does not match a Long 2
        ''' unless one side is a string.
        ''' </summary>
        Private Function MatchesSingle(actual As Object, filter As Object, ignoreCase As Boolean) As Boolean
            ' null filter = “don’t care”
            If filter Is Nothing Then Return True

            ' treat Nothing, DBNull.Value as the same
            If actual Is Nothing OrElse IsDBNull(actual) Then
                ' This is reached only with a non-null filter, so it returns True just when the
                ' filter is DBNull: a DBNull filter matches both Nothing and DBNull values.
                Return filter Is Nothing OrElse IsDBNull(filter)
            End If
            If filter Is Nothing OrElse IsDBNull(filter) Then
                Return False
            End If
            ' strings: optional case‑insensitive
            If TypeOf actual Is String OrElse TypeOf filter Is String Then
                ' If either side is a string, both are compared as text, so an Integer value 2
                ' matches the filter "2".
                Dim comp = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
                Return String.Equals(actual.ToString(), filter.ToString(), comp)
            End If

            ' numbers, bools, enums, dates, etc. — fall back to Equals
            Return actual.Equals(filter)
        End Function
    End Class


End Class
End Namespace
