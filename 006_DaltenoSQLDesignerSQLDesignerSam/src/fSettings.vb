Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.WinUI

''' <summary>
''' Simple form that allows a user to specify where the SQLDesigner Control can expect to locate a Global Settings File
''' which matches the Schema selected.
''' </summary>
''' <remarks></remarks>
Public Class fSettings

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Only an OK result updates the box; cancelling the dialog keeps the current path.
    ''' </summary>
    Private Sub btn_FileSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_FileSet.Click
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txt_GlobalSettingsFileName.Text = ofd.FileName
        End If
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Owner must be an fSample, or this cast or the member access throws.
        CType(Me.Owner, fSample).cas.SetSetting("GlobalConfigFile", Me.txt_GlobalSettingsFileName.Text)
        ' CInt(True) is -1 in Visual Basic, so a checked box is stored as "-1" and an unchecked
        ' one as "0".
        CType(Me.Owner, fSample).cas.SetSetting("GlobalSettingsChangesAllowed", CStr(CInt(Me.ckb_GSCA.Checked)))
        Dim sa As cSchema = CType(Me.Owner, fSample).Schema
        If Not sa Is Nothing Then
            ' The path is set on the cSchema type, not on sa; sa only decides whether it is set at
            ' all.
            cSchema.GlobalSettingsFilePath = Me.txt_GlobalSettingsFileName.Text
        End If
        Me.Close()
    End Sub

    Private Sub fSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txt_GlobalSettingsFileName.Text = CType(Me.Owner, fSample).cas.GetSetting("GlobalConfigFile", "SQLDesigner.gxml")
        ' A missing value defaults to "-1" and reads back as checked; an empty stored value also
        ' leaves the box checked.
        If CType(Me.Owner, fSample).cas.GetSetting("GlobalSettingsChangesAllowed", "-1").Length > 0 Then
            ' Any nonzero number counts as checked; a non-numeric stored value makes CInt throw.
            Me.ckb_GSCA.Checked = CInt(CType(Me.Owner, fSample).cas.GetSetting("GlobalSettingsChangesAllowed")) <> 0
        Else
            Me.ckb_GSCA.Checked = True
        End If
    End Sub
End Class
