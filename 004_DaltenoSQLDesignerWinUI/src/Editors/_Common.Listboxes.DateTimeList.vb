' Edits a list of dates in a popup. The user picks a date in dtPicker and adds it to lst_Values as
' a DateListItem, which keeps the picker's text for display and the Date for output. The Value
' getter turns the list into a string array written with OutputFormat. The Value setter parses a
' string array back into items shown with Format, then pushes the joined DisplayValue through
' UpdateDisplayValue. PreventClose stays set while the picker's calendar is dropped down, and
' Return, Escape and Tab hide the control.
Namespace Editors

Public Class DateTimeListBase

    Private _DataSource As DataView

    Private _value() As String
    Private _outputformat As String


    ''' <summary>
    ''' Pairs the text shown in the list with the underlying Date; ToString returns Display, so the
    ''' list box shows the text while Value keeps the full date.
    ''' </summary>
    Public Class DateListItem
        Private _value As Date
        Private _display As String

        Public Sub New(ByVal display As String, ByVal value As Date)
            _display = display
            _value = value
        End Sub
        Public Property Display() As String
            Get
                Return _display
            End Get
            Set(ByVal Value As String)
                _display = value
            End Set
        End Property
        Public Property Value() As Date
            Get
                Return _value
            End Get
            Set(ByVal Value As Date)
                _value = value
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return Display
        End Function
    End Class

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Public Property OutputFormat() As String
        Get
            Return _outputformat
        End Get
        Set(ByVal Value As String)
            _outputformat = Value
        End Set
    End Property
    Public Property Format() As String
        Get
            Return dtPicker.CustomFormat
        End Get
        Set(ByVal Value As String)
            dtPicker.CustomFormat = Value
        End Set
    End Property
    Public Property ShowUpDown() As Boolean
        Get
            Return dtPicker.ShowUpDown
        End Get
        Set(ByVal Value As Boolean)
            dtPicker.ShowUpDown = Value
        End Set
    End Property
    ''' <summary>
    ''' Joins every item's Display with ", " and trims the trailing separator; for example, items
    ''' "01/02" and "03/04" build "01/02, 03/04, ", which becomes "01/02, 03/04". An empty list
    ''' gives an empty string.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property DisplayValue() As String
        Get
            Dim result As String = String.Empty
            Dim i As Integer
            For i = 0 To lst_Values.Items.Count - 1
                result &= (CType(lst_Values.Items.Item(i), DateListItem).Display) & ", "
            Next
            If result Is Nothing Then Return Nothing
            Return result.TrimEnd(",", " ")
        End Get
    End Property

    ''' <summary>
    ''' Nothing becomes an empty string, while DBNull or a text that Engine.Common.IsNullTextToken
    ''' accepts becomes Engine.Common.NullValueToken; anything else is cast to String.
    ''' </summary>
    Private Function NullCorrect(ByVal obj As Object) As String
        If Not obj Is Nothing Then
            If obj Is DBNull.Value OrElse Engine.Common.IsNullTextToken(CType(obj, String)) Then
                Return Engine.Common.NullValueToken
            Else
                Return CType(obj, String)
            End If
        Else
            Return String.Empty
        End If
    End Function

    Public Overloads Overrides Property Value() As Object
        Get
            ' An empty list yields Nothing rather than a zero-length array.
            If Not lst_Values.Items.Count > 0 Then Return Nothing
            Dim Result(lst_Values.Items.Count - 1) As String
            Dim i As Integer
            For i = 0 To lst_Values.Items.Count - 1
                ' Dates are written with OutputFormat, not the display Format, so the returned
                ' strings can differ from what the list shows.
                Result(i) = NullCorrect(CType(lst_Values.Items.Item(i), DateListItem).Value.ToString(OutputFormat))
            Next
            Return Result
        End Get
        Set(ByVal Value As Object)
            ' Nothing clears the list, and any type other than String() raises FormatException;
            ' each string is read with Date.Parse and then re-rendered with Format for display.
            If Value Is Nothing OrElse TypeOf Value Is String() Then
                _value = CType(Value, String())
                lst_Values.Items.Clear()
                If Not _value Is Nothing Then
                    Dim i As Integer
                    For i = 0 To UBound(_value)
                        lst_Values.Items.Add(New DateListItem(Date.Parse(_value(i)).ToString(Format), Date.Parse(_value(i))))
                    Next
                End If
                ' Refreshes the shown text only after the list has been rebuilt.
                UpdateDisplayValue(DisplayValue)
            Else
                Throw New System.FormatException(String.Format("Expecting string array but recieved '{0}'", TypeName(Value)))
            End If
        End Set
    End Property

    Private Sub KeyDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Return, Keys.Escape, Keys.Tab
                Hide()
        End Select
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' &H100 is the Windows key-down message; Tab is normally taken for focus navigation before
        ' KeyDown fires, so it is forwarded here by hand before base processing continues.
        If msg.Msg = &H100 Then
            If keyData = Keys.Tab Then KeyDownHandler(Me, New KeyEventArgs(keyData))
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub btn_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Add.Click
        Dim exists As Boolean

        ' Duplicates are detected by comparing both dates rendered with _outputformat. With
        ' "yyyy-MM-dd", 10:00 and 15:00 on the same day count as the same entry, and the second
        ' one is not added.
        For Each item As DateListItem In lst_Values.Items
            If item.Value.ToString(_outputformat) = dtPicker.Value.ToString(_outputformat) Then
                exists = True
                Exit For
            End If
        Next
        If Not exists Then
            lst_Values.Items.Add(New DateListItem(dtPicker.Text, dtPicker.Value))
        End If
    End Sub

    Private Sub dtPicker_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPicker.CloseUp
        PreventClose = False
    End Sub

    ''' <summary>
    ''' The flag stays set from DropDown until CloseUp, so it covers the whole time the calendar is
    ''' open.
    ''' </summary>
    Private Sub dtPicker_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtPicker.DropDown
        PreventClose = True
    End Sub

    Private Sub btn_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Delete.Click
        If lst_Values.SelectedItem Is Nothing Then Exit Sub
        lst_Values.Items.Remove(lst_Values.SelectedItem)
    End Sub

    Private Sub lst_Values_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Values.SelectedIndexChanged
        ' Delete is enabled only while a row is selected; btn_Delete_Click also returns early when
        ' nothing is selected.
        If lst_Values.SelectedIndex >= 0 Then
            btn_Delete.Enabled = True
        Else
            btn_Delete.Enabled = False
        End If
    End Sub
End Class
End Namespace
