' A drop-down checked list that lets the user pick several rows of a bound DataTable or DataView.
' It reports the picks both as a string array of value-member values and as a comma-joined display
' string. DataSource binds the list and keeps a DataView, which the Value setter walks to turn an
' incoming string array back into check states by position. Check changes, whether they come from
' the user or from the setter, pass through _skipItemCheckProcessing. This lets the ItemCheck
' handler apply each change once and then push the new text through UpdateDisplayValue to
' ChangeDisplayValue listeners.
Imports Dalteno.SQLDesigner.Engine.Common

Namespace Editors
    Public Class MultiSelectList
        ''' <summary>
        ''' Keeps the DataView behind the list, even when a DataTable was assigned, because the
        ''' Value setter walks it to decide which list positions to check.
        ''' </summary>
        Private _DataSource As System.Data.DataView
        ''' <summary>
        ''' Holds the array last passed to the Value setter; the Value getter does not read it back
        ''' and rebuilds its result from the list instead.
        ''' </summary>
        Private _value As String()

        'allows us to prevent IStateCollection to change while in the ItemCheck event
        Private _skipItemCheckProcessing As Boolean

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Joins the text of each checked item with ", " and trims the trailing separator, so
        ''' checked items A and B give "A, B, " and then "A, B"; with nothing checked it returns
        ''' Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property DisplayValue() As String
            Get
                Dim val As String
                Dim c As Object
                Dim count As Integer
                For Each c In lst_Values.CheckedItems
                    val &= lst_Values.GetItemText(c) & ", "
                    count += 1
                Next
                If val Is Nothing Then
                    Return Nothing
                Else
                    Return val.TrimEnd(","c, " "c)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the text of each checked item in checked order; with none checked, the array is
        ''' declared with upper bound -1 and is therefore empty.
        ''' </summary>
        Public ReadOnly Property DisplayValueArray() As String()
            Get
                Dim valArray(lst_Values.CheckedItems.Count - 1) As String
                Dim c As Integer
                For c = 0 To lst_Values.CheckedItems.Count - 1
                    valArray(c) = lst_Values.GetItemText(lst_Values.CheckedItems.Item(c))
                Next
                If valArray Is Nothing Then
                    Return Nothing
                Else
                    Return valArray
                End If
            End Get
        End Property

        ''' <summary>
        ''' Maps a bound value to the string form used in Value arrays: Nothing becomes an empty
        ''' string, DBNull or text that IsNullTextToken accepts becomes NullValueToken, and anything
        ''' else goes through CStr.
        ''' </summary>
        Private Function NullCorrect(ByVal obj As Object) As String
            If obj Is Nothing Then
                Return String.Empty
            Else
                If obj Is DBNull.Value OrElse IsNullTextToken(CStr(obj)) Then
                    Return NullValueToken
                Else
                    Return CStr(obj)
                End If
            End If
        End Function

        Public Overrides Property Value() As Object
            Get
                ' Builds the result from the value-member field of each checked row, in
                ' checked-index order, so rows valued 5 and DBNull give {"5", NullValueToken}; it
                ' returns Nothing rather than an empty array when nothing is checked.
                Dim c, i As Integer
                If lst_Values.CheckedItems.Count > 0 Then
                    Dim checkedValues(lst_Values.CheckedItems.Count - 1) As String
                    For Each i In lst_Values.CheckedIndices
                        checkedValues(c) = NullCorrect(DirectCast(lst_Values.Items.Item(i), System.Data.DataRowView)(Me.valMember))
                        c += 1
                    Next
                    Return checkedValues
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Object)

                Dim i, c, index As Integer
                ' Only Nothing or a string array is accepted; any other type raises
                ' FormatException before any check state changes.
                If Value Is Nothing OrElse TypeOf Value Is String() Then
                    Me._value = DirectCast(Value, String())
                    Try
                        'to prevet the itemcheck event to cascadingly mess with the lst_Values.CheckedItems we use this
                        'so that we set (force) all the items state and then verify which ones are the right ones
                        _skipItemCheckProcessing = True
                        'uncheck all items (state check)
                        For Each i In lst_Values.CheckedIndices
                            lst_Values.SetItemCheckState(i, CheckState.Unchecked)
                        Next

                        'check the right items
                        If Not _value Is Nothing Then
                            Dim view As System.Data.DataRowView
                            ' Matches by position: c advances once per row of _DataSource and is
                            ' used as the list index, so this expects the list items to be in the
                            ' same order as the view. With rows valued 1, 2, 3 and an incoming
                            ' {"2"}, only index 1 is checked, and NullValueToken in the array
                            ' selects null rows because both sides go through NullCorrect.
                            For Each view In _DataSource
                                index = Array.IndexOf(_value, NullCorrect(view.Item(valMember)))
                                If index > -1 Then
                                    lst_Values.SetItemCheckState(c, CheckState.Checked)
                                End If
                                c += 1
                            Next
                        End If
                    Finally
                        _skipItemCheckProcessing = False
                    End Try
                    ' Runs after the flag is cleared, so listeners get one ChangeDisplayValue for
                    ' the whole update instead of one per item.
                    UpdateDisplayValue(DisplayValue)
                Else
                    Throw New System.FormatException(String.Format("Expecting string array but recieved '{0}'", TypeName(Value)))
                End If
            End Set
        End Property

        Public Overrides Property DataSource() As Object
            Get
                Return _DataSource
            End Get
            Set(ByVal Value As Object)
                ' Accepts a DataTable through its DefaultView, a DataView, or Nothing; other types
                ' raise FormatException and leave the list binding untouched.
                If TypeOf Value Is System.Data.DataTable Then
                    Me._DataSource = DirectCast(Value, System.Data.DataTable).DefaultView
                ElseIf TypeOf Value Is System.Data.DataView Then
                    Me._DataSource = DirectCast(Value, System.Data.DataView)
                ElseIf Value Is Nothing Then
                    Me._DataSource = Nothing
                Else
                    Throw New System.FormatException(String.Format("Expecting DataTable or DataView but recieved '{0}'", TypeName(Value)))
                End If
                ' Reads dispMember and valMember, so these must already be set when DataSource is
                ' assigned; PopupEditor sets them before DataSource when it attaches a popup.
                Me.lst_Values.DisplayMember = Me.dispMember
                Me.lst_Values.ValueMember = Me.valMember
                ' A new BindingContext gives the list its own currency manager, so moving through
                ' the list does not shift the position of other controls bound to the same table.
                Me.lst_Values.BindingContext = New BindingContext
                Me.lst_Values.DataSource = Value
            End Set
        End Property

        ''' <summary>
        ''' ItemCheck fires before the new state is stored, so the handler applies e.NewValue itself
        ''' under the flag. This makes CheckedItems current before DisplayValue is read, and the
        ''' nested ItemCheck raised by that call does nothing.
        ''' </summary>
        Private Sub lst_Values_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lst_Values.ItemCheck
            If _skipItemCheckProcessing = False Then
                Try
                    _skipItemCheckProcessing = True
                    lst_Values.SetItemCheckState(e.Index, e.NewValue)
                    UpdateDisplayValue(DisplayValue)
                Finally
                    _skipItemCheckProcessing = False
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Keeps the base member and the list's own DisplayMember in step; ValueMember below does
        ''' the same for the value field.
        ''' </summary>
        Public Overrides Property DisplayMember() As String
            Get
                Return MyBase.DisplayMember
            End Get
            Set(ByVal Value As String)
                MyBase.DisplayMember = Value
                Me.lst_Values.DisplayMember = Value
            End Set
        End Property

        Public Overrides Property ValueMember() As String
            Get
                Return MyBase.ValueMember
            End Get
            Set(ByVal Value As String)
                MyBase.ValueMember = Value
                Me.lst_Values.ValueMember = Value
            End Set
        End Property

        ''' <summary>
        ''' Tab, Escape and Return, pressed either on the form or in the list, hide the popup.
        ''' </summary>
        Private Sub KeyDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, lst_Values.KeyDown
            Select Case e.KeyCode
                Case Keys.Tab, Keys.Escape, Keys.Return
                    Me.Hide()
            End Select
        End Sub

        ''' <summary>
        ''' Tab is picked out here, ahead of normal key routing, for messages whose number is listed
        ''' in msgs, and passed to KeyDownHandler; the key then still goes on to the base
        ''' processing.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
            Dim msgs() As Integer = New Integer() {(256)}
            If (Array.IndexOf(msgs, msg.Msg) <> -1) Then
                Select Case keyData
                    Case Keys.Tab
                        KeyDownHandler(Me, New KeyEventArgs(keyData))
                        Exit Select
                End Select
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class
End Namespace
