Partial Public Class cQueryPropertyEditor

    Partial Public Class fQueryProperties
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
        Friend WithEvents grp_QueryProperties As System.Windows.Forms.GroupBox
        Friend WithEvents lbl_queryName As System.Windows.Forms.Label
        Friend WithEvents txt_QueryName As System.Windows.Forms.TextBox
        Friend WithEvents txt_SchemaID As System.Windows.Forms.TextBox
        Friend WithEvents lbl_BasedOnSchema As System.Windows.Forms.Label
        Friend WithEvents txt_SchemaVersion As System.Windows.Forms.TextBox
        Friend WithEvents lbl_BasedOnSchemaVers As System.Windows.Forms.Label
        Friend WithEvents txt_SQL As System.Windows.Forms.TextBox
        Friend WithEvents lbl_SQLText As System.Windows.Forms.Label
        Friend WithEvents btn_Cancel As System.Windows.Forms.Button
        Friend WithEvents btn_OK As System.Windows.Forms.Button
        Friend WithEvents lbl_QueryGUID As System.Windows.Forms.Label
        Friend WithEvents txt_QueryGUID As System.Windows.Forms.TextBox
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.grp_QueryProperties = New System.Windows.Forms.GroupBox
            Me.btn_Cancel = New System.Windows.Forms.Button
            Me.txt_QueryName = New System.Windows.Forms.TextBox
            Me.lbl_queryName = New System.Windows.Forms.Label
            Me.txt_SchemaID = New System.Windows.Forms.TextBox
            Me.lbl_BasedOnSchema = New System.Windows.Forms.Label
            Me.lbl_BasedOnSchemaVers = New System.Windows.Forms.Label
            Me.txt_SchemaVersion = New System.Windows.Forms.TextBox
            Me.txt_SQL = New System.Windows.Forms.TextBox
            Me.lbl_SQLText = New System.Windows.Forms.Label
            Me.btn_OK = New System.Windows.Forms.Button
            Me.lbl_QueryGUID = New System.Windows.Forms.Label
            Me.txt_QueryGUID = New System.Windows.Forms.TextBox
            Me.grp_QueryProperties.SuspendLayout()
            Me.SuspendLayout()
            '
            'grp_QueryProperties
            '
            Me.grp_QueryProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.grp_QueryProperties.Controls.Add(Me.btn_Cancel)
            Me.grp_QueryProperties.Controls.Add(Me.txt_QueryName)
            Me.grp_QueryProperties.Controls.Add(Me.lbl_queryName)
            Me.grp_QueryProperties.Controls.Add(Me.txt_SchemaID)
            Me.grp_QueryProperties.Controls.Add(Me.lbl_BasedOnSchema)
            Me.grp_QueryProperties.Controls.Add(Me.lbl_BasedOnSchemaVers)
            Me.grp_QueryProperties.Controls.Add(Me.txt_SchemaVersion)
            Me.grp_QueryProperties.Controls.Add(Me.txt_SQL)
            Me.grp_QueryProperties.Controls.Add(Me.lbl_SQLText)
            Me.grp_QueryProperties.Controls.Add(Me.btn_OK)
            Me.grp_QueryProperties.Controls.Add(Me.lbl_QueryGUID)
            Me.grp_QueryProperties.Controls.Add(Me.txt_QueryGUID)
            Me.grp_QueryProperties.Location = New System.Drawing.Point(4, 1)
            Me.grp_QueryProperties.Name = "grp_QueryProperties"
            Me.grp_QueryProperties.Size = New System.Drawing.Size(444, 277)
            Me.grp_QueryProperties.TabIndex = 0
            Me.grp_QueryProperties.TabStop = False
            '
            'btn_Cancel
            '
            Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btn_Cancel.Location = New System.Drawing.Point(332, 244)
            Me.btn_Cancel.Name = "btn_Cancel"
            Me.btn_Cancel.Size = New System.Drawing.Size(96, 23)
            Me.btn_Cancel.TabIndex = 5
            Me.btn_Cancel.Text = "Cancel"
            '
            'txt_QueryName
            '
            Me.txt_QueryName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txt_QueryName.Location = New System.Drawing.Point(144, 16)
            Me.txt_QueryName.Name = "txt_QueryName"
            Me.txt_QueryName.Size = New System.Drawing.Size(288, 20)
            Me.txt_QueryName.TabIndex = 0
            Me.txt_QueryName.Text = ""
            '
            'lbl_queryName
            '
            Me.lbl_queryName.Location = New System.Drawing.Point(8, 18)
            Me.lbl_queryName.Name = "lbl_queryName"
            Me.lbl_queryName.Size = New System.Drawing.Size(132, 16)
            Me.lbl_queryName.TabIndex = 6
            Me.lbl_queryName.Text = "Query Name"
            '
            'txt_SchemaID
            '
            Me.txt_SchemaID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txt_SchemaID.Location = New System.Drawing.Point(144, 64)
            Me.txt_SchemaID.Name = "txt_SchemaID"
            Me.txt_SchemaID.Size = New System.Drawing.Size(288, 20)
            Me.txt_SchemaID.TabIndex = 1
            Me.txt_SchemaID.Text = ""
            '
            'lbl_BasedOnSchema
            '
            Me.lbl_BasedOnSchema.Location = New System.Drawing.Point(8, 68)
            Me.lbl_BasedOnSchema.Name = "lbl_BasedOnSchema"
            Me.lbl_BasedOnSchema.Size = New System.Drawing.Size(132, 16)
            Me.lbl_BasedOnSchema.TabIndex = 7
            Me.lbl_BasedOnSchema.Text = "Based on Schema ID"
            '
            'lbl_BasedOnSchemaVers
            '
            Me.lbl_BasedOnSchemaVers.Location = New System.Drawing.Point(8, 92)
            Me.lbl_BasedOnSchemaVers.Name = "lbl_BasedOnSchemaVers"
            Me.lbl_BasedOnSchemaVers.Size = New System.Drawing.Size(132, 16)
            Me.lbl_BasedOnSchemaVers.TabIndex = 8
            Me.lbl_BasedOnSchemaVers.Text = "Based on Schema Vers."
            '
            'txt_SchemaVersion
            '
            Me.txt_SchemaVersion.Location = New System.Drawing.Point(144, 88)
            Me.txt_SchemaVersion.Name = "txt_SchemaVersion"
            Me.txt_SchemaVersion.Size = New System.Drawing.Size(64, 20)
            Me.txt_SchemaVersion.TabIndex = 2
            Me.txt_SchemaVersion.Text = ""
            '
            'txt_SQL
            '
            Me.txt_SQL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txt_SQL.Location = New System.Drawing.Point(144, 112)
            Me.txt_SQL.Multiline = True
            Me.txt_SQL.Name = "txt_SQL"
            Me.txt_SQL.ReadOnly = True
            Me.txt_SQL.Size = New System.Drawing.Size(288, 120)
            Me.txt_SQL.TabIndex = 3
            Me.txt_SQL.Text = ""
            '
            'lbl_SQLText
            '
            Me.lbl_SQLText.Location = New System.Drawing.Point(8, 116)
            Me.lbl_SQLText.Name = "lbl_SQLText"
            Me.lbl_SQLText.Size = New System.Drawing.Size(132, 16)
            Me.lbl_SQLText.TabIndex = 9
            Me.lbl_SQLText.Text = "Generated SQL Text"
            '
            'btn_OK
            '
            Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btn_OK.Location = New System.Drawing.Point(224, 244)
            Me.btn_OK.Name = "btn_OK"
            Me.btn_OK.Size = New System.Drawing.Size(96, 23)
            Me.btn_OK.TabIndex = 4
            Me.btn_OK.Text = "OK"
            '
            'lbl_QueryGUID
            '
            Me.lbl_QueryGUID.Location = New System.Drawing.Point(8, 44)
            Me.lbl_QueryGUID.Name = "lbl_QueryGUID"
            Me.lbl_QueryGUID.Size = New System.Drawing.Size(132, 16)
            Me.lbl_QueryGUID.TabIndex = 7
            Me.lbl_QueryGUID.Text = "Query's GUID Identifier"
            '
            'txt_QueryGUID
            '
            Me.txt_QueryGUID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txt_QueryGUID.Location = New System.Drawing.Point(144, 40)
            Me.txt_QueryGUID.Name = "txt_QueryGUID"
            Me.txt_QueryGUID.Size = New System.Drawing.Size(288, 20)
            Me.txt_QueryGUID.TabIndex = 1
            Me.txt_QueryGUID.Text = ""
            '
            'Form2
            '
            Me.AcceptButton = Me.btn_OK
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.CancelButton = Me.btn_Cancel
            Me.ClientSize = New System.Drawing.Size(452, 282)
            Me.Controls.Add(Me.grp_QueryProperties)
            Me.DockPadding.Bottom = 4
            Me.DockPadding.Left = 4
            Me.DockPadding.Right = 4
            Me.DockPadding.Top = 1
            Me.Name = "Form2"
            Me.Text = "Query Properties"
            Me.grp_QueryProperties.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Class
