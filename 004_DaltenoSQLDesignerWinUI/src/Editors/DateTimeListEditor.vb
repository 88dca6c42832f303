' Date-and-time list editor that shows the current culture's short date and time patterns but
' stores values in a fixed, sortable 24-hour format.
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports System.Globalization

Namespace Editors

    <ToolboxItem(False)> _
    Public Class DateTimeListEditor
        Inherits DateTimeListEditorBase

        Public Sub New()
            MyBase.Format = DateTimeFormatInfo.CurrentInfo.ShortDatePattern + " " + DateTimeFormatInfo.CurrentInfo.ShortTimePattern
            MyBase.OutputFormat = "yyyy-MM-dd HH:mm:ss"
        End Sub

    End Class

End Namespace
