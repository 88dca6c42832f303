' A selection dialog that shows tables, views and procedures, each on its own tab with a list.
' SetDataSource must be called before the form loads, with an array of at least three DataViews. A
' Nothing entry removes its tab. Each row is added with its DataRowView and a display label,
' schema-qualified where possible. OK and Cancel set DialogResult and hide the form instead of
' closing it.
Imports Dalteno.SQLDesigner.Engine

Public Class fDBSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 0 holds tables, 1 holds views and 2 holds procedures.
    ''' </summary>
    Private DBObjects() As DataView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub SetDataSource(ByVal DBObjects() As DataView)
        Me.DBObjects = DBObjects
    End Sub

    Private Sub fDBSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DBObjects(0) Is Nothing = False Then
            ' The list's Tag names the column that LoadListBox reads as the object name.
            ckl_Tables.Tag = "TABLE_NAME"
            LoadListBox(ckl_Tables, DBObjects(0))
        Else
            tcl_Sources.TabPages.Remove(tab_Tables)
        End If

        If DBObjects(1) Is Nothing = False Then
            ckl_Views.Tag = "TABLE_NAME"
            LoadListBox(ckl_Views, DBObjects(1))
        Else
            tcl_Sources.TabPages.Remove(tab_Views)
        End If

        If DBObjects(2) Is Nothing = False Then
            ckl_Procedures.Tag = "PROCEDURE_NAME"
            LoadListBox(ckl_Procedures, DBObjects(2))
        Else
            tcl_Sources.TabPages.Remove(tab_Procedures)
        End If

        ' This assumes at least one tab remains, since TabPages(0) is read unconditionally.
        tcl_Sources.SelectedTab = tcl_Sources.TabPages(0)
    End Sub

    Private Sub LoadListBox(ByVal lb As ListBox, ByVal vw As DataView)
        Dim dispVal, objSchema As String

        lb.DisplayMember = "dispMember"

        'Choose which SCHEMA data field is present
        If vw.Table.Columns.Contains("TABLE_SCHEMA") Then
            objSchema = "TABLE_SCHEMA"
        ElseIf vw.Table.Columns.Contains("PROCEDURE_SCHEMA") Then
            objSchema = "PROCEDURE_SCHEMA"
        ElseIf vw.Table.Columns.Contains("VIEW_SCHEMA") Then
            objSchema = "VIEW_SCHEMA"
        Else
            objSchema = String.Empty
        End If

        For i As Integer = 0 To vw.Count - 1
            ' The schema prefix is used only when a schema column exists and this row's value is
            ' neither Nothing nor DBNull; otherwise the bare name is shown.
            If objSchema <> String.Empty AndAlso vw.Item(i).Item(objSchema) Is Nothing = False AndAlso Not vw.Item(i).Item(objSchema) Is DBNull.Value Then
                dispVal = Common.DBDelim(vw.Item(i).Item(objSchema), True, False) & "." & Common.DBDelim(vw.Item(i).Item(CStr(lb.Tag)), True, False)
            Else
                dispVal = CStr(vw.Item(i).Item(CStr(lb.Tag)))
            End If

            Dim offset As Integer = dispVal.IndexOf(";"c)

            ' This cuts the label at its first semicolon, so "proc;1" becomes "proc". A semicolon
            ' at index 0 is kept, because offset must be above zero.
            If offset > 0 Then
                dispVal = Mid(dispVal, 1, Len(dispVal) - (Len(dispVal) - offset))
            End If

            lb.Items.Add(New CommonUI.ListBoxMember(vw.Item(i), dispVal))
        Next i
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.DialogResult = DialogResult.OK

        Me.Hide()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = DialogResult.Cancel

        Me.Hide()
    End Sub
End Class
