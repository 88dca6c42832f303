''' <summary>
''' Modal prompt for one line of text. The shared GetTextInput builds the form and sets its caption,
''' prompt and starting text. It can turn the prompt into a link and show a save-settings checkbox.
''' After ShowDialog, only an OK result writes the text, and the checkbox state if the checkbox was
''' shown, back through the ByRef arguments; the form is then disposed. The four-argument overload
''' passes an empty checkbox caption, so no checkbox appears. Clicking the linked prompt passes the
''' URL kept in the label's Tag to Process.Start.
''' </summary>
Public Class fInput
  Private _UserSpecSaveSetting As Boolean

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

    Public Shared Function GetTextInput(ByVal TextTitle As String, ByVal LinkURL As String, ByRef InputText As String, ByVal WindowTitle As String) As DialogResult
        Return GetTextInput(TextTitle, LinkURL, InputText, WindowTitle, String.Empty, False)
    End Function
    Public Shared Function GetTextInput(ByVal TextTitle As String, ByVal LinkURL As String, ByRef InputText As String, ByVal WindowTitle As String, _
                                        ByVal SaveSettingsText As String, ByRef SaveSettingsSetting As Boolean) As DialogResult
        Dim _form As New fInput
        Dim _original As String = InputText

        _form.Text = WindowTitle
        _form.lbl_Input.Text = TextTitle
        If Not LinkURL Is Nothing AndAlso LinkURL.Length > 0 Then
            ' The link covers the whole prompt text, and the URL waits in Tag for the click
            ' handler.
            _form.lbl_Input.LinkArea = New LinkArea(0, TextTitle.Length)
            _form.lbl_Input.Tag = LinkURL
        End If
        _form.txt_Input.Text = InputText
        'SaveSettingsOption is default false
        If Len(SaveSettingsText) > 0 Then
            _form.SaveSettingsOption(SaveSettingsText) = True 'visible
            _form.ckb_SaveSetting.Checked = SaveSettingsSetting
        End If

        Dim _result As DialogResult = _form.ShowDialog

        If _result = DialogResult.OK Then
            InputText = _form.txt_Input.Text
            ' Without a visible checkbox, the caller's setting is left as passed in.
            If _form._UserSpecSaveSetting Then SaveSettingsSetting = _form.ckb_SaveSetting.Checked
        End If
        ' The text and checkbox values are read before disposing, because the controls are
        ' unusable afterwards.
        _form.Dispose()
        Return _result
    End Function
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
    Me.DialogResult = DialogResult.OK
    Me.Hide()
  End Sub

  Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
    Me.DialogResult = DialogResult.Cancel
    Me.Hide()
  End Sub
  'REAL ugly - but showing this option 
  Public Property SaveSettingsOption() As Boolean
    Set(ByVal Value As Boolean)
      ' An empty label keeps the checkbox's current caption.
      Me.SaveSettingsOption(String.Empty) = Value
    End Set
    Get
      Return ckb_SaveSetting.Visible
    End Get
  End Property

  Public WriteOnly Property SaveSettingsOption(ByVal TextLabel As String) As Boolean
    Set(ByVal Value As Boolean)
      If Not TextLabel Is Nothing AndAlso TextLabel.Length > 0 Then
        ckb_SaveSetting.Text = TextLabel
      End If
      ' Records whether the checkbox was offered, so GetTextInput knows whether to return its
      ' state.
      _UserSpecSaveSetting = Value
      ckb_SaveSetting.Visible = Value
    End Set
  End Property

  Private Sub lbl_Input_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lbl_Input.LinkClicked
        'execute tag with browser
        If lbl_Input.Tag IsNot Nothing Then
            Process.Start(lbl_Input.Tag.ToString())
        End If
  End Sub
End Class
