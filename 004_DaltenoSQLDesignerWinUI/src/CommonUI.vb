' Shared WinForms pieces for a query designer: a context menu that re-raises item clicks and
' hovers as events, menu items for schema elements, comparison operators, value sources, sort
' directions and aggregate functions, a list box item wrapper, and a property grid drop-down
' editor for enum values. Most menu items handle a click by casting GetContextMenu to
' ContextMenuEx and calling onMenuItemSelected, which raises ElementSelected with the item as
' sender plus a reference object. So these items must live in a ContextMenuEx: otherwise the cast
' throws. AggregateMenuItem is the exception; it reports child clicks through its own parent item.
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema

Public Class CommonUI

    Shared _nagCount As Integer
#Region "Generic WinUI Classes"
    Public Enum ValueTemplatePart
        TextPart = 0
        ValueItem = 1
        ValueList = 3
    End Enum

    <System.ComponentModel.ToolboxItem(False)>
    Public Class ContextMenuEx : Inherits ContextMenu
        Private _owner As uRowBase
        Private _valueID As Integer

        Public Event ElementSelected As RowMenuEventHandler
        Public Event ElementHighlighted As RowMenuEventHandler

        ''' <summary>
        ''' Friend so that only the menu item classes in this assembly can raise the events on the
        ''' menu's behalf.
        ''' </summary>
        Friend Sub onMenuItemSelected(ByVal sender As Object, ByVal RefObject As Object)
            RaiseEvent ElementSelected(sender, RefObject)
        End Sub

        Friend Sub onMenuItemHighlight(ByVal sender As Object, ByVal RefObject As Object)
            RaiseEvent ElementHighlighted(sender, RefObject)
        End Sub

        Public Property [Owner]() As uRowBase
            Get
                Return _owner
            End Get
            Set(ByVal Value As uRowBase)
                _owner = Value
            End Set
        End Property

        Public Property ValueID() As Integer
            Get
                Return _valueID
            End Get
            Set(ByVal Value As Integer)
                _valueID = Value
            End Set
        End Property
    End Class

#End Region
#Region "Menu Items"

#Region "Field Menu"
    Public Class SchemaElementMenuItem : Inherits MenuItem

        'cSchemaElement (Ptr)
        Dim _element As cSchemaElement
        'cSchemaElement (Ptr)

        Public Sub New(element As cSchemaElement)
            MyBase.New()
            Me.Text = element.ToString
            If element.SchemaElementType = SchemaElementTypes.FieldElement Then
                ' For field elements only the text after the last pipe is shown, e.g.
                ' "Orders|Customer|Name" gives LastIndexOf at the second pipe, Substring yields
                ' "|Name" and TrimStart leaves "Name"; other element types keep the full ToString
                ' text.
                If element.ToString.IndexOf("|") > -1 Then Me.Text = Me.Text.Substring(Me.Text.LastIndexOf("|")).TrimStart("|"c)
            End If
            ' Unlike the non-persistent item, setting Element here does not change Text, so a
            ' later reassignment leaves the caption as built in the constructor.
            Me.Element = element

        End Sub

        Public Property Element() As cSchemaElement
            Get
                Return _element
            End Get
            Set(ByVal Value As cSchemaElement)
                _element = Value
            End Set
        End Property


        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' The schema element travels as RefObject so the handler need not cast the sender;
            ' MyBase.OnClick is not called, so the item's own Click event never fires and
            ' ContextMenuEx.ElementSelected is the only notification.
            CType(Me.GetContextMenu, ContextMenuEx).onMenuItemSelected(Me, Me.Element)
        End Sub

        Protected Overrides Sub OnSelect(ByVal e As System.EventArgs)
            ' OnSelect runs when the item is highlighted by mouse or keyboard, letting subscribers
            ' preview the element through ElementHighlighted before any click.
            CType(Me.GetContextMenu, ContextMenuEx).onMenuItemHighlight(Me, Me.Element)
        End Sub
    End Class

    ''' <summary>
    ''' Plain data node; Children lets these nodes form a tree that callers can turn into nested
    ''' menu items.
    ''' </summary>
    Public Class cNonPersistentTableSchemaElement
        Public FieldName As String
        Public Children() As cNonPersistentTableSchemaElement
        Public IsField As Boolean
        Public DisplayName As String
    End Class

    Public Class NonPersistentTableSchemaElementMenuItem : Inherits MenuItem
        Dim _element As cNonPersistentTableSchemaElement

        Public Sub New(element As cNonPersistentTableSchemaElement)
            MyBase.New()
            Me.Element = element
        End Sub

        Public Property Element() As cNonPersistentTableSchemaElement
            Get
                Return _element
            End Get
            Set(ByVal Value As cNonPersistentTableSchemaElement)
                _element = Value
                ' Text follows DisplayName on every assignment; assigning Nothing keeps the
                ' previous caption.
                If Not Value Is Nothing Then
                    Me.Text = Value.DisplayName
                End If
            End Set
        End Property


        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            CType(Me.GetContextMenu, ContextMenuEx).onMenuItemSelected(Me, Me.Element)
        End Sub

        Protected Overrides Sub OnSelect(ByVal e As System.EventArgs)
            CType(Me.GetContextMenu, ContextMenuEx).onMenuItemHighlight(Me, Me.Element)
        End Sub
    End Class
#End Region

#Region "Operator Menu"

    Public Class OperatorMenuItem : Inherits MenuItem

        'cComparisonType (Ptr)
        Dim _operator As cComparisonType
        'cComparisonType (Ptr)

        Public Sub New(ComparisonOperator As cComparisonType)
            MyBase.New()
            ' The caption is the operator's ToString, and the operator itself is passed as
            ' RefObject on click.
            Me.Text = ComparisonOperator.ToString
            Me.ComparisonOperator = ComparisonOperator
        End Sub

        Public Property ComparisonOperator() As cComparisonType
            Get
                Return _operator
            End Get
            Set(ByVal Value As cComparisonType)
                _operator = Value
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' There is no OnSelect override, so hovering an operator never raises
            ' ElementHighlighted.
            CType(Me.GetContextMenu, ContextMenuEx).onMenuItemSelected(Me, Me.ComparisonOperator)
        End Sub
    End Class
#End Region

#Region "Value Menu"

    ''' <summary>
    ''' Passes Nothing as RefObject on click, so subscribers must cast the sender to read
    ''' ValueSource, AlternateEditor and ValuePart.
    ''' </summary>
    Public Class ValueMenuItem : Inherits MenuItem

        Dim _ValuePart As ValueTemplatePart
        Dim _ValueIndex As Integer

        Private _valSource As ValueSourceTypes
        Private _alternate As Boolean

        Public Sub New(ByVal Text As String, ByVal ValueSource As ValueSourceTypes)
            MyBase.New()
            Me.Text = Text
            _valSource = ValueSource
        End Sub

        ''' <summary>
        ''' Same as the two-argument constructor but also records whether the alternate editor
        ''' should be used; the other overload leaves it False.
        ''' </summary>
        Public Sub New(ByVal Text As String, ByVal ValueSource As ValueSourceTypes, alternateEditor As Boolean)
            MyBase.New()
            Me.Text = Text
            _valSource = ValueSource
            _alternate = alternateEditor
        End Sub

        Public Property ValueSource() As ValueSourceTypes
            Get
                Return _valSource
            End Get
            Set(ByVal Value As ValueSourceTypes)
                _valSource = Value
            End Set
        End Property

        Public Property AlternateEditor() As Boolean
            Get
                Return _alternate
            End Get
            Set(ByVal Value As Boolean)
                _alternate = Value
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' The sender is the only carrier of this item's settings; MyBase.OnClick is skipped,
            ' so the item's Click event does not fire.
            CType(Me.GetContextMenu, ContextMenuEx).onMenuItemSelected(Me, Nothing)
        End Sub

        Public Property ValuePart() As ValueTemplatePart
            Get
                Return _ValuePart
            End Get
            Set(ByVal Value As ValueTemplatePart)
                _ValuePart = Value
            End Set
        End Property
    End Class
#End Region

#Region "Sort Menu"
    Public Class SortPositionMenuItem : Inherits System.Windows.Forms.MenuItem
        'cReturnField (Ptr)
        Dim _field As cReturnField
        'cReturnField (Ptr)
        Dim _sortDirection As sortDirections

        Public Sub New(ByVal field As cReturnField, ByVal Direction As sortDirections)
            MyBase.New()

            _sortDirection = Direction
            _field = field

            ' A direction outside these three cases leaves the caption as the base constructor set
            ' it.
            Select Case Direction
                Case sortDirections.Ascending
                    Me.Text = "Ascending"
                Case sortDirections.Descending
                    Me.Text = "Descending"
                Case sortDirections.None
                    Me.Text = "Not Sorted"
            End Select
        End Sub

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' RefObject is Nothing; the handler reads field and Direction from the sender. Unlike
            ' the other items, the base OnClick also runs, so the item's own Click event fires
            ' after ElementSelected.
            CType(Me.GetContextMenu, ContextMenuEx).onMenuItemSelected(Me, Nothing)
            MyBase.OnClick(e)
        End Sub

        Public Property field() As cReturnField
            Get
                Return _field
            End Get
            Set(ByVal Value As cReturnField)
                _field = Value
            End Set
        End Property

        Public Property Direction() As sortDirections
            Get
                Return _sortDirection
            End Get
            Set(ByVal Value As sortDirections)
                _sortDirection = Value
            End Set
        End Property
    End Class
#End Region

#Region "Aggregation Menu"
    ''' <summary>
    ''' Plays two roles: a parent built by the text-only or parameterless constructor holds one
    ''' child per aggregate function, and each child, built with a function, reports its click
    ''' through the parent's AggregateFunctionClick event.
    ''' </summary>
    Public Class AggregateMenuItem : Inherits MenuItem
        Public Event AggregateFunctionClick(ByVal sender As AggregateMenuItem, ByVal e As EventArgs)

        Dim _AggType As AggregateFunctions
        Dim _aggregationInvalidForRow As Boolean

        Public Sub New()
            ' Default caption for the parent menu; the real work happens in the text-only
            ' overload.
            Me.New("Aggregation...")

        End Sub

        Public Sub New(ByVal text As String)
            MyBase.New(text)

            ' Children use the text-and-function constructor, which adds no submenu, so the
            ' nesting stays one level deep.
            With Me.MenuItems
                .Add(New AggregateMenuItem("No Aggregation", AggregateFunctions.None))
                .Add(New AggregateMenuItem("Average", AggregateFunctions.fnAvg))
                .Add(New AggregateMenuItem("Count", AggregateFunctions.fnCount))
                .Add(New AggregateMenuItem("Count Unique", AggregateFunctions.fnCountDistinct))
                .Add(New AggregateMenuItem("Max", AggregateFunctions.fnMax))
                .Add(New AggregateMenuItem("Min", AggregateFunctions.fnMin))
                .Add(New AggregateMenuItem("Sum", AggregateFunctions.fnSum))
            End With
            _aggregationInvalidForRow = False
        End Sub

        Public Sub New(ByVal text As String, ByVal aggregateFunction As AggregateFunctions)
            MyBase.New(text)
            Me.AggregateFunction = aggregateFunction
        End Sub

        Protected Overridable Sub OnAggregateMenuClick(ByVal sender As AggregateMenuItem)
            RaiseEvent AggregateFunctionClick(sender, New EventArgs())
        End Sub


        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' Only children whose Parent is an AggregateMenuItem notify it, with the clicked child
            ' as sender; the parent itself is hosted in some other menu and so raises nothing when
            ' clicked.
            If TypeOf Me.Parent Is AggregateMenuItem Then CType(Me.Parent, AggregateMenuItem).OnAggregateMenuClick(Me)
            MyBase.OnClick(e)
        End Sub

        Public Property AggregateFunction() As AggregateFunctions
            Get
                Return _AggType
            End Get
            Set(ByVal Value As AggregateFunctions)
                _AggType = Value
            End Set
        End Property

        ''' <summary>
        ''' Treats InvalidAggregates as a bit set: a child is disabled when all its bits are set in
        ''' the mask. For example, a mask of fnSum Or fnAvg disables Sum and Average and re-enables
        ''' Count. The None child ignores the mask and follows EnableNone; children of other types
        ''' are left untouched.
        ''' </summary>
        Public Sub DisableAggregateFunctions(ByVal InvalidAggregates As AggregateFunctions, ByVal EnableNone As Boolean)
            Dim _menu As MenuItem
            For Each _menu In Me.MenuItems
                If TypeOf _menu Is AggregateMenuItem Then
                    If CType(_menu, AggregateMenuItem).AggregateFunction = AggregateFunctions.None Then
                        _menu.Enabled = EnableNone
                    Else
                        Dim lVal As AggregateFunctions = CType(_menu, AggregateMenuItem).AggregateFunction
                        If (InvalidAggregates And lVal) = lVal Then
                            _menu.Enabled = False
                        Else
                            _menu.Enabled = True
                        End If
                    End If
                End If
            Next _menu
        End Sub

        ''' <summary>
        ''' Overload by flag rather than mask: every function child is enabled or disabled together,
        ''' while None still follows EnableNone.
        ''' </summary>
        Public Sub DisableAggregateFunctions(ByVal DisableAll As Boolean, ByVal EnableNone As Boolean)
            Dim _menu As MenuItem
            For Each _menu In Me.MenuItems
                If TypeOf _menu Is AggregateMenuItem Then
                    If CType(_menu, AggregateMenuItem).AggregateFunction = AggregateFunctions.None Then
                        _menu.Enabled = EnableNone
                    Else
                        _menu.Enabled = Not DisableAll
                    End If
                End If
            Next _menu
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            ' Clears the event's backing delegate so the disposed item no longer holds references
            ' to its subscribers.
            AggregateFunctionClickEvent = Nothing
        End Sub
    End Class
#End Region
#End Region

#Region "ListBox Supporting Classes"
    ''' <summary>
    ''' Signature shared by ContextMenuEx's events: the sender is the menu item and RefObject is the
    ''' item's payload, or Nothing for value and sort items.
    ''' </summary>
    Public Delegate Sub RowMenuEventHandler(ByVal sender As Object, ByVal RefObject As Object)

    ''' <summary>
    ''' ListBox item wrapper: ToString returns the display text so list controls show it, while
    ''' ValueMember carries the payload and Reference is an optional extra string, empty when the
    ''' two-argument constructor is used.
    ''' </summary>
    Public Class ListBoxMember
        Private _valMember As Object
        Private _disp As String
        Private _reference As String

        Public Property ValueMember() As Object
            Get
                Return _valMember
            End Get
            Set(ByVal Value As Object)
                _valMember = Value
            End Set
        End Property

        Public Sub New(ByVal valMember As Object, ByVal dispMember As String)
            Me.New(valMember, dispMember, String.Empty)
        End Sub

        Public Sub New(ByVal valMember As Object, ByVal dispMember As String, ByVal Reference As String)
            _valMember = valMember
            _disp = dispMember
            _reference = Reference
        End Sub

        Public Property DisplayMember() As String
            Get
                Return _disp
            End Get
            Set(ByVal Value As String)
                _disp = Value
            End Set
        End Property

        Public Property Reference() As String
            Get
                Return _reference
            End Get
            Set(ByVal Value As String)
                _reference = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return _disp
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Property grid editor that shows an enum property as a drop-down: a checked list when the
    ''' enum type carries FlagsAttribute, otherwise a single-select list.
    ''' </summary>
    Public Class EnumEditor : Inherits System.Drawing.Design.UITypeEditor

        ''' <summary>
        ''' Kept as a field so ItemSelected can close the drop-down that EditValue opened.
        ''' </summary>
        Private m_objService As System.Windows.Forms.Design.IWindowsFormsEditorService

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Wired only to the single-select list, so picking one item ends the edit at once; the
        ''' flags list stays open for multiple checks.
        ''' </summary>
        Private Sub ItemSelected(ByVal sender As Object, ByVal e As EventArgs)
            '//Close the drop down control if it is assigned.
            If m_objService IsNot Nothing Then
                m_objService.CloseDropDown()
            End If

        End Sub

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Without a context, an instance or a provider, the incoming value is returned
            ' unchanged.
            If (Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing) Then
                m_objService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)

                If Not m_objService Is Nothing Then
                    ' The property type is expected to be an enum; GetValues and Parse below rely
                    ' on it.
                    Dim objType As Type = context.PropertyDescriptor.PropertyType
                    Dim objAttributes() As Object = objType.GetCustomAttributes(False)
                    Dim intOption, lngOption, intIdx As Integer
                    Dim intResult As Integer
                    Dim objOptions As Array
                    Dim bolFlags As Boolean


                    ' CInt assumes the enum's values fit in an Integer.
                    intOption = CInt(value)
                    objOptions = [Enum].GetValues(objType)
                    For intIdx = 0 To objAttributes.Length - 1
                        ' Matches the FlagsAttribute type exactly; one match is enough to switch
                        ' to the checked list.
                        If objAttributes(intIdx).GetType.Equals(GetType(FlagsAttribute)) Then
                            bolFlags = True
                            Exit For
                        End If
                    Next intIdx
                    If bolFlags Then
                        Dim objCheckList As New CheckedListBox
                        Dim bolCheck As Boolean

                        objCheckList.BorderStyle = BorderStyle.None
                        objCheckList.CheckOnClick = True
                        For intIdx = 0 To objOptions.Length - 1
                            lngOption = CInt(objOptions.GetValue(intIdx))
                            ' Members with value zero or below are not listed, because they cannot
                            ' be tested as bits; clearing every check therefore yields zero.
                            If lngOption > 0 Then
                                ' A member is checked when all its bits are in the current value,
                                ' e.g. current 5 with member 4 gives 5 And 4 = 4, checked, while
                                ' member 2 gives 0, unchecked.
                                bolCheck = ((intOption And lngOption) = lngOption)
                                objCheckList.Items.Add([Enum].Parse(objType, CStr(objOptions.GetValue(intIdx))), bolCheck)
                            End If
                        Next intIdx
                        ' Shrinks the list to fit its items but never grows it beyond the default
                        ' height.
                        If objCheckList.Height > objCheckList.Items.Count * objCheckList.ItemHeight Then
                            objCheckList.Height = objCheckList.Items.Count * objCheckList.ItemHeight
                        End If
                        '//Display the checklist in the DropDown
                        m_objService.DropDownControl(objCheckList)

                        '//Update the value. We need to use the actual checked items part of the checklistbox.
                        For intIdx = 0 To objCheckList.CheckedItems.Count - 1
                            ' The result is rebuilt from scratch by OR-ing every checked member's
                            ' value into intResult, which starts at zero, rather than by editing
                            ' the old value.
                            lngOption = CInt([Enum].Parse(objType, CStr(objCheckList.CheckedItems(intIdx))))
                            intResult = intResult Or lngOption
                        Next intIdx
                        ' ToObject turns the combined integer back into the enum type so the
                        ' property grid can assign it.
                        value = [Enum].ToObject(objType, intResult)
                    Else
                        Dim objListBox As New ListBox

                        objListBox.BorderStyle = BorderStyle.None
                        For intIdx = 0 To objOptions.Length - 1
                            objListBox.Items.Add([Enum].Parse(objType, CStr(objOptions.GetValue(intIdx))))
                        Next intIdx

                        ' Selecting the current value before the handler is attached keeps this
                        ' initial selection from closing the drop-down; if the value is not in the
                        ' list, IndexOf gives -1 and nothing is selected.
                        objListBox.SelectedIndex = objListBox.Items.IndexOf(value)
                        AddHandler objListBox.SelectedIndexChanged, AddressOf ItemSelected
                        If objListBox.Height > objListBox.Items.Count * objListBox.ItemHeight Then
                            objListBox.Height = objListBox.Items.Count * objListBox.ItemHeight
                        End If
                        '//Display the listbox in the dropdown
                        m_objService.DropDownControl(objListBox)
                        ' CStr gives the member name, which Parse maps back to the enum; if
                        ' nothing is selected the original value is kept.
                        If Not objListBox.SelectedItem Is Nothing Then value = [Enum].Parse(objType, CStr(objListBox.SelectedItem))
                    End If
                End If
            End If
            ' Every path ends here, returning either the edited value or the untouched original.
            Return value
        End Function

    End Class
End Class
