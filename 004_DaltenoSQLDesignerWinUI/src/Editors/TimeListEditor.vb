' Time variant of DateTimeListEditorBase: the display format comes from the culture's short time
' pattern, OutputFormat is fixed to "HH:mm:ss", and ShowUpDown is on.
Imports System.ComponentModel
Imports System.Globalization

Namespace Editors
    <ToolboxItem(False)>
    Public Class TimeListEditor
        Inherits DateTimeListEditorBase
#Region "Initialization/Constructor"
        Public Sub New()
            Format = DateTimeFormatInfo.CurrentInfo.ShortTimePattern
            OutputFormat = "HH:mm:ss"

            ShowUpDown = True
        End Sub
#End Region
    End Class
End Namespace
