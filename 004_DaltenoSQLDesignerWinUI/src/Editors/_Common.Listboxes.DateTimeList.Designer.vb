Namespace Editors

Partial Class DateTimeListBase
    Inherits PopupControl.PopupFormBase

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lst_Values As System.Windows.Forms.ListBox
    Friend WithEvents dtPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents btn_Add As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_Delete As System.Windows.Forms.Button
    Friend WithEvents pnl_Top As System.Windows.Forms.Panel
    Friend WithEvents pnl_Main As System.Windows.Forms.Panel

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lst_Values = New System.Windows.Forms.ListBox
        Me.dtPicker = New System.Windows.Forms.DateTimePicker
        Me.pnl_Top = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.btn_Add = New System.Windows.Forms.Button
        Me.btn_Delete = New System.Windows.Forms.Button
        Me.pnl_Main = New System.Windows.Forms.Panel
        Me.pnl_Top.SuspendLayout()
        Me.pnl_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'lst_Values
        '
        Me.lst_Values.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst_Values.IntegralHeight = False
        Me.lst_Values.Location = New System.Drawing.Point(3, 64)
        Me.lst_Values.Name = "lst_Values"
        Me.lst_Values.Size = New System.Drawing.Size(280, 131)
        Me.lst_Values.TabIndex = 0
        '
        'dtPicker
        '
        Me.dtPicker.CustomFormat = "dd/MM/yyyy HH:mm:ss tt"
        Me.dtPicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPicker.Location = New System.Drawing.Point(130, 8)
        Me.dtPicker.Name = "dtPicker"
        Me.dtPicker.Size = New System.Drawing.Size(148, 20)
        Me.dtPicker.TabIndex = 1
        '
        'pnl_Top
        '
        Me.pnl_Top.Controls.Add(Me.Label1)
        Me.pnl_Top.Controls.Add(Me.btn_Add)
        Me.pnl_Top.Controls.Add(Me.dtPicker)
        Me.pnl_Top.Controls.Add(Me.btn_Delete)
        Me.pnl_Top.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Top.Location = New System.Drawing.Point(3, 3)
        Me.pnl_Top.Name = "pnl_Top"
        Me.pnl_Top.Size = New System.Drawing.Size(280, 61)
        Me.pnl_Top.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Enter Dates:"
        '
        'btn_Add
        '
        Me.btn_Add.Location = New System.Drawing.Point(8, 36)
        Me.btn_Add.Name = "btn_Add"
        Me.btn_Add.Size = New System.Drawing.Size(128, 20)
        Me.btn_Add.TabIndex = 2
        Me.btn_Add.Text = "Add"
        '
        'btn_Delete
        '
        Me.btn_Delete.Enabled = False
        Me.btn_Delete.Location = New System.Drawing.Point(144, 36)
        Me.btn_Delete.Name = "btn_Delete"
        Me.btn_Delete.Size = New System.Drawing.Size(132, 20)
        Me.btn_Delete.TabIndex = 0
        Me.btn_Delete.Text = "Remove Selected"
        '
        'pnl_Main
        '
        Me.pnl_Main.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_Main.Controls.Add(Me.lst_Values)
        Me.pnl_Main.Controls.Add(Me.pnl_Top)
        Me.pnl_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Main.DockPadding.All = 3
        Me.pnl_Main.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Main.Name = "pnl_Main"
        Me.pnl_Main.Size = New System.Drawing.Size(288, 200)
        Me.pnl_Main.TabIndex = 3
        '
        'DateTimeListBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(288, 200)
        Me.Controls.Add(Me.pnl_Main)
        Me.Name = "DateTimeListBase"
        Me.Text = "UserSpecifiedList"
        Me.pnl_Top.ResumeLayout(False)
        Me.pnl_Main.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
