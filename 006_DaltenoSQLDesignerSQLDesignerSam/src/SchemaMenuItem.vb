' Menu entry that stands for one schema, carrying its file name and identifier and labelling
' itself by the context it was built for. Clicking any such entry raises one shared event with the
' clicked item as sender, so a single class-level handler can open the matching schema.
Imports System
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Dalteno.SQLDesigner
Imports Dalteno.SQLDesigner.Engine
Public Class SchemaMenuItem
Inherits MenuItem

Private _schemaFileName As String
Private _schemaGUID As String
Private _menuItemContext As sqldesignersample1.SchemaMenuItem.SchemaMenuItemContexts

'Event raised when schema opened from menu item
Public Shared Event SchemaSelectedEvent(ByVal Sender As SchemaMenuItem)

Public Sub New()
End Sub
Public Sub New(ByVal SchemaName As String, ByVal SchemaFileName As String, ByVal SchemaGUID As String, ByVal Context As SchemaMenuItem.SchemaMenuItemContexts)
' Context must be set before Text, because the Text setter picks its label format from it;
' otherwise the default EditSchemaContext (0) format would be used.
SchemaMenuItemContext = Context
Text = SchemaName
Me.SchemaFileName = SchemaFileName
Me.SchemaGUID = SchemaGUID
End Sub
Public Property SchemaFileName() As String
Get
    Return _schemaFileName
End Get
Set(ByVal Value As String)
    _schemaFileName = Value
End Set
End Property
Public Property SchemaGUID() As String
Get
    Return _schemaGUID
End Get
Set(ByVal Value As String)
    _schemaGUID = Value
End Set
End Property
Public Property SchemaMenuItemContext() As sqldesignersample1.SchemaMenuItem.SchemaMenuItemContexts
Get
    Return _menuItemContext
End Get
Set(ByVal Value As sqldesignersample1.SchemaMenuItem.SchemaMenuItemContexts)
    _menuItemContext = Value
End Set
End Property
Public Overloads Property Text() As String
Get
    Return MyBase.Text
End Get
Set(ByVal Value As String)
    ' Example: NewQueryContext with "Orders" gives "Based on Schema: Orders", while
    ' EditSchemaContext keeps "Orders". A context matching neither case leaves the text unchanged.
    Select Case SchemaMenuItemContext
    Case sqldesignersample1.SchemaMenuItem.SchemaMenuItemContexts.EditSchemaContext
    MyBase.Text = Value
    Case sqldesignersample1.SchemaMenuItem.SchemaMenuItemContexts.NewQueryContext
    MyBase.Text = "Based on Schema: " & Value
    End Select
End Set
End Property
Protected Overloads Overrides Sub OnClick(ByVal e As System.EventArgs)
' The event is Shared, so handlers subscribe once for all items and tell them apart by Sender.
RaiseEvent SchemaSelectedEvent(Me)
End Sub
Public Enum SchemaMenuItemContexts
EditSchemaContext = 0
NewQueryContext = 1
End Enum
End Class
