''' <summary>
''' Single-value editor registered as "Sample Textbox" in QueryNeedsCustomEditor. SetText and
''' GetText read and write its one text box, and the list editor uses it as each item's controller.
''' </summary>
Public Class SampleTextboxEditor
    Inherits System.Windows.Forms.UserControl

    ' Windows Form Designer generated code
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txt_Date As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txt_Date = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txt_Date
        '
        Me.txt_Date.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_Date.Name = "txt_Date"
        Me.txt_Date.Size = New System.Drawing.Size(150, 20)
        Me.txt_Date.TabIndex = 5
        '
        'SampleTextboxEditor
        '
        Me.Controls.Add(Me.txt_Date)
        Me.Name = "SampleTextboxEditor"
        Me.Size = New System.Drawing.Size(150, 20)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Public Sub SetText(ByVal Value As String)
        txt_Date.Text = Value
    End Sub

    Public Function GetText() As String
        Return txt_Date.Text
    End Function
End Class
