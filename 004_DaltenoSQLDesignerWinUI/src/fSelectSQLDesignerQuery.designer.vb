Partial Class fSelectSQLDesignerQuery
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lbl_Header As System.Windows.Forms.Label
    Friend WithEvents lbl_QueryGUID As System.Windows.Forms.Label
    Public WithEvents txt_QueryGUID As System.Windows.Forms.TextBox
    Friend WithEvents lbl_GuidFromFile As System.Windows.Forms.LinkLabel
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_Header = New System.Windows.Forms.Label
        Me.lbl_QueryGUID = New System.Windows.Forms.Label
        Me.txt_QueryGUID = New System.Windows.Forms.TextBox
        Me.lbl_GuidFromFile = New System.Windows.Forms.LinkLabel
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.btn_OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbl_Header
        '
        Me.lbl_Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_Header.Location = New System.Drawing.Point(5, 5)
        Me.lbl_Header.Name = "lbl_Header"
        Me.lbl_Header.Size = New System.Drawing.Size(486, 59)
        Me.lbl_Header.TabIndex = 4
        Me.lbl_Header.Text = "Defining a table in a schema as an SQL Designer Query allows you to dynamically " & _
            "define the content of the table (which will ultimately become a joined table in " & _
            "the outer query) using Value Functions or User Prompts. To define a schema's tab" & _
            "le using an SQL Designer Query, you must specify the Query GUID of the SQL Design" & _
            "er Query to use for the table."
        Me.lbl_Header.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_QueryGUID
        '
        Me.lbl_QueryGUID.Location = New System.Drawing.Point(4, 76)
        Me.lbl_QueryGUID.Name = "lbl_QueryGUID"
        Me.lbl_QueryGUID.Size = New System.Drawing.Size(184, 16)
        Me.lbl_QueryGUID.TabIndex = 5
        Me.lbl_QueryGUID.Text = "GUID of Query to Use for the Table:"
        '
        'txt_QueryGUID
        '
        Me.txt_QueryGUID.Location = New System.Drawing.Point(188, 72)
        Me.txt_QueryGUID.Name = "txt_QueryGUID"
        Me.txt_QueryGUID.Size = New System.Drawing.Size(300, 20)
        Me.txt_QueryGUID.TabIndex = 0
        Me.txt_QueryGUID.Text = ""
        '
        'lbl_GuidFromFile
        '
        Me.lbl_GuidFromFile.LinkArea = New System.Windows.Forms.LinkArea(66, 10)
        Me.lbl_GuidFromFile.Location = New System.Drawing.Point(8, 100)
        Me.lbl_GuidFromFile.Name = "lbl_GuidFromFile"
        Me.lbl_GuidFromFile.Size = New System.Drawing.Size(480, 20)
        Me.lbl_GuidFromFile.TabIndex = 1
        Me.lbl_GuidFromFile.TabStop = True
        Me.lbl_GuidFromFile.Text = "To get the GUID for a query from a query definition file (*.xdq), click here."
        Me.lbl_GuidFromFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_GuidFromFile.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(412, 128)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.TabIndex = 3
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(324, 128)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "OK"
        '
        'fSelectSQLDesignerQuery
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(496, 160)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.lbl_GuidFromFile)
        Me.Controls.Add(Me.txt_QueryGUID)
        Me.Controls.Add(Me.lbl_QueryGUID)
        Me.Controls.Add(Me.lbl_Header)
        Me.DockPadding.All = 5
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSelectSQLDesignerQuery"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select an SQL Designer Query Source"
        Me.ResumeLayout(False)

    End Sub

End Class
