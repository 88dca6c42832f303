' Sets up the time-only variants of the date/time editors. Each one displays the current culture's
' short time pattern with an up-down spinner, but always outputs 24-hour "HH:mm:ss", whatever the
' display culture is.
Imports System.Windows.Forms

Namespace Editors
<System.ComponentModel.ToolboxItem(False)> _
Public Class TimeEditor
    Inherits DateTimeEditorBase


    Public Sub New()
        MyBase.New()
        Me.OutputFormat = "HH:mm:ss"
        Me.Format = DateTimePickerFormat.Custom
        ' The picker shows times in the user's locale, while OutputFormat fixes the text handed
        ' on.
        Me.CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortTimePattern
        Me.ShowUpDown = True
    End Sub
End Class


<System.ComponentModel.ToolboxItem(False)> _
Public Class TimeListEditor
    Inherits DateTimeListEditorBase

    Public Sub New()
        MyBase.New()
        Me.Format = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortTimePattern
        Me.OutputFormat = "HH:mm:ss"
        Me.ShowUpDown = True
    End Sub

End Class
End Namespace
