' Holds the engine's shared helpers and the types that the engine and its UI pass to each other. A
' shared null-text token list recognises user text meaning "no value". DBDelim wraps identifiers
' in the schema's delimiter characters when they clash with a keyword list or contain illegal
' characters. Validate checks a condition value against its field's data type and then against
' optional bound, length, regex and case rules; it calls CompareBound for the bound checks.
' SQLDExtendedPropertiesBase keeps a string hashtable that marks its owning schema or query as
' needing saving on each change and writes itself out as Properties/Prop XML. The remaining
' members are event-argument classes, enums and interfaces used by the rest of the engine.
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Works only as a container. Every helper is Shared and every nested type is reached as Common.X,
''' so nothing here needs an instance.
''' </summary>
Public Class Common

#Region "Properties and Methods to Manipulate NullText Tokens"

    ''' <summary>
    ''' One spelling a user may type to mean null, with a flag that decides whether IsNullTextToken
    ''' also accepts other letter cases.
    ''' </summary>
    Public Structure NullTextToken
        Dim Token As String
        Dim CaseSensitive As Boolean
    End Structure
    ''' <summary>
    ''' Shared by the whole process and Nothing until the first AddNullTextToken call. After that it
    ''' grows by one element per call, and nothing shown here removes entries.
    ''' </summary>
    Private Shared _NullText() As NullTextToken

    ''' <summary>
    ''' While no token has been added, this returns a new one-element array holding a
    ''' case-insensitive "null". Once any token is added, only the added tokens are returned. So
    ''' after adding only "nil", the text "null" no longer matches.
    ''' </summary>
    Public Shared ReadOnly Property NullTextTokens() As NullTextToken()
        Get
            If _NullText Is Nothing Then
                Dim t(0) As NullTextToken
                t(0).Token = "null"
                t(0).CaseSensitive = False
                Return t
            End If
            Return _NullText
        End Get
    End Property
    ''' <summary>
    ''' This indexed form mirrors the default above. Index 0 with no registered tokens gives the
    ''' built-in "null" entry, and any other index with none registered throws.
    ''' </summary>
    Public Shared ReadOnly Property NullTextTokens(ByVal Index As Integer) As NullTextToken
        Get
            If _NullText Is Nothing AndAlso Index = 0 Then
                Dim t(0) As NullTextToken
                t(0).Token = "null"
                t(0).CaseSensitive = False
                Return t(0)
            Else
                ' Only the upper bound is checked here. A negative index with a registered array
                ' is left to the runtime array access.
                If _NullText Is Nothing OrElse Index > UBound(_NullText) Then _
                Throw New IndexOutOfRangeException(String.Format("You requested element {0} and that element is out of bounds for the current NullTextTokens array.", Index))
            End If
            Return _NullText(Index)
        End Get
    End Property

    ''' <summary>
    ''' Appends without checking for duplicates. Adding the same token twice stores two entries,
    ''' which does not change what IsNullTextToken matches.
    ''' </summary>
    Public Shared Sub AddNullTextToken(ByVal TokenValue As String, ByVal CaseSensitive As Boolean)
        If _NullText Is Nothing Then
            ReDim _NullText(0)
        Else
            ReDim Preserve _NullText(UBound(_NullText) + 1)
        End If
        _NullText(UBound(_NullText)).Token = TokenValue
        _NullText(UBound(_NullText)).CaseSensitive = CaseSensitive
    End Sub

    ''' <summary>
    ''' Tries an exact match first. It then lowercases both sides only for tokens not flagged
    ''' case-sensitive. Example: token "NULL" with CaseSensitive False and input "Null" gives "null"
    ''' = "null", so the result is True. With CaseSensitive True the result is False, unless the
    ''' project's Option Compare makes "=" case-blind.
    ''' </summary>
    Public Shared Function IsNullTextToken(ByVal TextValue As String) As Boolean
        For Each t As NullTextToken In NullTextTokens
            If TextValue = t.Token OrElse (Not (t.CaseSensitive) AndAlso LCase(TextValue) = LCase(t.Token)) Then _
                Return True
        Next
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Both are Const, so their values are compiled into any code that references them. Changing
    ''' one means rebuilding that code as well.
    ''' </summary>
    Public Const KeyValSeparator As String = ChrW(18)
    Public Const ElementSeparator As String = ChrW(20)

#Region "Extract name in Element"
    ''' <summary>
    ''' Turns each member name of EnumType into space-separated words. It does this by inserting a
    ''' space before a capital that either follows a non-capital or starts a new capitalised word.
    ''' Any character equal to its own UCase counts as a capital, which includes digits.
    ''' </summary>
    Public Shared Function GetEnumNames(ByVal EnumType As Type) As String()
        Dim Names() As String = [Enum].GetNames(EnumType)
        Dim sb As New StringBuilder()
        Dim i As Integer
        Dim lastCap As Boolean
        ' One StringBuilder is reused for every name and emptied at the end of each pass. Names
        ' keep the order that Enum.GetNames returns them in.
        For n As Integer = LBound(Names) To UBound(Names)
            sb.Append(Names(n))
            i = 0
            Do While i < sb.Length
                ' Example "SQLServerSpec": S at 0 gets no space; Q and L are followed by capitals,
                ' so no space; S of Server is followed by lowercase 'e', so a space goes before
                ' it; S of Spec follows lowercase 'r', so a space goes before it. The result is
                ' "SQL Server Spec".
                If sb.Chars(i) = UCase(sb.Chars(i)) Then
                    ' Example "Oracle9PlusDatabase": '9' follows lowercase 'e', so a space is
                    ' inserted before it. 'P' follows the capital-like '9' but is followed by
                    ' lowercase 'l', so it also gets a space. The result is "Oracle 9 Plus
                    ' Database".
                    If Not lastCap OrElse (sb.Length > i + 1 AndAlso sb.Chars(i + 1) <> UCase(sb.Chars(i + 1))) Then
                        If i > 0 Then
                            sb.Insert(i, " "c)
                            ' Skips past the inserted space so the same capital is not examined
                            ' twice.
                            i += 1
                        End If
                        lastCap = True
                    End If
                Else
                    lastCap = False
                End If
                i += 1
            Loop
            ' The trim guards the ends of the name, although the loop only inserts spaces at
            ' positions after 0.
            Names(n) = sb.ToString().Trim()
            sb.Remove(0, sb.Length)
        Next

        Return Names
    End Function
#End Region


#Region "Methods that operate on Enum Flags"
    ''' <summary>
    ''' True only when every bit of Flagvalue is present in enumValue. Example: (fnCount Or fnSum) =
    ''' 3 tested with fnSum = 2 gives 3 And 2 = 2, so True. With SQLParts.SelectClause = 3 against
    ''' 1, it gives 1 And 3 = 1, which is not 3, so False. A Flagvalue of 0 returns True for any
    ''' enumValue.
    ''' </summary>
    Public Shared Function IsEnumFlagSet(ByVal enumValue As Int32, ByVal Flagvalue As Int32) As Boolean
        Return (enumValue And Flagvalue) = Flagvalue
    End Function
#End Region

    ''' <summary>
    ''' Returns Nothing for Nothing or DBNull. It returns the text unchanged when either schema
    ''' delimiter is unset. Otherwise it wraps the original text in the delimiters when forced or
    ''' when the name needs them. Example: "order" is a keyword, "Order Details" contains a space
    ''' and "2ndTable" starts with a digit, so all three get wrapped.
    ''' </summary>
    Public Shared Function DBDelim(ByVal DBObject As System.Object, ByVal MultiPartNameAllowed As Boolean, ByVal ForceDelimiters As Boolean) As String
        If DBObject Is Nothing OrElse DBObject Is DBNull.Value Then
            Return Nothing
        Else
            ' Delimiters are read from shared members of Schema.cSchema, so the result depends on
            ' whichever schema last set them.
            If Schema.cSchema.DatabaseTokenDelimiterCharLeft = Nothing OrElse Schema.cSchema.DatabaseTokenDelimiterCharRight = Nothing Then
                Return DBObject.ToString()
            Else
                ' The lowercase copy is used only for the tests. The returned text keeps the
                ' caller's original casing.
                Dim o As String = DBObject.ToString.ToLower
                ' AndAlso binds tighter than OrElse, so the dot test applies only when multi-part
                ' names are not allowed. Example: "dbo.Orders" is returned as-is when
                ' MultiPartNameAllowed is True, and wrapped as a whole when it is False.
                If ForceDelimiters OrElse Array.IndexOf(Keywords, o) >= 0 OrElse o.IndexOfAny(NonLegalObjectNameChars) >= 0 OrElse IsNumeric(o(0)) OrElse (Not (MultiPartNameAllowed)) AndAlso o.IndexOf("."c) >= 0 Then
                    Return Schema.cSchema.DatabaseTokenDelimiterCharLeft & DBObject.ToString & Schema.cSchema.DatabaseTokenDelimiterCharRight
                Else
                    Return DBObject.ToString
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns String.Empty, not Nothing, for empty input. When the first character equals the left
    ''' delimiter, the first and last characters are dropped without checking that the last one is
    ''' the right delimiter. Example: a name of delimiter + "Order" + delimiter comes back as
    ''' "Order".
    ''' </summary>
    Public Shared Function StripDelimiters(ByVal name As String) As String
        If String.IsNullOrEmpty(name) Then
            Return String.Empty
        ElseIf name.Substring(0, 1) = Schema.cSchema.DatabaseTokenDelimiterCharLeft Then
            Return name.Substring(1, name.Length - 2)
        Else
            Return name
        End If
    End Function


    ''' <summary>
    ''' Private shared list, searched linearly by Array.IndexOf against a lowercased name. Entries
    ''' must therefore stay lowercase, or DBDelim would not find them.
    ''' </summary>
    Shared Keywords() As String = {"absolute", "action", "ada", "add", "all", "allocate", "alter", "and", "any", "are", _
        "as", "asc", "assertion", "at", "authorization", "avg", "backup", "begin", "between", "bit", "bit_length", "both", _
        "break", "browse", "bulk", "by", "cascade", "cascaded", "case", "cast", "catalog", "char", "char_length", "character", _
        "character_length", "check", "checkpoint", "close", "clustered", "coalesce", "collate", "collation", "column", "commit", "compute", "connect", _
        "connection", "constraint", "constraints", "contains", "containstable", "continue", "convert", "corresponding", "count", "create", "cross", "current", "current_date", "current_time", _
        "current_timestamp", "current_user", "cursor", "database", "date", "day", "dbcc", "deallocate", "dec", "decimal", "declare", "default", "deferrable", _
        "deferred", "delete", "deny", "desc", "describe", "descriptor", "diagnostics", "disconnect", "disk", "distinct", "distributed", "domain", "double", _
        "drop", "dummy", "dump", "else", "end", "end-exec", "errlvl", "escape", "except", "exception", "exec", "execute", "exists", _
        "exit", "external", "extract", "false", "fetch", "file", "fillfactor", "first", "float", "for", "foreign", "fortran", "found", _
        "freetext", "freetexttable", "from", "full", "function", "get", "global", "go", "goto", "grant", "group", "having", "holdlock", "hour", "identity", "identity_insert", "identitycol", _
        "if", "immediate", "in", "include", "index", "indicator", "initially", "inner", "input", "insensitive", "insert", "int", "integer", "intersect", _
        "interval", "into", "is", "isolation", "join", "key", "kill", "language", "last", "leading", "left", "level", _
        "like", "lineno", "load", "local", "lower", "match", "max", "min", "minute", "module", "month", "names", _
        "national", "natural", "nchar", "next", "no", "nocheck", "nonclustered", "none", "not", "null", "nullif", "numeric", "octet_length", "of", _
        "off", "offsets", "on", "only", "open", "opendatasource", "openquery", "openrowset", "openxml", "option", "or", "order", "outer", "output", _
        "over", "overlaps", "pad", "partial", "pascal", "percent", "plan", "position", "precision", "prepare", "preserve", "primary", "print", _
        "prior", "privileges", "proc", "procedure", "public", "raiserror", "read", "readtext", "real", "reconfigure", "references", "relative", "replication", _
        "restore", "restrict", "return", "revoke", "right", "rollback", "rowcount", "rowguidcol", "rows", "rule", "save", "schema", _
        "scroll", "second", "section", "select", "session", "session_user", "set", "set", "setuser", "shutdown", "size", "smallint", _
        "some", "space", "sql", "sqlca", "sqlcode", "sqlerror", "sqlstate", "sqlwarning", "statistics", "substring", "sum", "system_user", _
        "table", "temporary", "textsize", "then", "time", "timestamp", "timezone_hour", "timezone_minute", "to", "top", "trailing", "tran", _
        "transaction", "translate", "translation", "trigger", "trim", "true", "truncate", "tsequal", "union", "unique", "unknown", _
        "update", "updatetext", "upper", "usage", "use", "user", "using", "value", "values", "varchar", "varying", "view", _
        "waitfor", "when", "whenever", "where", "while", "with", "work", "write", "writetext", "year", "zone"}
    ''' <summary>
    ''' Any one of these characters in a name makes DBDelim add delimiters. Friend, so other code in
    ''' the same assembly can test names against the same set.
    ''' </summary>
    Friend Shared NonLegalObjectNameChars() As Char = New Char() { _
                                                        " "c _
                                                      , "|"c _
                                                      , "-"c _
                                                      , ","c _
                                                      , "'"c _
                                                      , "<"c _
                                                      , ">"c _
                                                      , "="c _
                                                        }


    Public Shared NullValueToken As String = "(null)"

    ''' <summary>
    ''' Returned by Validate. Passed starts False, and NewValue stays Nothing unless a Case rule
    ''' applies.
    ''' </summary>
    Public Structure ValidationResult
        Private _Passed As Boolean
        Public Property Passed() As Boolean
            Get
                Return _Passed
            End Get
            Set(ByVal value As Boolean)
                ' Setting Passed to True clears ErrorMessage. Validate relies on this: it writes
                ' the message before each parse, and the message survives only if the parse
                ' throws.
                _Passed = value
                If value Then ErrorMessage = String.Empty
            End Set
        End Property

        Public ErrorMessage As String
        Public NewValue As String
    End Structure
    ''' <summary>
    ''' Conditions with a ValueProvider pass at once, with no other checks. Otherwise a Nothing
    ''' condition or value returns Passed False with no message. A value that fails its type parse
    ''' returns the type's message. Only values that parse go on to the field's validation rules.
    ''' </summary>
    Public Shared Function Validate(ByVal cond As Query.cCondition, ByVal value As String) As ValidationResult
        If cond.ValueProvider Is Nothing Then
            Dim vr As New ValidationResult
            If cond IsNot Nothing AndAlso value IsNot Nothing Then
                Try
                    ' Every fieldDataTypes member has a branch. NotSpecified and StringType accept
                    ' any text, so they pass straight through to the rule checks.
                    Select Case cond.ComparisonField.FieldDataType
                        Case fieldDataTypes.BooleanType
                            vr.ErrorMessage = "Field value must equal 'True' or 'False'"
                            ' Boolean.Parse accepts "True" or "False" in any letter case, ignoring
                            ' surrounding white space. The parsed result is discarded because only
                            ' the throw matters.
                            Boolean.Parse(value)
                            vr.Passed = True
                        Case fieldDataTypes.DateType
                            vr.ErrorMessage = "Field value must be a valid date."
                            ' Date.Parse reads the text using the current culture's formats, so
                            ' the same text can pass on one machine and fail on another.
                            Date.Parse(value)
                            vr.Passed = True
                        Case fieldDataTypes.DecimalType
                            vr.ErrorMessage = "Field value must be a valid decimal number."
                            [Decimal].Parse(value)
                            vr.Passed = True
                        Case fieldDataTypes.IntegerType
                            vr.ErrorMessage = "Field value must be a valid whole number."
                            ' Example: "3000000000" is beyond Integer range, so OverflowException
                            ' leaves Passed False with the whole-number message still set.
                            Integer.Parse(value)
                            vr.Passed = True
                        Case fieldDataTypes.NotSpecified
                            vr.Passed = True
                        Case fieldDataTypes.StringType
                            vr.Passed = True
                    End Select
                Catch fx As FormatException
                    vr.Passed = False
                Catch ox As OverflowException
                    vr.Passed = False
                End Try

                ' Rules with a blank PropValue are skipped. The checks do not stop at the first
                ' failure, so a later failing rule overwrites an earlier message. Example: a value
                ' that is below GTValue and also shorter than MinChars ends with the MinChars
                ' message.
                If vr.Passed AndAlso cond.ComparisonField.ValueEditorData.HasValidation Then
                    Try
                        With cond.ComparisonField.ValueEditorData
                            'validation greater than
                            If .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "GTValue").PropValue.Length > 0 Then
                                ' The bound is inclusive, because only a negative comparison
                                ' fails. Example: IntegerType, GTValue "10", value "9" gives -1
                                ' and fails, while "10" gives 0 and passes.
                                If CompareBound(value, .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "GTValue").PropValue, cond.ComparisonField.FieldDataType) < 0 Then
                                    ' Whole-number and decimal bounds are compared as numbers. Other
                                    ' bounds are compared as text under the project's Option
                                    ' Compare setting.
                                    vr.ErrorMessage = String.Format("Field value must be greater than or equal to '{0}'.", .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "GTValue").PropValue)
                                    vr.Passed = False
                                End If
                            End If
                            'validation less than
                            If .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "LTValue").PropValue.Length > 0 Then
                                ' Also inclusive. Example: DecimalType, LTValue "5.5", value
                                ' "5.50" compares equal as decimals, so the check passes.
                                If CompareBound(value, .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "LTValue").PropValue, cond.ComparisonField.FieldDataType) > 0 Then
                                    vr.ErrorMessage = String.Format("Field value must be less than or equal to '{0}'.", .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "LTValue").PropValue)
                                    vr.Passed = False
                                End If
                            End If
                            'min chars
                            If .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "MinChars").PropValue.Length > 0 Then
                                ' Length counts UTF-16 characters. A MinChars spec that is not a
                                ' number makes CType throw, and the outer Catch turns that into
                                ' the specification error message.
                                If value.Length < CType(.PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "MinChars").PropValue, Integer) Then
                                    vr.ErrorMessage = String.Format("Field length must be at least {0} characters long.", .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "MinChars").PropValue)
                                    vr.Passed = False
                                End If
                            End If
                            'max chars
                            If .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue.Length > 0 Then
                                If value.Length > CType(.PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue, Integer) Then
                                    vr.ErrorMessage = String.Format("Field length must be no more than {0} characters long.", .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue)
                                    vr.Passed = False
                                End If
                            End If
                            'regex
                            If vr.Passed AndAlso .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "Regex").PropValue.Length > 0 Then
                                vr.ErrorMessage = "This field requires a valid format. The value provided is not in the correct format."
                                ' The regex runs only when the earlier checks in this block passed,
                                ' and Passed is then set from its result. Setting Passed to True also
                                ' clears ErrorMessage.
                                vr.Passed = System.Text.RegularExpressions.Regex.IsMatch(value, .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "Regex").PropValue)
                            End If
                            'Alter case
                            If .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "Case").PropValue = "Upper" Then
                                vr.NewValue = value.ToUpper
                            End If
                            If .PropElement(Schema.cValueEditorData.PropElementType.ValidationProp, "Case").PropValue = "Lower" Then
                                vr.NewValue = value.ToLower
                            End If
                        End With
                    Catch ex As Exception
                        vr.ErrorMessage = "There was an error processing field validation for this value.  The field's validation specification may be invalid. Error message was " & ex.Message
                        vr.Passed = False
                    End Try
                End If
            End If
            Return vr
        Else
            ' Provider-backed values skip type and rule checks entirely. NewValue stays Nothing.
            Return New ValidationResult With {.Passed = True}
        End If
    End Function

    ''' <summary>
    ''' Returns negative, zero or positive like CompareTo. Numeric fields compare as decimals so
    ''' that text order does not decide. Example: "9" against "10" gives -1 numerically, but "9"
    ''' &gt; "10" as text. Other types, dates included, compare as strings.
    ''' </summary>
    Private Shared Function CompareBound(ByVal value As String, ByVal bound As String, ByVal dataType As fieldDataTypes) As Integer
        If dataType = fieldDataTypes.IntegerType OrElse dataType = fieldDataTypes.DecimalType Then
            ' Both sides are parsed, so a bound that is not a number throws FormatException.
            ' Validate's outer Catch reports that as an invalid specification.
            Return [Decimal].Parse(value).CompareTo([Decimal].Parse(bound))
        End If
        If value < bound Then Return -1
        If value > bound Then Return 1
        Return 0
    End Function


#Region "Collection Classes"
    ''' <summary>
    ''' Untyped list over CollectionBase. Members go through List, which runs CollectionBase's On*
    ''' hooks, except Sort, which works on InnerList directly.
    ''' </summary>
    Public Class GenericCollection
        Inherits System.Collections.CollectionBase

        Public Sub Add(ByVal value As Object)
            List.Add(value)
        End Sub

        Public Sub Clear()
            List.Clear()
        End Sub

        Public Sub Remove(ByVal Value As Object)
            List.Remove(Value)
        End Sub

        Public Function IndexOf(ByVal Value As Object) As Integer
            Return List.IndexOf(Value)
        End Function

        Public Sub Insert(ByVal Index As Integer, ByVal Value As Object)
            List.Insert(Index, Value)
        End Sub

        Public Function Contains(ByVal Value As Object) As Boolean
            Return List.Contains(Value)
        End Function

        ''' <summary>
        ''' Declared as a method with Overloads, alongside the inherited Count property. Contents
        ''' calls MyBase.Count to reach the property itself.
        ''' </summary>
        Public Overloads Function Count() As Integer
            Return List.Count
        End Function

        Default Public Overloads Property Item(ByVal index As Int32) As Object
            Get
                Return List(index)
            End Get
            Set(ByVal value As Object)
                List(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Sorts in place. Passing Nothing makes the ArrayList fall back to each element's
        ''' IComparable implementation.
        ''' </summary>
        Public Sub Sort(ByVal comparer As System.Collections.IComparer)
            InnerList.Sort(comparer)
        End Sub

        ''' <summary>
        ''' Gives a display string per element: ActualTableName for cTable items and ToString for
        ''' anything else. An empty collection returns Nothing rather than an empty array, so
        ''' callers must test for Nothing.
        ''' </summary>
        Public ReadOnly Property Contents() As String()
            Get
                If MyBase.Count > 0 Then

                    Dim a(MyBase.Count - 1) As String

                    For i As Integer = 0 To MyBase.Count - 1
                        If (TypeOf (Me.Item(i)) Is Schema.cTable) Then
                            a(i) = DirectCast(Me.Item(i), Schema.cTable).ActualTableName
                        Else
                            a(i) = Me.Item(i).ToString
                        End If
                    Next

                    Return a
                Else
                    Return Nothing
                End If
            End Get
        End Property

    End Class
#End Region

#Region "Event Args Classes"
    ''' <summary>
    ''' The constructor reads condition.ComparisonField, so condition must not be Nothing.
    ''' FunctionList is created with the instance, which lets handlers add to it directly. Handlers
    ''' may also set HideGlobalFunctions and the caption override.
    ''' </summary>
    Public Class QueryNeedsFunctionListEventArgs
        Inherits EventArgs

        Sub New(ByVal condition As Query.cCondition, ByVal context As CriteriaContext)
            Field = condition.ComparisonField
            Me.Condition = condition
            Me.Context = context
        End Sub
        Public Field As Schema.cField
        Public Condition As Query.cCondition
        Public Context As CriteriaContext
        Public HideGlobalFunctions As Boolean
        Public FunctionList As New Query.cValueFunctionList
        Public FunctionMenuCaptionOverride As String
    End Class

    Public Class QueryConditionValueClickedEventArgs
        Inherits EventArgs

        Public Condition As Query.cCondition

        Sub New(ByVal Condition As Query.cCondition)
            Me.Condition = Condition
        End Sub

    End Class

    ''' <summary>
    ''' Collects errors found in a query definition. ErrorsAreFatal latches True as soon as any
    ''' fatal item is added, and nothing here resets it.
    ''' </summary>
    Public Class QueryInvalidDefinitionEventArgs
        Inherits EventArgs


        Public ErrorsAreFatal As Boolean

        Public Structure ErrorItems
            ''' <summary>
            ''' Wraps a plain description in a new Exception, so ToString can read ErrorInfo.Message
            ''' the same way for both constructors.
            ''' </summary>
            Sub New(ByVal ObjectInError As Common.IEngineObject, ByVal ErrorDescription As String, ByVal ErrorIsFatal As Boolean)
                Me.ObjectInError = ObjectInError
                ErrorInfo = New Exception(ErrorDescription)
                Me.ErrorIsFatal = ErrorIsFatal
            End Sub
            Sub New(ByVal ObjectInError As Common.IEngineObject, ByVal ErrorInfo As Exception, ByVal ErrorIsFatal As Boolean)
                Me.ObjectInError = ObjectInError
                Me.ErrorInfo = ErrorInfo
                Me.ErrorIsFatal = ErrorIsFatal
            End Sub
            Public ObjectInError As Common.IEngineObject
            Public ErrorInfo As Exception
            Public ErrorIsFatal As Boolean
        End Structure
        Public ItemsInError() As ErrorItems

        ''' <summary>
        ''' Derived from the array rather than stored, so it stays 0 until the first Add.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                If ItemsInError Is Nothing Then
                    Return 0
                Else
                    Return ItemsInError.GetUpperBound(0) + 1
                End If
            End Get
        End Property
        ''' <summary>
        ''' Grows the array by exactly one element per call, copying the existing items each time.
        ''' </summary>
        Public Sub Add(ByVal ErrorItem As ErrorItems)
            If ItemsInError Is Nothing Then
                ReDim ItemsInError(0)
            Else
                ReDim Preserve ItemsInError(ItemsInError.GetUpperBound(0) + 1)
            End If
            ItemsInError(ItemsInError.GetUpperBound(0)) = ErrorItem
            ' Only a fatal item changes ErrorsAreFatal. A warning added after a fatal error leaves
            ' it True.
            If ErrorItem.ErrorIsFatal Then ErrorsAreFatal = ErrorItem.ErrorIsFatal

        End Sub
        Public PromptWasCancelled As Boolean
        ''' <summary>
        ''' Writes one CRLF-terminated line per item. The extra space after "Fatal" aligns it with
        ''' "Warning:". Example: a fatal item on an object displayed as "Orders" becomes "Fatal  :
        ''' Orders - " followed by the message. Items without an object omit the name and dash.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            For x As Integer = 0 To Me.Count - 1
                If ItemsInError(x).ErrorIsFatal Then sb.Append("Fatal  : ") Else sb.Append("Warning: ")
                If ItemsInError(x).ObjectInError Is Nothing Then
                    sb.Append(ItemsInError(x).ErrorInfo.Message).Append(vbCrLf)
                Else
                    sb.Append(ItemsInError(x).ObjectInError.DisplayName).Append(" - ").Append(ItemsInError(x).ErrorInfo.Message).Append(vbCrLf)
                End If
            Next x
            Return sb.ToString()
        End Function
    End Class

    Public Class QueryFunctionResultEventArgs
        Inherits EventArgs

        Public FunctionToken As String
        ''' <summary>
        ''' Exposes the same backing array that the default indexer reads and grows.
        ''' </summary>
        Public Property ValuesArray() As String()
            Get
                Return _ValuesList
            End Get
            Set(ByVal Value As String())
                _ValuesList = Value
            End Set
        End Property
        Private _ValuesList() As String

        ''' <summary>
        ''' The getter returns String.Empty for an index past the end or when no array exists. The
        ''' setter grows the array up to Index. Example: setting index 2 on an empty instance
        ''' creates three slots; slots 0 and 1 then return Nothing, not String.Empty, because they
        ''' are inside the bounds.
        ''' </summary>
        Default Public Property Values(ByVal Index As Integer) As String
            Get
                If _ValuesList Is Nothing OrElse Index > UBound(_ValuesList) Then Return String.Empty
                Return _ValuesList(Index)
            End Get
            Set(ByVal Value As String)
                If _ValuesList Is Nothing Then
                    ReDim _ValuesList(Index)
                ElseIf Index > UBound(_ValuesList) Then
                    ReDim Preserve _ValuesList(Index)
                End If
                _ValuesList(Index) = Value
            End Set
        End Property

        Private _SuppressQuotes As Boolean
        Public Property SuppressQuotes() As Boolean
            Get
                Return _SuppressQuotes
            End Get
            Set(ByVal Value As Boolean)
                _SuppressQuotes = Value
            End Set
        End Property
        Private _SuppressEscape As Boolean
        Public Property SuppressEscape() As Boolean
            Get
                Return _SuppressEscape
            End Get
            Set(ByVal Value As Boolean)
                _SuppressEscape = Value
            End Set
        End Property

        Public Property isNull As Boolean

        Public Property failQuery As Boolean

        Public Property failQueryMessage As String
    End Class

    ''' <summary>
    ''' Carries the condition group that needs user input and the schema parameter group. Handled
    ''' and Cancel are handler-set flags that this class only stores.
    ''' </summary>
    Public Class QueryUserInputEventArgs
        Inherits EventArgs

        Public Sub New(ByVal ConditionGroup As Query.cConditionGroup, ByVal SchemaParameters As Query.cConditionGroup)
            _ConditionGroup = ConditionGroup
            _SchemaParameters = SchemaParameters
        End Sub

        Private _ConditionGroup As Query.cConditionGroup
        Public ReadOnly Property ConditionGroup() As Query.cConditionGroup
            Get
                Return _ConditionGroup
            End Get
        End Property
        Private _SchemaParameters As Query.cConditionGroup
        Public ReadOnly Property SchemaParameters() As Query.cConditionGroup
            Get
                Return _SchemaParameters
            End Get
        End Property

        Private _Handled As Boolean
        Public Property Handled() As Boolean
            Get
                Return _Handled
            End Get
            Set(ByVal value As Boolean)
                _Handled = value
            End Set
        End Property

        Private _Cancel As Boolean
        Public Property Cancel() As Boolean
            Get
                Return _Cancel
            End Get
            Set(ByVal value As Boolean)
                _Cancel = value
            End Set
        End Property

    End Class

#End Region

#Region "Exception Classes"
    ''' <summary>
    ''' Message-only exception with no inner-exception constructor.
    ''' </summary>
    Public Class SQLGenerationAbortedException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
#End Region

#Region "Value Editor Events"
    ''' <summary>
    ''' Editor is writable so a handler can replace the editor type. The two-argument constructor
    ''' leaves it Nothing.
    ''' </summary>
    Public Class ValueEditorActivatingEventArgs
        Inherits EventArgs
        Public Sub New(ByVal condition As Query.cCondition, ByVal ListMode As Boolean)

            _condition = condition
            _listMode = ListMode
        End Sub
        Public Sub New(ByVal condition As Query.cCondition, ByVal ListMode As Boolean, ByVal DefaultEditor As Type)
            _condition = condition
            _type = DefaultEditor
            _listMode = ListMode
        End Sub
        Private _type As Type
        Public Property Editor() As Type
            Get
                Return _type
            End Get
            Set(ByVal value As Type)
                _type = value
            End Set
        End Property
        Private _condition As Query.cCondition
        Public ReadOnly Property Condition() As Query.cCondition
            Get
                Return _condition
            End Get
        End Property
        Private _listMode As Boolean
        Public ReadOnly Property ListMode() As Boolean
            Get
                Return _listMode
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Unlike the activating arguments, this holds an editor instance, and handlers can only read
    ''' it.
    ''' </summary>
    Public Class ValueEditorActivatedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal condition As Query.cCondition, ByVal ListMode As Boolean)
            _condition = condition
            _listMode = ListMode
        End Sub
        Public Sub New(ByVal condition As Query.cCondition, ByVal ListMode As Boolean, ByVal Editor As ICustomEditor)
            _condition = condition
            _type = Editor
            _listMode = ListMode
        End Sub
        Private _type As ICustomEditor
        Public ReadOnly Property Editor() As ICustomEditor
            Get
                Return _type
            End Get
        End Property
        Private _condition As Query.cCondition
        Public ReadOnly Property Condition() As Query.cCondition
            Get
                Return _condition
            End Get
        End Property
        Private _listMode As Boolean
        Public ReadOnly Property ListMode() As Boolean
            Get
                Return _listMode
            End Get
        End Property

    End Class


    Public Class QueryNeedsCustomEditorEventArgs
        Inherits EventArgs
        Public Sub New(ByVal condition As Query.cCondition, ByVal CustomControlName As String, ByVal ListMode As Boolean)

            _condition = condition
            _listMode = ListMode
            _customControlName = CustomControlName
        End Sub
        ''' <summary>
        ''' Chains to the three-argument constructor and then records the default editor type.
        ''' Handlers may overwrite that type through Editor.
        ''' </summary>
        Public Sub New(ByVal condition As Query.cCondition, ByVal CustomControlName As String, ByVal ListMode As Boolean, ByVal DefaultEditor As Type)
            Me.New(condition, CustomControlName, ListMode)
            _type = DefaultEditor
        End Sub
        Private _customControlName As String
        Public ReadOnly Property CustomControlName() As String
            Get
                Return _customControlName
            End Get
        End Property
        Private _type As Type
        Public Property Editor() As Type
            Get
                Return _type
            End Get
            Set(ByVal value As Type)
                _type = value
            End Set
        End Property
        Private _condition As Query.cCondition
        Public ReadOnly Property Condition() As Query.cCondition
            Get
                Return _condition
            End Get
        End Property
        Private _listMode As Boolean
        Public ReadOnly Property ListMode() As Boolean
            Get
                Return _listMode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Event arguments sent when the ValueOptionEditor needs to populate a list of options.
    ''' </summary>
    Public Class QueryNeedsOptionListEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Value data from the cValueEditorData object that needs the populated list of options.
        ''' </summary>
        Public ValueData As Schema.cValueData
        Public Condition As Query.cCondition

        ''' <summary>
        ''' The populated list of options that is expected by the value options editor to populate 
        ''' the pick list.
        ''' </summary>
        Public OptionsList As DataView
    End Class
#End Region

    ''' <summary>
    ''' ConditionPart is writable, so a handler can swap in a different part before the condition is
    ''' generated.
    ''' </summary>
    Public Class QueryBeforeGenerateConditionEventArgs
        Inherits EventArgs
        Sub New(ByVal cnd As ConditionPart)
            _cnd = cnd
        End Sub

        Private _cnd As ConditionPart
        Public Property ConditionPart() As ConditionPart
            Get
                Return _cnd
            End Get
            Set(ByVal value As ConditionPart)
                _cnd = value
            End Set
        End Property

        Private _SuppressQuotes As Boolean
        Public Property SuppressQuotes() As Boolean
            Get
                Return _SuppressQuotes
            End Get
            Set(ByVal Value As Boolean)
                _SuppressQuotes = Value
            End Set
        End Property
    End Class

    Public Class ConditionPart
        Sub New(ByVal cnd As Query.cCondition)
            _condition = cnd
            Dim valList As New List(Of ConditionValue)
            If Not cnd.ConditionValues Is Nothing Then
                For Each vl As String In cnd.ConditionValues
                    ' Count is read before Add, so the first value gets "@" & 1, and the integer
                    ' is concatenated as text.
                    valList.Add(New ConditionValue(vl, "@" & (valList.Count + 1)))
                Next
            End If
            _values = valList.ToArray
        End Sub
        Private _condition As Query.cCondition
        Public Property Condition() As Query.cCondition
            Get
                Return _condition
            End Get
            Set(ByVal value As Query.cCondition)
                _condition = value
            End Set
        End Property

        Private _values As ConditionValue()
        ''' <summary>
        ''' Returns the live array, so callers see later SetValue changes to existing elements.
        ''' After SetValue grows the array, callers holding the old one no longer see it.
        ''' </summary>
        Public ReadOnly Property Values As ConditionValue()
            Get
                Return _values
            End Get
        End Property

        Public Sub SetValue(ByVal index As Integer, ByVal value As String, ByVal tokenPattern As String)
            If String.IsNullOrEmpty(tokenPattern) Then
                tokenPattern = "@" & (index + 1)
            End If
            ' Grows by index - (Length - 1) slots. Example: with Length 2 and index 4 it adds 3
            ' slots, reaching Length 5. Slot 4 is then filled and slots 2 and 3 stay Nothing.
            If _values.Length - 1 < index Then
                Dim c As New List(Of ConditionValue)(_values)
                For i As Integer = 1 To index - (_values.Length - 1)
                    c.Add(Nothing)
                Next
                c(index) = New ConditionValue(value, tokenPattern)
                _values = c.ToArray
            ElseIf _values(index) Is Nothing Then
                _values(index) = New ConditionValue(value, tokenPattern)
            Else
                ' Updates the existing object in place, so any code already holding this
                ' ConditionValue sees the new value and token.
                Me.Values(index).Value = value
                Me.Values(index).TokenPattern = tokenPattern
            End If

        End Sub

    End Class

    Public Class ConditionValue
        Sub New(ByVal val As String, ByVal tokenPattern As String)
            _value = val
            _tokenPattern = tokenPattern
        End Sub

        Private _value As String
        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal v As String)
                _value = v
            End Set
        End Property
        Private _tokenPattern As String
        Public Property TokenPattern() As String
            Get
                Return _tokenPattern
            End Get
            Set(ByVal value As String)
                _tokenPattern = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Keeps the full error list alongside the message and inner exception, so a catcher can
    ''' inspect each item through QueryErrors.
    ''' </summary>
    Public Class InvalidQueryDefinitionException
        Inherits Exception

        Public Sub New(ByVal [Message] As String, ByVal InnerException As Exception, ByVal QueryErrors As QueryInvalidDefinitionEventArgs)
            MyBase.New([Message], InnerException)
            _queryErrors = QueryErrors
        End Sub
        Private _queryErrors As QueryInvalidDefinitionEventArgs
        Public ReadOnly Property QueryErrors As QueryInvalidDefinitionEventArgs
            Get
                Return _queryErrors
            End Get
        End Property

    End Class

#Region "Extended Properties"
    ''' <summary>
    ''' Uses the caller's Hashtable as its store rather than a copy. Keys are written with the
    ''' "cust-" prefix, and changes mark the schema as needing saving.
    ''' </summary>
    Public Class SchemaExtendedProperties
        Inherits SQLDExtendedPropertiesBase
        Public Sub New(ByVal extProps As Hashtable, ByVal schema As Schema.cSchema)
            MyBase.New(extProps, schema)
        End Sub
    End Class

    ''' <summary>
    ''' Loads Properties/Prop children of rootnode, skipping any Prop that lacks a name or a value
    ''' attribute. Each entry goes through Add with replace False, so a repeated name throws from
    ''' Hashtable.Add. Each load also sets the query's NeedsSaving.
    ''' </summary>
    Public Class QueryExtendedProperties
        Inherits SQLDExtendedPropertiesBase
        Public Sub New(ByVal query As Query.cQuery, ByVal rootnode As System.Xml.XmlNode)
            MyBase.New(query)
            If rootnode IsNot Nothing Then
                Dim props As XmlNodeList
                Dim prop As XmlNode
                Dim name, value As XmlAttribute
                props = rootnode.SelectNodes("Properties/Prop")
                For Each prop In props
                    name = prop.Attributes("name")
                    value = prop.Attributes("value")
                    If name IsNot Nothing AndAlso value IsNot Nothing Then Add(name.Value, value.Value)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes the same Properties/Prop layout that the constructor reads. Query-backed keys
        ''' carry no prefix, so names round-trip unchanged.
        ''' </summary>
        Public Sub ToXML(ByVal xmlW As XmlWriter)
            GetXML(xmlW)
        End Sub

    End Class

    ''' <summary>
    ''' Owned by exactly one schema or one query, chosen by the constructor. Every change goes to
    ''' the hashtable under prefix &amp; key and then sets that owner's NeedsSaving.
    ''' </summary>
    Public Class SQLDExtendedPropertiesBase

        Private _ht As Hashtable
        Private _schema As Schema.cSchema
        Private _query As Query.cQuery
        Private ReadOnly SchemaPrefix As String = "cust-"
        ''' <summary>
        ''' Set only by the schema constructor. For queries it stays Nothing, and Nothing &amp; key
        ''' yields the key unchanged.
        ''' </summary>
        Private prefix As String

        Public Sub New(ByVal extProps As Hashtable, ByVal schema As Schema.cSchema)
            _ht = extProps
            _schema = schema
            prefix = Me.SchemaPrefix
        End Sub

        Public Sub New(ByVal query As Query.cQuery)
            _ht = New Hashtable
            _query = query
        End Sub

        ''' <summary>
        ''' The getter returns Nothing for a missing key. The setter writes, and marks the owner for
        ''' saving, only when the key is new or the value differs. Example: assigning the same text
        ''' twice marks the owner only on the first assignment.
        ''' </summary>
        Default Public Property Item(ByVal key As String) As String
            Get
                CheckKey(key)
                If _ht(prefix & key) Is Nothing Then
                    Return Nothing
                Else
                    Return _ht(prefix & key).ToString
                End If
            End Get
            Set(ByVal value As String)
                CheckKey(key)
                If Not _ht.ContainsKey(prefix & key) OrElse value <> CStr(_ht(prefix & key)) Then
                    _ht(prefix & key) = value

                    If Not _schema Is Nothing Then
                        _schema.NeedsSaving = True
                    ElseIf Not _query Is Nothing Then
                        _query.NeedsSaving = True
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hashtable.Add throws when the prefixed key already exists. Use the replace overload or
        ''' the indexer to overwrite.
        ''' </summary>
        Public Overloads Sub Add(ByVal key As String, ByVal value As String)
            Add(key, value, False)
        End Sub
        Public Overloads Sub Add(ByVal key As String, ByVal value As String, ByVal replace As Boolean)
            CheckKey(key)
            ' With replace True, an existing entry is removed first. That removal marks the owner
            ' for saving before the add marks it again.
            If replace AndAlso Contains(key) Then Remove(key)
            _ht.Add(prefix & key, value)
            If Not _schema Is Nothing Then
                _schema.NeedsSaving = True
            ElseIf Not _query Is Nothing Then
                _query.NeedsSaving = True
            End If
        End Sub
        Public Sub Remove(ByVal key As String)
            CheckKey(key)
            If Contains(key) Then
                _ht.Remove(prefix & key)
                If Not _schema Is Nothing Then
                    _schema.NeedsSaving = True
                ElseIf Not _query Is Nothing Then
                    _query.NeedsSaving = True
                End If
            End If
        End Sub
        Public Function Contains(ByVal key As String) As Boolean
            CheckKey(key)
            Return _ht.Contains(prefix & key)
        End Function

        ''' <summary>
        ''' Every public entry point calls this before building the prefixed key, so Nothing or
        ''' empty keys never reach the hashtable.
        ''' </summary>
        Protected Sub CheckKey(ByVal key As String)
            If key Is Nothing OrElse key.Length = 0 Then Throw New System.ArgumentException("Key cannot be null or 0 length string", "key")
        End Sub

        ''' <summary>
        ''' Produces tab-indented XML, one tab per level. The Return expression is evaluated before
        ''' Finally runs, so emptying the StringBuilder there does not affect the returned string.
        ''' </summary>
        Protected Function GetXML() As String
            Dim sb As StringBuilder = Nothing
            Dim xmlW As XmlTextWriter = Nothing

            Try
                sb = New StringBuilder
                xmlW = New XmlTextWriter(New StringWriter(sb))
                xmlW.Formatting = System.Xml.Formatting.Indented
                xmlW.Indentation = 1
                xmlW.IndentChar = Chr(9)

                GetXML(xmlW)

                xmlW.Flush()

                Return sb.ToString
            Finally
                If xmlW IsNot Nothing Then
                    xmlW.Close()
                    xmlW = Nothing
                End If
                If sb IsNot Nothing Then
                    sb.Length = 0
                    sb = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Entries come out in Hashtable enumeration order, not insertion order. Stored keys are
        ''' written as they are, so schema-backed names include the "cust-" prefix.
        ''' </summary>
        Protected Sub GetXML(ByVal xmlw As XmlWriter)
            xmlw.WriteStartElement("Properties")
            For Each de As DictionaryEntry In _ht
                xmlw.WriteStartElement("Prop")
                xmlw.WriteAttributeString("name", CStr(de.Key))
                xmlw.WriteAttributeString("value", CStr(de.Value))
                xmlw.WriteEndElement()
            Next
            xmlw.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Drops all references. Any later member call reaches _ht as Nothing and throws
        ''' NullReferenceException.
        ''' </summary>
        Friend Sub Close()
            _ht = Nothing
            _schema = Nothing
            _query = Nothing
        End Sub
    End Class
#End Region

    ''' <summary>
    '''  Flags comprising criteria that the schema engine will use when
    '''  determining whether child element belongs in the collection of
    '''  child elements for a chart of the parent element.
    ''' </summary>
    <Flags()> _
    Public Enum SelectElementContexts
        ''' <summary>
        ''' Bit flags meant to be combined and tested with IsEnumFlagSet.
        ''' </summary>
        None = 0
        ''' <summary>
        '''  Indicates that a schema element, such as a field or table, 
        '''  should display as a child to the requesting parent element,
        '''  if all other criteria is satisfied.
        ''' </summary>
        SelectForCriteria = 1
        ''' <summary>
        '''  Indicates that a schema element, such as a field or table, 
        '''  should display as a child to the requesting parent element,
        '''  if all other criteria is satisfied.
        ''' </summary>
        SelectForReturnfields = 2
        ''' <summary>
        '''  Indicates that a schema element, such as a field or table, 
        '''  should display as a child to the requesting parent element,
        '''  if all other criteria is satisfied.
        ''' </summary>
        SelectForCriteriaOrReturn = CriteriaContext.Load Or CriteriaContext.Value
        ''' <summary>
        '''  Indicates that a schema element, such as a field or table, 
        '''  should display as a child to the requesting parent element,
        '''  if all other criteria is satisfied.
        ''' </summary>

        SelectOther = 4
        ''' <summary>
        ''' Evaluates to 1 Or 2 Or 4 = 7. SelectForCriteriaOrReturn above evaluates to
        ''' CriteriaContext 1 Or 3 = 3, which carries the same bits as SelectForCriteria Or
        ''' SelectForReturnfields.
        ''' </summary>
        SelectAllElements = SelectForCriteria _
                            Or SelectForReturnfields _
                            Or SelectOther
    End Enum

    Public Enum ValueEditorTypes
        AutoSelect
        PlainText
        DateEdit
        TimeEdit
        DateTimeEdit
        ComboEdit
        CustomEdit
    End Enum

    ''' <summary>
    ''' Plain values rather than flags. 1 Or 3 = 3 equals Value, so combining these members does not
    ''' keep them apart.
    ''' </summary>
    Public Enum CriteriaContext
        Load = 1
        [Operator] = 2
        Value = 3
    End Enum
    Public Enum PanelModes
        Criteria
        ReturnSet
    End Enum
    Public Enum tableTypes
        Table
        Query
        SQLDesignerQuery
    End Enum
    Public Enum AutoBoolean
        Auto
        [True]
        [False]
    End Enum
    Public Enum ConditionsModes
        WhereClause = 0
        HavingClause = 1
        ''' <summary>
        ''' The values are explicit. The Engine creates only WhereClause and Parameters groups.
        ''' </summary>
        Combo = 2
        Parameters = 3
        Join = 4
    End Enum
    Public Enum ConjunctionTypes
        ANDConjunction
        ORConjunction
        NotANDConjunction
        NotORConjunction
    End Enum
    ''' <summary>
    ''' Determines the how the conjunction logic is applied to a group of conditions.
    ''' Conditions are joined together AND or OR or NotAND or NotOR.  This determines
    ''' how those individual condition expressions are joined together to form a group.
    ''' </summary>
    Public Enum GroupConjunctionTypes
        ''' <summary>
        ''' The individual condition expressions within the group should be combined using an AND conjunction. 
        ''' </summary>
        AllConjunction
        AnyConjunction
        NotAllConjunction
        NotAnyConjunction
    End Enum
    ''' <summary>
    ''' Starts at 1, so a ColorIndex variable left at its default of 0 matches no member.
    ''' </summary>
    Public Enum ColorIndex
        One = 1
        Two = 2
        Three = 3
    End Enum
    ''' <summary>
    '''   Specifies the type of resultset field grouping
    ''' </summary>
    Public Enum ResultGroupingTypes
        AllRows
        Distinct
        GroupBy
    End Enum
    Public Enum AliasDefaultPreferences
        DisplayName
        NoAlias
    End Enum
    Public Enum joinOperatorTypes
        [Equal]
        NotEqual
        LessThan
        LessThanOrEqual
        GreaterThan
        GreaterThanOrEqual
    End Enum

    Public Enum joinType
        Inner
        LeftOuter
        RightOuter
        FullOuter
    End Enum

    Public Enum fieldTypes
        ValueField
        ExpressionField
        Parameter
    End Enum

    Public Enum SchemaElementTypes
        TableElement
        FieldElement
        FunctionElement
        GroupElement
        MenuCaption
        Variables
    End Enum
    Public Enum SchemaPresentationModes
        FlatListElements
        CascadingElements
        GroupedElements
    End Enum

    Public Enum fieldDataTypes
        NotSpecified
        StringType
        IntegerType
        DecimalType
        BooleanType
        DateType
    End Enum
    ''' <summary>
    ''' Specifies the Top Limit when returns subset of rows
    ''' </summary>
    Public Enum TopLimitSpecificationTypes
        SQLServerSpec
        MSAccessSpec
        PostgreSQLSpec
        MySQLSpec
        OracleSpec
    End Enum


    ''' <summary>
    ''' CustomDatabase is 0 and is the default for an unset variable. PresetAutoDetect sits apart at
    ''' -1.
    ''' </summary>
    Public Enum DatabaseEngineTypes
        CustomDatabase
        SQLServerDatabase
        MSAccessDatabase
        MySQLDatabase
        PostgreSQLDatabase
        Oracle9PlusDatabase
        PresetAutoDetect = -1
    End Enum

    Public Enum DatabaseEscapeCharTypes
        SQL92EscapeCharDeclared
        EscapeCharNotDeclared
        EscapeDelimiters
    End Enum

    ''' <summary>
    ''' Each function has its own bit. Example: fnSum Or fnAvg = 6, and IsEnumFlagSet(6, fnAvg) is
    ''' True.
    ''' </summary>
    <Flags()> _
    Public Enum AggregateFunctions
        None = 0
        fnCount = 1
        fnSum = 2
        fnAvg = 4
        fnMax = 8
        fnMin = 16
        fnCountDistinct = 32
        Custom = 64
    End Enum

    <Flags()> _
    Public Enum SQLParts
        ''' <summary>
        ''' The clause members combine the part bits, giving AllParts = 63. Example:
        ''' IsEnumFlagSet(AllParts, GroupingClause) gives 63 And 24 = 24, so True.
        ''' </summary>
        SelectPart = 1
        FromPart = 2
        WherePart = 4
        GroupByPart = 8
        HavingPart = 16
        OrderByPart = 32
        SelectClause = SelectPart Or FromPart
        ConditionClause = WherePart
        GroupingClause = GroupByPart Or HavingPart
        OrderClause = OrderByPart
        AllParts = SelectClause Or ConditionClause Or GroupingClause Or OrderClause
    End Enum

    Public Enum sortDirections
        None
        Ascending
        Descending
    End Enum

    Public Enum ValueSourceTypes
        QueryEditor
        UserPrompt
        FunctionResult
        FieldValue
    End Enum

    Public Enum ValueDataTypes
        UserSupplied
        StaticOptionList
        QueryResultList
        DataTableList
    End Enum

    Public Enum OperationType
        None
        Load
        Save
    End Enum
    Public Enum InfoLocation
        None
        ByFile
        ByString
    End Enum
    ''' <summary>
    ''' Being a structure, it is copied on assignment and when passed by value. A handler's changes
    ''' reach the raiser only through a ByRef parameter or a returned copy. The same holds for the
    ''' three structures that follow.
    ''' </summary>
    Public Structure GlobalSettingsEventArgs
        Public Operation As OperationType
        Public SettingsSource As InfoLocation
        Public SettingsInfo As String
    End Structure

    Public Structure QuerySchemaEventInfo
        Public SchemaGUIDRequested As String
        Public Schema As Dalteno.SQLDesigner.Engine.Schema.cSchema
        Public SchemaXML As String
        Public SchemaFileName As String
        Public SchemaFilePath As String
        ''' <summary>
        ''' Lets a handler stop the schema request. Whether the raiser honours it depends on how the
        ''' structure is passed back, as above.
        ''' </summary>
        Public Cancel As Boolean
    End Structure

    Public Structure SchemaQueryExecutionEventInfo
        Public SQLToExecute As String
        Public SchemaGUID As String
        Public TableResult As DataTable
        Public Cancel As Boolean
    End Structure

    Public Structure SchemaQueryObjectNeededEventInfo
        Public QueryGUIDRequested As String
        Public NestedQuery As Query.cQuery
        Public Cancel As Boolean
    End Structure


    Public Enum EndEditModes
        OnLostFocus
        OnValidating
    End Enum

    Public Interface IRelationObject
        Property JoinType As joinType

        Sub Close()
        Sub CloseUI()

    End Interface

    Public Interface ISelectObject
        Property FieldName As String
        ReadOnly Property SortDirection As sortDirections
        ReadOnly Property SortOrder As Integer
        ReadOnly Property ReturnSetOrder As Integer
        Sub RefreshSort()
    End Interface

    Public Interface ISelectGroup
        WriteOnly Property GroupBehavior As ResultGroupingTypes
        Property TopN As String
    End Interface
    Public Interface IConditionObject
        Property FieldName As String
        Property ComparisonTypeName As String
        Sub PlaceConditionValues()
        Sub RefreshValueLinkLabel(ByVal index As Integer)
        Sub RefreshValueLinkLabels()
    End Interface

    Public Interface IConditionGroup
        WriteOnly Property GroupBehavior As GroupConjunctionTypes
    End Interface

    ''' <summary>
    ''' ErrorItems stores objects of this type, and QueryInvalidDefinitionEventArgs.ToString prints
    ''' their DisplayName.
    ''' </summary>
    Public Interface IEngineObject
        ReadOnly Property UIObject() As IUIObject
        ReadOnly Property DisplayName() As String
    End Interface

    Public Interface IEngineGroup
        Inherits IEngineObject
        Function ChildHeight() As Integer
        ReadOnly Property ParentUI() As IUIGroup
    End Interface

    Public Interface IUIObject
        Property Height As Integer
        Property BackColorIndex As ColorIndex
        Sub Close()
        Property ShowAsInvalid As Boolean
    End Interface

    Public Interface IUIGroup
        Property Indent As Boolean
        Sub DoResize()
        Sub Add(ByVal item As Common.IUIObject)
    End Interface

    ''' <summary>
    ''' Implemented by the criteria or return-set UI. The second AddToGroup overload leaves out the
    ''' position that the first takes through InsertBefore.
    ''' </summary>
    Public Interface ISQLGUI
        Function CreateGroup(ByVal group As IEngineGroup) As IUIGroup
        Function CreateRow(ByVal EngObj As IEngineObject) As IUIObject
        Sub AddToGroup(ByVal engineObject As IEngineObject, ByVal group As IEngineGroup, ByVal InsertBefore As IEngineObject)
        Sub AddToGroup(ByVal engineObject As IEngineObject, ByVal group As IEngineGroup)
        Sub DisableUI(ByVal message As String)
        Property Query() As Query.cQuery
        Property PanelMode() As PanelModes
        Sub Clear()
        Property Redraw() As Boolean
    End Interface

    Public Interface ISQLDesignerGUI
        Function CreateTable(ByVal Table As Schema.cTable) As ITableObject
        Function CreateRelation(ByVal Relation As Schema.cRelation) As IRelationObject

        Property Schema As Schema.cSchema
        Sub RemoveTable(ByVal Table As Schema.cTable)
        Sub CloseUI()
    End Interface

    Public Interface ITableObject
        Sub AddField(ByVal fld As Schema.cField)
        Sub RemoveField(ByVal fld As Schema.cField)
        Sub RefreshNames()
        Sub Close()
        WriteOnly Property TableName() As String
        Sub CloseUI()
    End Interface

    ''' <summary>
    ''' Editors report completion through EditFinished and report problems through ValidationError.
    ''' EndEdit returns a Boolean result.
    ''' </summary>
    Public Interface ICustomEditor
        Property Condition() As Query.cCondition
        Property ConditionIndex As Integer
        Property EndEditMode() As EndEditModes
        Function EndEdit() As Boolean
        Sub CancelEdit()
        Event EditFinished(ByVal sender As ICustomEditor)
        Event ValidationError(ByVal sender As Common.ICustomEditor, ByVal Message As String)

    End Interface

    Public Interface ICustomEditorHasDataSource
        Property DataSource As Object
        Property DisplayMember As String
        Property ValueMember As String
    End Interface

    ''' <summary>
    ''' A condition that has one of these as its ValueProvider bypasses all checks in Validate.
    ''' </summary>
    Public Interface ISQLValueProvider
        ReadOnly Property ProviderID() As System.Guid
        Function GetValue(ByVal [field] As Schema.cField, ByVal value As String) As String
        Function AppliesToDataTypes() As fieldDataTypes()
        Function GetDisplayText(ByVal value As String) As String
        Property EditorType() As Type
        ReadOnly Property SupportsListMode() As Boolean
        ReadOnly Property DisplayName() As String
    End Interface

    Public Interface IConditionEngine
        Sub ToXML(ByVal xmlwriter As XmlWriter)
        Property Parent As Query.cConditionGroup
    End Interface

    ''' <summary>
    ''' Three strings carried together. ToString returns only Description, so list controls that
    ''' call ToString show that text.
    ''' </summary>
    Public Structure StringTriplet

        Sub New(ByVal Description As String, ByVal Value As String, ByVal ID As String)
            Me.Description = Description
            Me.Value = Value
            Me.ID = ID
        End Sub

        Overrides Function ToString() As String
            Return Description
        End Function
        Dim Description As String
        Dim Value As String
        Dim ID As String  '#For extensibility: extras can be used, to make the information carried more general-purpose

    End Structure
End Class
