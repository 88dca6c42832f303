Partial Class fSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents grp_Settings As System.Windows.Forms.GroupBox
    Friend WithEvents txt_GlobalSettingsFileName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_GlobalSettingsFile As System.Windows.Forms.Label
    Friend WithEvents btn_FileSet As System.Windows.Forms.Button
    Friend WithEvents lbl_Info1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Info2 As System.Windows.Forms.Label
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents ckb_GSCA As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grp_Settings = New System.Windows.Forms.GroupBox
        Me.ckb_GSCA = New System.Windows.Forms.CheckBox
        Me.btn_OK = New System.Windows.Forms.Button
        Me.lbl_Info2 = New System.Windows.Forms.Label
        Me.lbl_Info1 = New System.Windows.Forms.Label
        Me.txt_GlobalSettingsFileName = New System.Windows.Forms.TextBox
        Me.btn_FileSet = New System.Windows.Forms.Button
        Me.lbl_GlobalSettingsFile = New System.Windows.Forms.Label
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.ofd = New System.Windows.Forms.OpenFileDialog
        Me.grp_Settings.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp_Settings
        '
        Me.grp_Settings.Controls.Add(Me.ckb_GSCA)
        Me.grp_Settings.Controls.Add(Me.btn_OK)
        Me.grp_Settings.Controls.Add(Me.lbl_Info2)
        Me.grp_Settings.Controls.Add(Me.lbl_Info1)
        Me.grp_Settings.Controls.Add(Me.txt_GlobalSettingsFileName)
        Me.grp_Settings.Controls.Add(Me.btn_FileSet)
        Me.grp_Settings.Controls.Add(Me.lbl_GlobalSettingsFile)
        Me.grp_Settings.Controls.Add(Me.btn_Cancel)
        Me.grp_Settings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_Settings.Location = New System.Drawing.Point(6, 2)
        Me.grp_Settings.Name = "grp_Settings"
        Me.grp_Settings.Size = New System.Drawing.Size(442, 232)
        Me.grp_Settings.TabIndex = 0
        Me.grp_Settings.TabStop = False
        '
        'ckb_GSCA
        '
        Me.ckb_GSCA.Checked = True
        Me.ckb_GSCA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_GSCA.Location = New System.Drawing.Point(128, 48)
        Me.ckb_GSCA.Name = "ckb_GSCA"
        Me.ckb_GSCA.Size = New System.Drawing.Size(248, 24)
        Me.ckb_GSCA.TabIndex = 7
        Me.ckb_GSCA.Text = "Global Settings Changes Allowed"
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(264, 196)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "OK"
        '
        'lbl_Info2
        '
        Me.lbl_Info2.Location = New System.Drawing.Point(16, 148)
        Me.lbl_Info2.Name = "lbl_Info2"
        Me.lbl_Info2.Size = New System.Drawing.Size(412, 36)
        Me.lbl_Info2.TabIndex = 6
        Me.lbl_Info2.Text = "In this example application, the file specified above will be supplied to the SQL" & _
        "Designer control via the GlobalSettingsFilePath property."
        Me.lbl_Info2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Info1
        '
        Me.lbl_Info1.Location = New System.Drawing.Point(16, 76)
        Me.lbl_Info1.Name = "lbl_Info1"
        Me.lbl_Info1.Size = New System.Drawing.Size(412, 68)
        Me.lbl_Info1.TabIndex = 5
        Me.lbl_Info1.Text = "Your application can supply global settings information via either a file path, o" & _
        "r, via an XML encoded string.  If the global settings information is not pre-spe" & _
        "cified, the SQLDesigner control will request it to be supplied when needed via a" & _
        "rguments in the GlobalSettingsEvent to which you would subscribe."
        Me.lbl_Info1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_GlobalSettingsFileName
        '
        Me.txt_GlobalSettingsFileName.Location = New System.Drawing.Point(128, 20)
        Me.txt_GlobalSettingsFileName.Name = "txt_GlobalSettingsFileName"
        Me.txt_GlobalSettingsFileName.Size = New System.Drawing.Size(276, 20)
        Me.txt_GlobalSettingsFileName.TabIndex = 0
        Me.txt_GlobalSettingsFileName.Text = ""
        '
        'btn_FileSet
        '
        Me.btn_FileSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_FileSet.Location = New System.Drawing.Point(404, 20)
        Me.btn_FileSet.Name = "btn_FileSet"
        Me.btn_FileSet.Size = New System.Drawing.Size(24, 20)
        Me.btn_FileSet.TabIndex = 1
        Me.btn_FileSet.Text = "..."
        Me.btn_FileSet.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl_GlobalSettingsFile
        '
        Me.lbl_GlobalSettingsFile.Location = New System.Drawing.Point(12, 24)
        Me.lbl_GlobalSettingsFile.Name = "lbl_GlobalSettingsFile"
        Me.lbl_GlobalSettingsFile.Size = New System.Drawing.Size(116, 16)
        Me.lbl_GlobalSettingsFile.TabIndex = 4
        Me.lbl_GlobalSettingsFile.Text = "Global Settings File"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(352, 196)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.TabIndex = 3
        Me.btn_Cancel.Text = "Cancel"
        '
        'ofd
        '
        Me.ofd.DefaultExt = "gxml"
        Me.ofd.Filter = "Global Settings File|*.gxml|All Files|*.*"
        Me.ofd.RestoreDirectory = True
        Me.ofd.Title = "Specify Global Settings File Location"
        '
        'fSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(454, 240)
        Me.Controls.Add(Me.grp_Settings)
        Me.DockPadding.Bottom = 6
        Me.DockPadding.Left = 6
        Me.DockPadding.Right = 6
        Me.DockPadding.Top = 2
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSettings"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SQLDesigner Example - Settings"
        Me.grp_Settings.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
