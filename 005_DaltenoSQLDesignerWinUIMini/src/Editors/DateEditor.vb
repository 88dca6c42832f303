' Single-date picker that shows the culture's short date pattern and outputs values as yyyy-MM-dd.
Imports System.ComponentModel

Namespace Editors
    <ToolboxItem(False)> Public Class DateEditor
        Inherits DateTimeEditorBase

        Public Sub New()
            OutputFormat = "yyyy-MM-dd"
            Format = DateTimePickerFormat.Custom
            CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
        End Sub
    End Class
End Namespace
