Imports System.ComponentModel

Namespace DataGridTextBoxCombo
  ''' <summary>
  ''' A combobox that ignores its keyup events
  ''' </summary>
  <ToolboxItem(False)> _
  Public Class NoKeyUpCombo : Inherits ComboBox

    Private WM_KEYUP As Int32 = &H101

    ''' <summary>
    ''' Overrides ComboBox.WndProc()
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
      ' Key-release messages are dropped here; every other message goes to the normal ComboBox
      ' handling.
      If m.Msg = WM_KEYUP Then
        ' BlockKeyUp
      Else
        MyBase.WndProc(m)
      End If
    End Sub   ' WndProc

  End Class  ' NoKeyUpCombo

End Namespace
