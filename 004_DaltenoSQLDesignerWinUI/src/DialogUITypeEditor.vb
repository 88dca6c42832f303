' Property-grid editor that edits a value in a modal dialog. GetEditStyle reports Modal whenever
' the grid supplies a context with an instance. EditValue then finds the property's
' DialogUIEditorAttribute, creates the editor type it names, and gives the dialog the current
' value and the attribute's title. The edited value comes back only when the dialog closes with
' OK.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class DialogUITypeEditor
  Inherits UITypeEditor
  Public Sub New()
    MyBase.New()
  End Sub

  Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
    'Used to supply value Data for a Values Property
    If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
      ' Declared outside the Try so the Finally block can dispose the dialog on every path,
      ' including the exceptions thrown below.
      Dim dlg As fEditorBase = Nothing
      Try
        'create the dialog
        Dim Att As DialogUIEditorAttribute = CType(context.PropertyDescriptor.Attributes(GetType(DialogUIEditorAttribute)), DialogUIEditorAttribute)
        If Not Att Is Nothing Then
          ' Activator uses the parameterless constructor, and the result is held as an
          ' fEditorBase, so the attribute's editor type has to convert to one.
          dlg = Activator.CreateInstance(Att.EditorType)
          If Not (dlg Is Nothing) Then
            dlg.Text = Att.Title
            dlg.Value = value
            ' The edited Value is read before the Finally block disposes the dialog.
            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return dlg.Value
            ' Cancel or any other result hands back the original value, so the property is left as
            ' it was.
            Return value
          Else
            Throw New InvalidOperationException(String.Format("Unable to create the Editor Type '{0}' for property '{1}'", Att.EditorType.ToString, context.PropertyDescriptor.DisplayName))
          End If
        Else
          Throw New InvalidOperationException(String.Format("An attribute of type '{0}' was not found on property '{1}', unable to create dialog editor", GetType(DialogUIEditorAttribute).ToString, context.PropertyDescriptor.DisplayName))
        End If
      Finally
        If Not (dlg Is Nothing) Then dlg.Dispose()
      End Try
    End If
    Return value  'If no context (and therefore dialog) we just return the value and do nothing.
  End Function

  Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
    ' Without an instance, the base style applies, which matches EditValue returning the value
    ' unchanged when there is nothing to edit.
    If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
      Return UITypeEditorEditStyle.Modal
    End If
    Return MyBase.GetEditStyle(context)
  End Function
End Class
