' Sets the list editor to show dates with the current culture's short date and time patterns, and
' to write them as "yyyy-MM-dd HH:mm:ss".
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.WinUI.Mini.Editors.PopupControl
Imports System.Globalization

Namespace Editors
    <ToolboxItem(False)> Public Class DateTimeListEditor
        Inherits DateTimeListEditorBase

        Public Sub New()
            Me.Format = DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " " & _
              DateTimeFormatInfo.CurrentInfo.ShortTimePattern
            OutputFormat = "yyyy-MM-dd HH:mm:ss"
        End Sub
    End Class
End Namespace
