' Dialog where the user supplies a query GUID, either typed into the text box or taken from a
' query definition file chosen through the link label. The QueryGUID property reads and writes
' that text box directly, so the caller can preset a value and read the result back. OK and Cancel
' set DialogResult and hide the form instead of closing it, so QueryGUID stays readable after the
' dialog returns.
Imports Dalteno.SQLDesigner.Engine.Query

Public Class fSelectSQLDesignerQuery
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub lbl_GuidFromFile_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lbl_GuidFromFile.LinkClicked

        Dim objOpen As New System.Windows.Forms.OpenFileDialog
        With objOpen
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = String.Empty
            .AddExtension = True
            .Filter = "Query Definition File (*.xdq)|*.xdq"
            .Title = "Select Query Definition File"
        End With

        If objOpen.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' The dialog already checks that the file exists, but this guards against it vanishing
            ' after selection.
            If System.IO.File.Exists(objOpen.FileName) Then
                Dim objThisQuery As cQuery = Nothing
                Try
                    objThisQuery = New cQuery
                    objThisQuery.LoadQueryDefinition(objOpen.FileName, String.Empty)
                    txt_QueryGUID.Text = objThisQuery.QueryGUID
                Catch ex As Exception
                    If objThisQuery IsNot Nothing Then
                        If objThisQuery.QueryGUID IsNot Nothing Then
                            txt_QueryGUID.Text = objThisQuery.QueryGUID
                        End If
                    End If
                Finally
                    ' Runs whether loading succeeded or failed, so the query is closed once its
                    ' GUID has been copied.
                    If objThisQuery IsNot Nothing Then
                        objThisQuery.Close()
                    End If
                End Try
            End If

        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Public Property QueryGUID() As String
        Get
            Return txt_QueryGUID.Text
        End Get
        Set(ByVal value As String)
            txt_QueryGUID.Text = value
        End Set
    End Property
End Class
