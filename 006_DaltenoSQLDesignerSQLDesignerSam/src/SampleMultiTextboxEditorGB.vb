Option Strict On
Option Explicit On 

Imports Dalteno.SQLDesigner.WinUI.CommonUI

''' <summary>
''' List editor registered as "Multi Text Box". Each list item carries its own SampleTextboxEditor
''' as controller, assigned in btn_AddText_Click.
''' </summary>
Public Class SampleMultiTextboxEditorGB
    Inherits Dalteno.SQLDesigner.WinUI.CommonUI.RichControlListEditor

    ' Windows Form Designer generated code
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btn_AddText As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btn_AddText = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btn_AddText)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(304, 32)
        Me.Panel1.TabIndex = 3
        '
        'btn_AddText
        '
        Me.btn_AddText.Location = New System.Drawing.Point(5, 6)
        Me.btn_AddText.Name = "btn_AddText"
        Me.btn_AddText.Size = New System.Drawing.Size(52, 24)
        Me.btn_AddText.TabIndex = 2
        Me.btn_AddText.Text = "Add"
        '
        'RichControlListEditorGB
        '
        Me.Controls.Add(Me.Panel1)
        Me.Name = "RichControlListEditorGB"
        Me.Size = New System.Drawing.Size(304, 98)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "Overridable Functions"

    ' you can set up custom controls for the DataChanged event.
    Public Overrides Sub SetupCustomEditor(ByVal LB As Windows.Forms.ListBox, ByVal SelectedIndex As Integer)
        ' Only this editor's own ListBox is handled; calls for any other list box are ignored.
        If LB Is Me.ListBox Then
            ' Index -1 means no selection. Each item's control is filled only once, from the
            ' selected item's text, and is then marked as loaded.
            If SelectedIndex >= 0 AndAlso Not CType(LB.Items(SelectedIndex), RichListItem).CustomControlLoaded Then

                ' The cast requires the controller to be a SampleTextboxEditor; an item whose
                ' controller is of another type throws here.
                CType(CType(LB.Items(SelectedIndex), RichListItem).CustomControlController, SampleTextboxEditor).SetText(Me.ListBox.Text)
                ' so we don't have to cast this control type every time an item is selected, mark it as already loaded.
                CType(LB.Items(SelectedIndex), RichListItem).CustomControlLoaded = True
            End If
        End If
    End Sub

    ' This function sets up a list item with all supporting info
    ' To be used only if a DB query is required to complete the
    ' List Item info
    Public Overrides Function SetupWorkingList(ByVal LB As Windows.Forms.ListBox) As Boolean
        MyBase.SetupWorkingList(LB)
        Return True
        ' However.. if the Query may return errors,
        ' sets up the list and returns 'false' if
        ' anything fails (and provides feedback).
        ' then returns 'true' when complete if the
        ' list is set up without problems.

        ' In this example, load does not return an error,
        ' so return values are always true.
    End Function

    ' This PRIVATE routine is the final step, after all items have been
    ' added to the list.  Once all items are read, and any custom controls
    ' are configured, this function is called to complete the configuration
    ' procedure
    ' this sub should exist in any file that inherits from richcontrollisteditor
    Private Sub CompleteWorkingList()

    End Sub
#End Region


#Region "List Handeling"


    ' Add items to the listbox
    Private Sub btn_AddText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AddText.Click

        Dim NewItem As New RichListItem(String.Empty, String.Empty, Me.Schema)
        Dim NewItemControl As New SampleTextboxEditor

        Dim IDX As Integer

        ' The criteria class will grab this event, if it exists. You can use it
        ' to add features to the control, even modify the layout and add',options.
        ' once issued, the following events fire
        ' 1) ListBox.ItemAdded
        ' 2) ListBox.SelectedIndexChanged
        ' 3) SetupCustomEditor
        '     (both steps 2 and 3 are required.. 3 will always fire after 2.)
        ' 4) ListBox.DataChanged

        IDX = ListBox.Items.Add(NewItem)
        ' Must be set before SelectedIndex below, because that selection leads to
        ' SetupCustomEditor, which casts this controller to SampleTextboxEditor.
        NewItem.CustomControlController = NewItemControl

        ' force all the fired events.
        Me.ListBox.SelectedIndex = IDX

        ' added items are NOT automatically saved.
        ' The host application must save the items,
        ' OnDetach(#) function.


    End Sub

#End Region

#Region "Save Functions"
    ' you MUST implement an 'OnDetach' function in your custom control implementation
    ' classes, the event is raised when the focus on the schmea changes.
    Public Overrides Sub CustomControlDetach(ByVal li As RichListItem, ByVal CustomControl As RichControl)
        ' The base class handles the item first; handling for this control belongs inside the Try.
        MyBase.CustomControlDetach(li, CustomControl)

        Try
            If Not li Is Nothing AndAlso Not CustomControl Is Nothing Then

                ' do something with the custom RichControl 
            End If
        Catch
            ' notify of unexpected error
        End Try
    End Sub

    ' responds to the DetachListControls sub in CriteriaURLIndex or Columns List.
    Public Overrides Sub CustomControlDetachAll()
        ' in this example, we don't need to do anything.
    End Sub
#End Region

End Class
