' Lets the user pick which comparison types one field allows. The Value setter binds the dialog to
' a field's property and fills a checked list with the default comparison types for the field's
' data type. It then checks the names in the field's saved list, or every item when that list is
' Nothing, and sets an initial dirty state. OK, or answering Yes when closing with unsaved
' changes, saves through PersistChanges. Check changes mark the dialog dirty unless the list's Tag
' is set during programmatic checking.
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

Public Class fFieldComparisonsEditor

    ''' <summary>
    ''' The property being edited; Value returns it unchanged after editing, since the selection is
    ''' written onto the owning field.
    ''' </summary>
    Private _csp As cSchemaPropertyBag.CompositeStringProperty
    Private _field As cField
    ''' <summary>
    ''' Default comparison types for the field's data type, which also serve as the list items.
    ''' </summary>
    Private _defCollection As New GenericCollection
    ''' <summary>
    ''' The field's saved names; Nothing means all defaults apply.
    ''' </summary>
    Private _defChoices() As String
    Private _NewList() As String
    Private _dirty As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Overrides Property Value() As Object
        Get
            Return _csp
        End Get
        Set(ByVal Value As Object)
            _csp = CType(Value, cSchemaPropertyBag.CompositeStringProperty)
            _field = CType(_csp.OwningObject, cField)

            'change names for field and field type
            grp.Text = _field.FieldName
            _defCollection = _field.Table.Schema.ComparisonTypes.DefaultFieldComparisonTypesList(_field.FieldDataType)
            SetupList()
            _defChoices = _field.ComparisonTypeList
            Me.AssignUIChecks(_defChoices)
            _NewList = GetUIChecks()
            ' Flags the dialog dirty when the saved list does not match the checks. For example,
            ' if three names are saved but only two match a default, two items are checked, and
            ' the length difference of 2 against 3 sets _dirty.
            If (_defChoices Is Nothing AndAlso _NewList IsNot Nothing AndAlso _NewList.Length <> _defCollection.Count) OrElse
            (_defChoices IsNot Nothing AndAlso _NewList Is Nothing) OrElse
            (_defChoices IsNot Nothing AndAlso _NewList IsNot Nothing AndAlso _defChoices.Length <> _NewList.Length) Then _dirty = True
        End Set
    End Property
    ''' <summary>
    ''' Each item wraps the comparison type and uses its ComparisonTypeName as the display text that
    ''' AssignUIChecks and GetUIChecks match on.
    ''' </summary>
    Private Sub SetupList()
        Dim _compare As cComparisonType

        If _defCollection.Count <> 0 Then
            For Each _compare In _defCollection
                Me.lst_ComparisonTypes.Items.Add(New CommonUI.ListBoxMember(_compare, _compare.ComparisonTypeName))
            Next
        End If
    End Sub
    Private Sub AssignUIChecks(ByVal Choices() As String)
        'prevent setting dirty in all of this loop
        'dirty will be set when they are finished checking 
        'off OKs
        lst_ComparisonTypes.Tag = 1
        Dim _count As Integer = Me.lst_ComparisonTypes.Items.Count - 1
        For _index As Integer = 0 To _count
            ' A Nothing list means every default is allowed, so every item is checked.
            If Choices Is Nothing OrElse Array.IndexOf(Choices, CType(lst_ComparisonTypes.Items(_index), CommonUI.ListBoxMember).DisplayMember) >= 0 Then
                lst_ComparisonTypes.SetItemChecked(_index, True)
            Else
                lst_ComparisonTypes.SetItemChecked(_index, False)
            End If
        Next
        'reset dirty flag protection
        lst_ComparisonTypes.Tag = Nothing
    End Sub
    Private Function GetUIChecks() As String()
        Dim _return() As String
        Dim _count As Integer = Me.lst_ComparisonTypes.Items.Count - 1
        For _index As Integer = 0 To _count
            If lst_ComparisonTypes.GetItemChecked(_index) Then
                ' The array grows by one for each checked item, and stays Nothing when no item is
                ' checked, which callers treat as an empty selection.
                If _return Is Nothing Then
                    ReDim _return(0)
                Else
                    ReDim Preserve _return(UBound(_return) + 1)
                End If
                _return(UBound(_return)) = CType(lst_ComparisonTypes.Items(_index), CommonUI.ListBoxMember).DisplayMember
            End If
        Next
        Return _return
    End Function
    ''' <summary>
    ''' Checks every item; the Tag is Nothing here, so each change marks the dialog dirty.
    ''' </summary>
    Private Sub btn_Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Reset.Click
        Dim _count As Integer = Me.lst_ComparisonTypes.Items.Count - 1
        For _index As Integer = 0 To _count
            lst_ComparisonTypes.SetItemChecked(_index, True)
        Next
    End Sub
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = DialogResult.Cancel
        ' Clearing the flag stops the Closing handler from offering to save discarded changes.
        _dirty = False
        Me.Hide()
    End Sub
    Private Function PersistChanges() As Boolean
        _NewList = Me.GetUIChecks()
        If _NewList Is Nothing Then
            Windows.Forms.MessageBox.Show("It is not valid to de-select all Comparison Types.  If you do not want the field to appear in criteria, set the 'Available In Criteria' property.", _
            "Invalid Choices", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If
        ' All items checked means the defaults. For example, with 5 defaults and 5 checked, UBound
        ' is 4, so Nothing is stored.
        If Not _NewList Is Nothing AndAlso UBound(_NewList) = _defCollection.Count - 1 Then
            _NewList = Nothing 'everything is default
        End If
        _field.ComparisonTypeList = _NewList
        PersistChanges = True
        _dirty = False
    End Function
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If PersistChanges() Then
            Me.DialogResult = DialogResult.OK
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Yes saves and keeps the form open if the save is rejected. Cancel, the default button, keeps
    ''' it open, and No closes without saving.
    ''' </summary>
    Private Sub fFieldComparisonsEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If _dirty Then
            Select Case Windows.Forms.MessageBox.Show("You have made changes to the Comparison Type Selections for this field.  Save Changes?", _
            "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                Case DialogResult.Yes
                    If Not PersistChanges() Then
                        e.Cancel = True
                    End If
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub lst_ComparisonTypes_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lst_ComparisonTypes.ItemCheck
        If lst_ComparisonTypes.Tag Is Nothing Then
            _dirty = True
        End If
    End Sub
End Class
