' List editor for dates that shows entries in the culture's short date pattern and outputs them as
' yyyy-MM-dd.
Imports System.ComponentModel

Namespace Editors
    <ToolboxItem(False)> Public Class DateListEditor
        Inherits DateTimeListEditorBase

        Public Sub New()
            MyBase.New()
            Format = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
            OutputFormat = "yyyy-MM-dd"
        End Sub
    End Class
End Namespace
