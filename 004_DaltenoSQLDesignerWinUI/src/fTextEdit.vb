''' <summary>
''' Editor form that edits a single text value through the base class's object-typed Value property.
''' </summary>
Public Class fTextEdit
    Inherits fEditorBase

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub fTextEdit_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Clears any selection when the form gains focus.
        txt_Value.SelectionLength = 0
    End Sub

    Public Overrides Property Value() As Object
        Get
            Return txt_Value.Text
        End Get
        Set(ByVal Value As Object)
            ' Non-string values are ignored, leaving the current text unchanged.
            If TypeOf Value Is String Then
                txt_Value.Text = CStr(Value)
            End If
        End Set
    End Property

End Class
