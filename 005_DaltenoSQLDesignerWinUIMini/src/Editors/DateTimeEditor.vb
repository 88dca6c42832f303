' Date-and-time picker that shows the culture's short date and short time patterns and outputs
' values as yyyy-MM-dd HH:mm:ss.
Imports System.ComponentModel

Namespace Editors
    <ToolboxItem(False)> Public Class DateTimeEditor
        Inherits DateTimeEditorBase

        Public Sub New()
            OutputFormat = "yyyy-MM-dd HH:mm:ss"
            Format = DateTimePickerFormat.Custom
            CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " " & System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortTimePattern
        End Sub
    End Class
End Namespace
