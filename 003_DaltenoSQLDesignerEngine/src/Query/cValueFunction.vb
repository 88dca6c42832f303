Imports System.Text
Imports System.Xml

Namespace Query

    ''' <summary>
    ''' A criteria value function: its token, display name, comparison types with parallel display
    ''' names, value scripts, and the data types it applies to. It can be built from and saved to
    ''' XML.
    ''' </summary>
    Public Class cValueFunction

        Private _TokenName As String
        Private _DisplayName As String
        Private _ImplementsComparisonTypes() As String
        Private _comparisonTypesDisplayNames() As String
        Private _ValueScript() As String
        Private _AppliesTo() As Boolean
        Private _SQLDesignerScript As Boolean
        Private _ShowComparisonInMenu As Boolean

        Private _valueProvider As Common.ISQLValueProvider

        'Please note; There is code in the framework that uses the parameterless constructor
        'before setting properties.  That is important in implementing the AppliesTo property
        Public Sub New()
        End Sub

        Public Sub New(ByVal TokenName As String, ByVal DisplayName As String, ByVal ImplementsComparisonTypes() As String, ByVal ComparisonTypesDisplayNames() As String)
            ' Omitting ShowComparisonInMenu means True.
            Me.New(TokenName, DisplayName, ImplementsComparisonTypes, ComparisonTypesDisplayNames, True)
        End Sub

        Public Sub New(ByVal TokenName As String, ByVal DisplayName As String, ByVal ImplementsComparisonTypes() As String, ByVal ComparisonTypesDisplayNames() As String, ByVal ShowComparisonInMenu As Boolean)
            _TokenName = TokenName
            _DisplayName = DisplayName
            _ImplementsComparisonTypes = ImplementsComparisonTypes
            _comparisonTypesDisplayNames = ComparisonTypesDisplayNames
            ' AppliesTo is indexed by the fieldDataTypes value as an integer, so there is one slot
            ' per enum value; starting every slot True makes the function apply to every data
            ' type.
            ReDim _AppliesTo(UBound([Enum].GetValues(GetType(Common.fieldDataTypes))))
            Dim i As Integer
            For i = 0 To UBound([Enum].GetValues(GetType(Common.fieldDataTypes)))
                _AppliesTo(i) = True
            Next i
            _ShowComparisonInMenu = ShowComparisonInMenu
        End Sub

        ''' <summary>
        ''' A provider-backed function starts with no comparison types and is not shown as a
        ''' comparison in menus.
        ''' </summary>
        Public Sub New(ByVal TokenName As String, ByVal DisplayName As String, ByVal valueProvider As Common.ISQLValueProvider)
            _TokenName = TokenName
            _DisplayName = DisplayName
            _ImplementsComparisonTypes = New String() {}
            _comparisonTypesDisplayNames = New String() {}
            ReDim _AppliesTo(UBound([Enum].GetValues(GetType(Common.fieldDataTypes))))
            Dim i As Integer
            For i = 0 To UBound([Enum].GetValues(GetType(Common.fieldDataTypes)))
                _AppliesTo(i) = True
            Next i
            _ShowComparisonInMenu = False
            _valueProvider = valueProvider
        End Sub

        Public Sub New(ByVal XMLN As XmlNode)
            ' The array is sized before LoadXML because the appliestoarray branch writes into it
            ' by index.
            ReDim _AppliesTo(UBound([Enum].GetValues(GetType(Common.fieldDataTypes))))
            LoadXML(XMLN)
        End Sub

        Public Sub New(ByVal XMLString As String)
            ReDim _AppliesTo(UBound([Enum].GetValues(GetType(Common.fieldDataTypes))))
            Dim XMLDoc As New XmlDocument()
            XMLDoc.LoadXml(XMLString)
            ' XmlDocument.ChildNodes also counts an XML declaration or top-level comment, so such
            ' input throws here. ToXML() writes no declaration, so its output passes.
            If XMLDoc.ChildNodes.Count = 1 Then
                LoadXML(XMLDoc.ChildNodes(0))
            Else
                Throw New ArgumentException("XML is not correct for creation of a single cValueFunction Object.")
            End If
        End Sub

        Private Sub LoadXML(ByVal XMLN As XmlNode)
            Dim j, k, l As Integer

            For Each o As XmlNode In XMLN.ChildNodes
                ' Element names match case-insensitively and unknown elements are ignored.
                ' ShowComparisonInMenu and ValueProvider are never read here, so they keep their
                ' defaults after loading.
                Select Case LCase(o.LocalName)
                    Case "tokenname"
                        _TokenName = o.InnerText
                    Case "displayname"
                        _DisplayName = o.InnerText
                    Case "implementscomparisontypes"
                        ' With no children this becomes an empty array, not Nothing.
                        ReDim Preserve _ImplementsComparisonTypes(o.ChildNodes.Count - 1)
                        For j = 0 To o.ChildNodes.Count - 1
                            _ImplementsComparisonTypes(j) = o.ChildNodes(j).InnerText
                        Next j
                    Case "comparisontypesdisplaynames"
                        ReDim Preserve _comparisonTypesDisplayNames(o.ChildNodes.Count - 1)
                        For k = 0 To o.ChildNodes.Count - 1
                            _comparisonTypesDisplayNames(k) = o.ChildNodes(k).InnerText
                        Next k
                    Case "sqldesignerscript"
                        ' CType accepts "True"/"False" as written by ToXML; other text throws
                        ' InvalidCastException.
                        _SQLDesignerScript = CType(o.InnerText, Boolean)
                    Case "valuescriptary"
                        For l = 0 To o.ChildNodes.Count - 1
                            If o.ChildNodes(l).InnerText.Length > 0 Then
                                ' Empty scripts create no slot. For "a", "", "c" the array has
                                ' three slots and slot 1 is Nothing; trailing empty scripts leave
                                ' the array shorter.
                                Me(l) = o.ChildNodes(l).InnerText
                            End If
                        Next l
                    Case "appliestoarray" 'This naming follows through with the data's naming convention.
                        Dim m As Integer
                        For m = 0 To o.ChildNodes.Count - 1
                            ' The array was sized to the enum count before loading, so more
                            ' AppliesTo children than enum values throws IndexOutOfRangeException.
                            ' With fewer children, the remaining slots stay False.
                            AppliesToArray(m) = CType(o.ChildNodes(m).InnerText, Boolean)
                        Next m
                End Select
            Next o
        End Sub

        ''' <summary>
        ''' A string containing the token/identifier for this function
        ''' </summary>
        ''' <remarks></remarks>
        Public Property TokenName() As String
            Get
                Return _TokenName
            End Get
            Set(ByVal Value As String)
                _TokenName = Value
            End Set
        End Property

        ''' <summary>
        ''' a <see cref="Common.ISQLValueProvider">ISQLValueProvider</see> that provides the actual SQL string or function
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ValueProvider() As Common.ISQLValueProvider
            Get
                Return _valueProvider
            End Get
            Set(ByVal value As Common.ISQLValueProvider)
                _valueProvider = value
            End Set
        End Property

        ''' <summary>
        ''' A string containing the text that will be shown in the user interface.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DisplayName() As String
            Get
                Return _DisplayName
            End Get
            Set(ByVal Value As String)
                _DisplayName = Value
            End Set
        End Property

        ''' <summary>
        ''' A string Array containing the SQL script(s) or values to be used to define the value
        ''' </summary>
        ''' <remarks></remarks>
        Default Public Property ValueScript(ByVal Index As Integer) As String
            Get
                ' Index beyond the array returns String.Empty, but a negative Index throws.
                If Not _ValueScript Is Nothing AndAlso _
                   Index <= UBound(_ValueScript) Then
                    Return _ValueScript(Index)
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                If Not _ValueScript Is Nothing Then
                    If Index <= UBound(_ValueScript) Then
                        _ValueScript(Index) = Value
                    Else
                        ReDim Preserve _ValueScript(Index)
                    End If
                Else
                    ReDim _ValueScript(Index)
                End If
                _ValueScript(Index) = Value
            End Set
        End Property

        Public ReadOnly Property ValueScriptCount() As Integer
            Get
                If Not _ValueScript Is Nothing Then
                    Dim idx As Integer
                    For idx = 0 To _ValueScript.GetUpperBound(0)
                        If Not _ValueScript(idx) Is Nothing AndAlso _ValueScript(idx).Length > 0 Then
                            ' This gives the position of the last non-empty script plus one, not
                            ' the number of non-empty scripts. For "a", "", "c", "" it is 3. All
                            ' empty gives 0, the function's default return value.
                            ValueScriptCount = idx + 1
                        End If
                    Next idx
                Else
                    Return 0
                End If
            End Get
        End Property

        Public Property ValueScriptAry() As String()
            Get
                ' The field itself is returned, so changes to its elements change this object.
                Return _ValueScript
            End Get
            Set(ByVal Value As String())
                _ValueScript = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return _DisplayName
        End Function

        ''' <summary>
        ''' A string Array containing all the Comparison Types (see <see cref="cComparisonType.Type">cCriteria.Type</see>) with which the 
        ''' Value Function can be used (e.g. Year may be used with Eq, NotEq, InList, NotInList, >, <, =>, <=...).
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ImplementsComparisonTypes() As String()
            Get
                Return _ImplementsComparisonTypes
            End Get
            Set(ByVal Value As String())
                _ImplementsComparisonTypes = Value
            End Set
        End Property

        Public Sub MergeComparisonTypes(ByVal newTypeNames() As String, ByVal newTypeDisplayNames() As String)
            Dim i As Integer
            Dim j As Boolean
            ' New ArrayList throws ArgumentNullException if either array is Nothing.
            Dim bAlist As New System.Collections.ArrayList(_ImplementsComparisonTypes)
            Dim dispAlist As New System.Collections.ArrayList(_comparisonTypesDisplayNames)
            For i = 0 To (newTypeNames.Length - 1)
                ' Contains is case-sensitive. A name repeated within newTypeNames is added once,
                ' because the first copy is already in bAlist.
                If Not bAlist.Contains(newTypeNames(i)) Then
                    bAlist.Add(newTypeNames(i))
                    ' newTypeDisplayNames must be at least as long as newTypeNames. The two arrays
                    ' stay parallel only if they were the same length before the merge.
                    dispAlist.Add(newTypeDisplayNames(i))
                    j = True
                End If
            Next
            ' The arrays are replaced only when something was added, so callers holding the old
            ' arrays keep seeing them otherwise.
            If j Then
                _ImplementsComparisonTypes = CType(bAlist.ToArray(GetType(String)), String())
                _comparisonTypesDisplayNames = CType(dispAlist.ToArray(GetType(String)), String())
            End If
        End Sub


        Public Property ComparisonTypesDisplayNames() As String()
            Get
                If _ImplementsComparisonTypes IsNot Nothing AndAlso _
                   _comparisonTypesDisplayNames Is Nothing Then
                    ' This lazily creates one empty display name per comparison type, so ToXML
                    ' writes as many DispValue elements as Element entries.
                    ReDim _comparisonTypesDisplayNames(_ImplementsComparisonTypes.GetUpperBound(0))
                    Dim idx As Integer
                    For idx = 0 To _ImplementsComparisonTypes.GetUpperBound(0)
                        _comparisonTypesDisplayNames(idx) = String.Empty
                    Next
                End If
                Return _comparisonTypesDisplayNames
            End Get
            Set(ByVal Value As String())
                _comparisonTypesDisplayNames = Value
            End Set
        End Property

        ''' <summary>
        ''' A string Array containing The display names of the Comparison Types (see <see cref="cComparisonType.Type">cCriteria.Type</see>)
        ''' given in the same order as the <see cref="cValueFunction.ImplementsComparisonTypes">cValueFunction.ImplementsComparisonTypes</see> property.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property ComparisonTypesDisplayName(ByVal Index As Integer) As String
            Get
                ' Index must not be negative: the upper-bound check lets negatives through and the
                ' array access then throws.
                If Not _comparisonTypesDisplayNames Is Nothing AndAlso _
                   Index <= _comparisonTypesDisplayNames.GetUpperBound(0) AndAlso _
                   Not _comparisonTypesDisplayNames(Index) Is Nothing AndAlso _
                   _comparisonTypesDisplayNames(Index).Length > 0 Then
                    Return _comparisonTypesDisplayNames(Index)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Property AppliesTo(ByVal DataType As Common.fieldDataTypes) As Boolean
            Get
                'In case DataType is never populated.
                If _AppliesTo(0) = True Then
                    Return True
                Else
                    Return _AppliesTo(DataType)
                End If
            End Get
            Set(ByVal Value As Boolean)
                _AppliesTo(DataType) = Value
            End Set
        End Property

        Public Property AppliesToArray() As Boolean()
            Get
                Return _AppliesTo
            End Get
            Set(ByVal Value As Boolean())
                _AppliesTo = Value
            End Set
        End Property

        ''' <summary>
        ''' boolean variable that applies to the SQLDesigner: that when possible use the SQLDesignerScript to transform the ValueScript before executing the query or other operations.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property SQLDesignerScript() As Boolean
            Get
                Return _SQLDesignerScript
            End Get
            Set(ByVal Value As Boolean)
                _SQLDesignerScript = Value
            End Set
        End Property

        ''' <summary>
        ''' Normally this comes in as True.  The SQLDesigner and possibly others at this time treat Value Functions self
        ''' contained criteria as shorthand for creating comparison criteria using the Value Function on the left hand side.
        ''' In that case it is expected that the Value Function has a parallel comparison to the function.
        ''' For example the Year Value Function self contained criteria: Year(2008) is translated as:
        ''' <[Date]> Within '2008-01-01' And >[Date]> Within '2008-12-31'.  In this case the self contained
        ''' Value Function criteria is converted into the parallel comparison type criteria by the calling routine.
        ''' Other designers could have alternative ways of handling the self contained Value Functions.  If a Value 
        ''' Function shouldn't be presented as an option to create given comparison criteria in a situation where the Value
        ''' Function returns a non-comparison result set from a comparison type Value Function, replace the parallel
        ''' comparison type Value Function with a comparable comparison type Value Function that returns a result set of true/false.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ShowComparisonInMenu() As Boolean
            Get
                Return _ShowComparisonInMenu
            End Get
            Set(ByVal value As Boolean)
                _ShowComparisonInMenu = value
            End Set
        End Property

        Public Function ToXML() As String
            Dim thisString As StringBuilder
            Dim thisWriter As XmlTextWriter = Nothing
            Try
                thisString = New StringBuilder()
                thisWriter = New XmlTextWriter(New System.IO.StringWriter(thisString))
                thisWriter.Formatting = Formatting.Indented
                Me.ToXML(thisWriter)
                Return thisString.ToString()
            Finally
                thisString = Nothing
                If Not thisWriter Is Nothing Then
                    thisWriter.Close()
                    thisWriter = Nothing
                End If
            End Try
        End Function 'ToXML

        Public Sub ToXML(ByVal xmlwriter As XmlWriter)
            With xmlwriter
                ' LoadXML does not check the root name or child order, only the child element
                ' names.
                .WriteStartElement("ValueFunction")
                .WriteElementString("TokenName", TokenName)
                .WriteElementString("DisplayName", DisplayName)
                .WriteStartElement("ValueScriptAry")
                If Not ValueScriptAry Is Nothing Then
                    Dim i As Integer
                    For i = 0 To ValueScriptAry.Length - 1
                        .WriteElementString("Script", ValueScriptAry(i))
                    Next i
                End If
                .WriteEndElement()

                .WriteStartElement("ComparisonTypesDisplayNames")
                If Not ComparisonTypesDisplayNames Is Nothing Then
                    Dim i As Integer
                    For i = 0 To ComparisonTypesDisplayNames.Length - 1
                        .WriteElementString("DispValue", ComparisonTypesDisplayNames(i))
                    Next i
                End If
                .WriteEndElement()

                .WriteStartElement("ImplementsComparisonTypes")
                If Not ImplementsComparisonTypes Is Nothing Then
                    Dim i As Integer
                    For i = 0 To ImplementsComparisonTypes.Length - 1
                        .WriteElementString("Element", ImplementsComparisonTypes(i))
                    Next i
                End If
                .WriteEndElement()

                .WriteStartElement("AppliesToArray") 'This naming follows through with the data's naming convention.
                If Not AppliesToArray Is Nothing Then
                    Dim i As Integer
                    For i = 0 To AppliesToArray.Length - 1
                        ' Boolean.ToString writes "True"/"False", which LoadXML reads back with
                        ' CType.
                        .WriteElementString("AppliesTo", AppliesToArray(i).ToString())
                    Next i
                End If
                .WriteEndElement()

                ' ShowComparisonInMenu and ValueProvider are not written, so they do not survive a
                ' round trip through XML.
                .WriteElementString("SQLDesignerScript", SQLDesignerScript.ToString())

                .WriteEndElement()
            End With
        End Sub

    End Class

    ''' <summary>
    ''' A list of value functions, looked up by position or by token.
    ''' </summary>
    Public Class cValueFunctionList
        Inherits System.Collections.CollectionBase

        Public Sub Add(ByVal ValueFunctionToken As String, ByVal DisplayName As String, ByVal ImplementsComparisonTypes() As String, ByVal ComparisonTypesDisplayNames() As String)
            Call Me.Add(ValueFunctionToken, DisplayName, ImplementsComparisonTypes, ComparisonTypesDisplayNames, True)

        End Sub

        Public Sub Add(ByVal ValueFunctionToken As String, ByVal DisplayName As String, ByVal ImplementsComparisonTypes() As String, ByVal ComparisonTypesDisplayNames() As String, ByVal ShowComparisonInMenu As Boolean)
            ' Functions created here apply to every data type.
            List.Add(New cValueFunction(ValueFunctionToken, DisplayName, ImplementsComparisonTypes, ComparisonTypesDisplayNames, ShowComparisonInMenu))
        End Sub

        Public Sub Add(ByVal ValueFunction As cValueFunction)
            List.Add(ValueFunction)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As cValueFunction
            Get
                ' An out-of-range Index returns Nothing instead of throwing.
                If List.Count > 0 AndAlso _
                    Index >= 0 AndAlso Index < List.Count Then
                    Return CType(List(Index), cValueFunction)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Function IndexOf(ByVal ValueFunction As cValueFunction) As Integer
            Return List.IndexOf(ValueFunction)
        End Function

        Public Function GetByToken(ByVal ValueFunctionToken As String) As cValueFunction
            Dim ValueFunction As cValueFunction
            For Each ValueFunction In List
                ' The match ignores case and surrounding spaces. With duplicate tokens the first
                ' added wins.
                If Trim(LCase(ValueFunction.TokenName)) = Trim(LCase(ValueFunctionToken)) Then
                    Return ValueFunction
                End If
            Next
            Return Nothing
        End Function

    End Class
End Namespace
