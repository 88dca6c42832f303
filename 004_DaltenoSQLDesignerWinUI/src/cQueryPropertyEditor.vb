' Shows a modal dialog for viewing and editing a query's name, schema ID, GUID and schema version,
' plus its generated SQL. Display fills the nested form's text boxes, shows it, and writes edits
' back only when OK closed it. The buttons hide rather than close the form, so Display can still
' read the fields before disposing it.
Imports Dalteno.SQLDesigner.Engine

Partial Public Class cQueryPropertyEditor

    Partial Public Class fQueryProperties

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Private Sub fQueryProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        End Sub

        Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End Sub

        Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End Sub
    End Class

    Public Shared Sub Display(ByVal Query As Engine.Query.cQuery, ByVal ParentForm As Form)
        Dim PropEdit As New fQueryProperties()

        PropEdit.txt_QueryName.Text = Query.QueryName
        PropEdit.txt_SchemaID.Text = Query.SchemaID
        PropEdit.txt_QueryGUID.Text = Query.QueryGUID
        PropEdit.txt_SchemaVersion.Text = Query.SchemaVersion.ToString

        ' The shared flag is saved and restored in Finally, so forcing it True lasts only while
        ' the SQL is built, even if building throws.
        Dim prevIgnoreInvalidQueryElements As Boolean = Engine.Query.cQuery.IgnoreInvalidQueryElements
        Try
            Engine.Query.cQuery.IgnoreInvalidQueryElements = True
            PropEdit.txt_SQL.Text = Query.SQL()
        Catch ex As Exception
            PropEdit.txt_SQL.Text = "The query is not currently valid."
        Finally
            Engine.Query.cQuery.IgnoreInvalidQueryElements = prevIgnoreInvalidQueryElements
        End Try

        PropEdit.ShowDialog(ParentForm)

        If PropEdit.DialogResult = Windows.Forms.DialogResult.OK Then
            Query.QueryName = PropEdit.txt_QueryName.Text
            Query.SchemaID = PropEdit.txt_SchemaID.Text
            Query.QueryGUID = PropEdit.txt_QueryGUID.Text

            Try
                ' The "0" prefix turns an empty box into 0; text that won't convert leaves
                ' SchemaVersion unchanged.
                Query.SchemaVersion = CInt("0" & PropEdit.txt_SchemaVersion.Text)
            Catch ex As Exception
            End Try
        End If

        PropEdit.Close()
        PropEdit.Dispose()

    End Sub

End Class
