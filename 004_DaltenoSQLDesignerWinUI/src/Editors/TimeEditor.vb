' Time picker that shows the current culture's short time pattern with spin buttons, while its
' OutputFormat is fixed to 24-hour "HH:mm:ss".
Imports System.ComponentModel
Imports System.Globalization

Namespace Editors
    <ToolboxItem(False)>
    Public Class TimeEditor
        Inherits DateTimeEditorBase
#Region "Constructor/Initialisation"
        Public Sub New()
            MyBase.New()
            OutputFormat = "HH:mm:ss"
            Format = DateTimePickerFormat.Custom
            CustomFormat = DateTimeFormatInfo.CurrentInfo.ShortTimePattern
            ShowUpDown = True
        End Sub
#End Region
    End Class
End Namespace
