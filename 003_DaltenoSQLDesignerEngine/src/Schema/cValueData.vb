' Describes where a field's allowed values come from. It stores the source kind, its definition
' text and two further strings, ValueDataValueID and ValueDataValueDisp, as entries in the field's
' DataColumn ExtendedProperties. Setters skip unchanged values and set the schema's NeedsSaving
' unless the field's table is non-persistent. StaticOptionView parses the stored definition of a
' static list into a DataView with one row per option, holding the database value and the display
' value.
Option Explicit On
Option Strict On

Imports Dalteno.SQLDesigner.Engine.Common

Namespace Schema


    Public Class cValueData
        ''' <summary>
        ''' The only state: every property reads and writes this field's DataColumn.
        ''' </summary>
        Private _field As cField

        Public Sub New(ByVal Field As cField)
            _field = Field
        End Sub

        Public Property ValueDataType() As ValueDataTypes
            Get
                ' Reading the type of a column with no entry stores 0 there without setting
                ' NeedsSaving, so the first read changes the column's properties.
                If Not _field.DataCol.ExtendedProperties.Contains("ValueDataType") Then
                    _field.DataCol.ExtendedProperties.Add("ValueDataType", 0)
                End If
                Return CType(_field.DataCol.ExtendedProperties("ValueDataType"), ValueDataTypes)
            End Get
            Set(ByVal Value As ValueDataTypes)
                If Value = Me.ValueDataType Then
                    Exit Property
                End If
                If _field.DataCol.ExtendedProperties.Contains("ValueDataType") Then
                    ' Stored as an Integer, which the getter converts back to the enum.
                    _field.DataCol.ExtendedProperties("ValueDataType") = CType(Value, Integer)
                Else
                    _field.DataCol.ExtendedProperties.Add("ValueDataType", CType(Value, Integer))
                End If
                If Not _field.Table.NonPersistentTable Then
                    _field.Table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' For a static list, this text holds the options that StaticOptionView parses.
        ''' </summary>
        Public Property ValueDataDefinition() As String
            Get
                If _field.DataCol.ExtendedProperties.Contains("ValueDataDefinition") Then
                    Return CType(_field.DataCol.ExtendedProperties("ValueDataDefinition"), String)
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                If Me.ValueDataDefinition = Value Then
                    Exit Property
                End If
                If _field.DataCol.ExtendedProperties.Contains("ValueDataDefinition") Then
                    _field.DataCol.ExtendedProperties("ValueDataDefinition") = Value
                Else
                    _field.DataCol.ExtendedProperties.Add("ValueDataDefinition", Value)
                End If
                If Not _field.Table.NonPersistentTable Then
                    _field.Table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property ValueDataValueID() As String
            Get
                If _field.DataCol.ExtendedProperties.Contains("ValueDataValueID") Then
                    Return CType(_field.DataCol.ExtendedProperties("ValueDataValueID"), String)
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                If Me.ValueDataValueID = Value Then
                    Exit Property
                End If
                If _field.DataCol.ExtendedProperties.Contains("ValueDataValueID") Then
                    _field.DataCol.ExtendedProperties("ValueDataValueID") = Value
                Else
                    _field.DataCol.ExtendedProperties.Add("ValueDataValueID", Value)
                End If
                If Not _field.Table.NonPersistentTable Then
                    _field.Table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property ValueDataValueDisp() As String
            Get
                If _field.DataCol.ExtendedProperties.Contains("ValueDataValueDisp") Then
                    Return CType(_field.DataCol.ExtendedProperties("ValueDataValueDisp"), String)
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                If Me.ValueDataValueDisp = Value Then
                    Exit Property
                End If
                If _field.DataCol.ExtendedProperties.Contains("ValueDataValueDisp") Then
                    _field.DataCol.ExtendedProperties("ValueDataValueDisp") = Value
                Else
                    _field.DataCol.ExtendedProperties.Add("ValueDataValueDisp", Value)
                End If
                If Not _field.Table.NonPersistentTable Then
                    _field.Table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives a short label for the source kind; any unlisted kind gives an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case Me.ValueDataType
                Case ValueDataTypes.UserSupplied
                    Return "User Supplied"
                Case ValueDataTypes.StaticOptionList
                    Return "Static List"
                Case ValueDataTypes.QueryResultList
                    Return "SQL Query"
                Case ValueDataTypes.DataTableList
                    Return "DataTable List"
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Builds a new DataTable on every call, so edits made through the returned view do not
        ''' change ValueDataDefinition.
        ''' </summary>
        Public Function StaticOptionView() As DataView
            ' Options are separated by this control character, and each option's database value
            ' and display text by ChrW(18).
            Const cRowDelim As String = ChrW(20)

            Dim dtblOptions As New DataTable
            ' The empty third argument is the column expression, so both columns are ordinary
            ' stored columns.
            dtblOptions.Columns.Add("ID", GetType(String), String.Empty)
            dtblOptions.Columns.Add("Display", GetType(String), String.Empty)
            dtblOptions.Columns.Item(0).Caption = "Database Value"
            dtblOptions.Columns.Item(1).Caption = "Display Value"
            Dim row As DataRow

            Dim Options() As String
            Dim IDDisp() As String

            Options = Split(Me.ValueDataDefinition, cRowDelim)
            If Options Is Nothing Then
                row = dtblOptions.NewRow
                row("ID") = NullValueToken
                row("Display") = String.Empty
                dtblOptions.Rows.Add(row)
            Else
                For iLoop As Integer = 0 To UBound(Options)
                    row = dtblOptions.NewRow
                    IDDisp = Split(Options(iLoop), ChrW(18))
                    ' An option with at least two parts uses its first two parts as ID and
                    ' display, so parts A and Apple yield ID A and display Apple, and any further
                    ' parts are dropped. An option without a separator gives a row with both
                    ' blank.
                    If UBound(IDDisp) > 0 Then
                        row("ID") = IDDisp(0)
                        row("Display") = IDDisp(1)
                    Else
                        row("ID") = String.Empty
                        row("Display") = String.Empty
                    End If
                    dtblOptions.Rows.Add(row)
                Next
            End If

            Return New DataView(dtblOptions)
        End Function

        Public ReadOnly Property Field() As cField
            Get
                Return _field
            End Get
        End Property

    End Class

End Namespace
