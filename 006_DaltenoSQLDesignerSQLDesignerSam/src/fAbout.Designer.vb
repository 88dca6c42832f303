<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pic_Logo As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_AppMajorTitle As System.Windows.Forms.Label
    Friend WithEvents lbl_AppTitle As System.Windows.Forms.Label
    Friend WithEvents lbl_Version As System.Windows.Forms.Label
    Friend WithEvents btn_Close As System.Windows.Forms.Button
    Friend WithEvents lbl_Info As System.Windows.Forms.Label
    Friend WithEvents lbl_Copyright As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fAbout))
        Me.pic_Logo = New System.Windows.Forms.PictureBox
        Me.lbl_AppMajorTitle = New System.Windows.Forms.Label
        Me.lbl_AppTitle = New System.Windows.Forms.Label
        Me.lbl_Version = New System.Windows.Forms.Label
        Me.btn_Close = New System.Windows.Forms.Button
        Me.lbl_Info = New System.Windows.Forms.Label
        Me.lbl_Copyright = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pic_Logo
        '
        Me.pic_Logo.Image = CType(resources.GetObject("pic_Logo.Image"), System.Drawing.Image)
        Me.pic_Logo.Location = New System.Drawing.Point(12, 4)
        Me.pic_Logo.Name = "pic_Logo"
        Me.pic_Logo.Size = New System.Drawing.Size(210, 82)
        Me.pic_Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic_Logo.TabIndex = 0
        Me.pic_Logo.TabStop = False
        '
        'lbl_AppMajorTitle
        '
        Me.lbl_AppMajorTitle.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_AppMajorTitle.Location = New System.Drawing.Point(228, 0)
        Me.lbl_AppMajorTitle.Name = "lbl_AppMajorTitle"
        Me.lbl_AppMajorTitle.Size = New System.Drawing.Size(220, 28)
        Me.lbl_AppMajorTitle.TabIndex = 1
        Me.lbl_AppMajorTitle.Text = "SQL Designer"
        Me.lbl_AppMajorTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_AppTitle
        '
        Me.lbl_AppTitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_AppTitle.Location = New System.Drawing.Point(228, 24)
        Me.lbl_AppTitle.Name = "lbl_AppTitle"
        Me.lbl_AppTitle.Size = New System.Drawing.Size(220, 24)
        Me.lbl_AppTitle.TabIndex = 2
        Me.lbl_AppTitle.Text = "Sample Application"
        Me.lbl_AppTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Version
        '
        Me.lbl_Version.Location = New System.Drawing.Point(228, 48)
        Me.lbl_Version.Name = "lbl_Version"
        Me.lbl_Version.Size = New System.Drawing.Size(220, 48)
        Me.lbl_Version.TabIndex = 3
        Me.lbl_Version.Text = "Version Info"
        Me.lbl_Version.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btn_Close
        '
        Me.btn_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Close.Location = New System.Drawing.Point(372, 200)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.TabIndex = 4
        Me.btn_Close.Text = "Close"
        '
        'lbl_Info
        '
        Me.lbl_Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Info.Location = New System.Drawing.Point(12, 100)
        Me.lbl_Info.Name = "lbl_Info"
        Me.lbl_Info.Size = New System.Drawing.Size(436, 88)
        Me.lbl_Info.TabIndex = 5
        Me.lbl_Info.Text = "This application is provided to demonstrate the capabilities and use of the Conne" & _
        "ct4 SQL Designer component. You may use the code provided in the Sample Applicat" & _
        "ion for the purposes of evaluating functionality and learning about implementati" & _
        "on of the component.  You may also copy parts of the source code from the exampl" & _
        "e application into your own application."
        Me.lbl_Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Copyright
        '
        Me.lbl_Copyright.Location = New System.Drawing.Point(12, 196)
        Me.lbl_Copyright.Name = "lbl_Copyright"
        Me.lbl_Copyright.Size = New System.Drawing.Size(344, 28)
        Me.lbl_Copyright.TabIndex = 6
        Me.lbl_Copyright.Text = "Copyright 2005, Example Software, LLC.  Dalteno and the Dalteno logo are regist" & _
        "ered trademarks of Example Software, LLC."
        '
        'fAbout
        '
        Me.AcceptButton = Me.btn_Close
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btn_Close
        Me.ClientSize = New System.Drawing.Size(460, 232)
        Me.Controls.Add(Me.lbl_Copyright)
        Me.Controls.Add(Me.lbl_Info)
        Me.Controls.Add(Me.btn_Close)
        Me.Controls.Add(Me.lbl_Version)
        Me.Controls.Add(Me.lbl_AppTitle)
        Me.Controls.Add(Me.lbl_AppMajorTitle)
        Me.Controls.Add(Me.pic_Logo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fAbout"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About Dalteno SQL Designer"
        Me.ResumeLayout(False)

    End Sub

End Class
