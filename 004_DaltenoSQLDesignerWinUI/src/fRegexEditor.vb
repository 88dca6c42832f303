' Edits the shared list of named regular expressions in cSchema.RegEx through a list box and two
' text boxes. Loading copies each stored StringTriplet into the list, and selecting one copies its
' description and value into the text boxes. Typing marks unsaved changes and enables Update,
' which writes the text back at the selected index, or appends a new entry when the row carries
' the placeholder ID "new". Add New locks the list until Update or Clear ends add mode, and
' closing with unsaved changes asks whether to save, discard or stay.
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Schema

Public Class fRegexEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The schema is used only by the load handler to check that global settings are loaded; the
    ''' expressions themselves come from the shared cSchema.RegEx.
    ''' </summary>
    Sub New(ByVal Schema As cSchema)
        Me.New()
        _schema = Schema
    End Sub

    ''' <summary>
    ''' While True, the TextChanged handlers ignore changes, so filling the text boxes from a
    ''' selection does not count as an edit.
    ''' </summary>
    Private _ChangingIndex As Boolean
    ''' <summary>
    ''' True while a placeholder row exists and the list is locked.
    ''' </summary>
    Private _AddMode As Boolean
    Private _schema As cSchema
    ''' <summary>
    ''' Set by typing and by removal, cleared by Update; the closing handler checks it.
    ''' </summary>
    Private _ChangesMade As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub fRegexEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Expression As StringTriplet
        Dim i As Integer

        _ChangesMade = False
        ' A form built with the parameterless constructor has no schema, so it reports the problem
        ' and closes.
        If _schema Is Nothing OrElse (Not (_schema.GlobalSettingsLoaded())) Then
            MsgBox("Unable to load Global Settings.", MsgBoxStyle.Exclamation)
            Me.Close()
        Else
            If cSchema.RegEx.Count > 0 Then
                lst_RegexList.Items.Clear()
                ' List positions mirror cSchema.RegEx positions one to one, which Update and
                ' Remove rely on when they reuse SelectedIndex.
                For i = 0 To cSchema.RegEx.Count - 1
                    Expression = cSchema.RegEx.Item(i)
                    Me.lst_RegexList.Items.Add(Expression)
                Next
            End If
        End If
    End Sub

    Private Sub lst_RegexList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_RegexList.SelectedIndexChanged
        If lst_RegexList.SelectedIndex < 0 Then
            txt_Description.Enabled = False
            txt_Value.Enabled = False
            btn_Update.Enabled = False
            Exit Sub
        End If
        ' Assigning Text raises TextChanged, so the flag must be set before the assignments and
        ' cleared after.
        _ChangingIndex = True

        btn_Remove.Enabled = True
        txt_Description.Text = CType(lst_RegexList.SelectedItem, StringTriplet).Description
        txt_Value.Text = CType(lst_RegexList.SelectedItem, StringTriplet).Value

        txt_Description.Enabled = True
        txt_Value.Enabled = True
        ' Freshly loaded text has no edits yet, so there is nothing to update.
        btn_Update.Enabled = False

        _ChangingIndex = False
    End Sub

    Private Sub txt_Description_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Description.TextChanged
        If Not _ChangingIndex Then
            btn_Update.Enabled = True
            _ChangesMade = True
        End If
    End Sub

    Private Sub txt_Value_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Value.TextChanged
        If Not _ChangingIndex Then
            btn_Update.Enabled = True
            _ChangesMade = True
        End If
    End Sub

    Private Sub btn_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Update.Click
        Dim Expression As StringTriplet

        ' Add appends to the end of the collection, matching the placeholder row that Add New
        ' appended to the end of the list, so the new entry and its row share the last index.
        If CType(lst_RegexList.SelectedItem, StringTriplet).ID = "new" Then
            cSchema.RegEx.Add(txt_Description.Text, txt_Value.Text)
            lst_RegexList.SelectedIndex = lst_RegexList.Items.Count - 1
        Else
            cSchema.RegEx.Item(lst_RegexList.SelectedIndex) = _
                New StringTriplet(txt_Description.Text, txt_Value.Text, CType(lst_RegexList.SelectedItem, StringTriplet).ID)
        End If
        ' The stored entry is read back so the list row holds the object now in the collection.
        Expression = cSchema.RegEx.Item(lst_RegexList.SelectedIndex)
        _ChangesMade = False

        If _AddMode Then
            _AddMode = False
            btn_AddNew.Enabled = True
            lst_RegexList.Enabled = True
        End If
        btn_Remove.Enabled = (lst_RegexList.SelectedIndex >= 0)
        btn_Update.Enabled = False
        ' Replacing the item makes the list box redraw the row with its new text.
        lst_RegexList.Items(lst_RegexList.SelectedIndex) = Expression
        lst_RegexList.Refresh()

    End Sub

    Private Sub btn_AddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AddNew.Click
        Dim Expression As StringTriplet

        _AddMode = True
        btn_AddNew.Enabled = False
        lst_RegexList.Enabled = False
        txt_Description.Enabled = True
        txt_Value.Enabled = True

        ' The "new" ID is what Update checks to choose adding over replacing.
        Expression = New StringTriplet("<New Expression>", String.Empty, "new")
        lst_RegexList.Items.Add(Expression)
        lst_RegexList.SelectedItem = Expression
        btn_Remove.Enabled = False
        txt_Description.Focus()
    End Sub


    Private Sub btn_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Clear.Click
        If _AddMode Then
            _AddMode = False
            ' The list is locked during add mode, so the selected row is always the placeholder.
            lst_RegexList.Items.RemoveAt(lst_RegexList.SelectedIndex)
            lst_RegexList.Enabled = True
            btn_AddNew.Enabled = True
        End If
        btn_Remove.Enabled = (lst_RegexList.SelectedIndex >= 0)
        txt_Description.Enabled = False
        txt_Value.Enabled = False
    End Sub

    Private Sub lst_RegexList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_RegexList.Click
        txt_Description.Enabled = True
        txt_Value.Enabled = True
    End Sub

    Private Sub btn_Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Remove.Click
        ' The collection entry is removed first, while SelectedIndex still points at the matching
        ' row.
        cSchema.RegEx.Remove(lst_RegexList.SelectedIndex)
        lst_RegexList.Items.RemoveAt(lst_RegexList.SelectedIndex)
        lst_RegexList.SelectedIndex = -1
        btn_Remove.Enabled = False
        _ChangesMade = True
    End Sub

    Private Sub btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Close.Click
        Me.Close()
    End Sub

    Private Sub llbl_Expression_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbl_Expression.LinkClicked
        System.Diagnostics.Process.Start("http://www.regexlib.com")
    End Sub

    Private Sub fRegexEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If _ChangesMade Then
            ' Yes saves only when a row is selected, No closes and discards the edits, and Cancel
            ' keeps the form open.
            Select Case System.Windows.Forms.MessageBox.Show("You have unsaved changes to the currently selected Regular Expression. Do you wish to save your changes first ?", "Save Changes", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Case System.Windows.Forms.DialogResult.Yes
                    If lst_RegexList.SelectedIndex >= 0 Then btn_Update_Click(Nothing, Nothing)
                Case System.Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub
End Class
