Imports System.Text
Imports System.Xml

Imports Dalteno.SQLDesigner.Engine.Schema

Namespace Query
Public Class cComparisonType

#Region "Private Members"
    ''' <summary>
    ''' Short name for this Comparison Type.  NOT locale-specific (so resource file is not used)
    ''' </summary>
    ''' <remarks>This is a Primary Key and is modifiable (so it is not ReadOnly).  Set is not public so other classes
    ''' can use it.</remarks>
    Private _comparisonTypeName As String
    ''' <summary>
    ''' Localization-ready name for this Comparison Type.  Resource file is used.
    ''' </summary>
    ''' <remarks></remarks>
    Private _displayName As String
    ''' <summary>
    ''' SQL Template to generate SQL code from 
    ''' </summary>
    ''' <remarks>Use the letter L to indicate a comma delimited list.  Use @1, @2, etc. to substitute parameter values.</remarks>
    Private _SQLTemplate As String
    ''' <summary>
    ''' Template to provide friendly description to user when there are no parameters yet. ie Greater than _____
    ''' </summary>
    ''' <remarks>Use the underline _ to indicate roughly where parameters would be inserted.</remarks>
    Private _displayTemplate As String
    ''' <summary>
    ''' True if this is a Global comparison type (such as IN, BETWEEN), versus a Custom comparison type.
    ''' </summary>
    ''' <remarks>Global comparison types are built-in to the library and cannot be modified nor saved by the user.</remarks>
    Private _comparisonGlobal As Boolean
    ''' <summary>
    ''' Array of Boolean values specifying if the comparison type applies to a certain field type.
    ''' </summary>
    ''' <remarks>Should not contain unnecessary Unknown and Array values.</remarks>
    Private _appliesTo() As Boolean
    ''' <summary>
    ''' If this object is part of a Comparison Type Collection, then a reference to it.
    ''' </summary>
    ''' <remarks></remarks>
    Private _parentCollection As cComparisonTypes
    Private _isInitialized As Boolean
#End Region

#Region "Constructors"
    Public Sub New()
        'blank constructor
        Me._appliesTo = New Boolean(UBound(System.Enum.GetNames(GetType(Common.fieldDataTypes)))) {}
        Me._isInitialized = True
    End Sub
    Public Sub New(ByVal ComparisonCollection As cComparisonTypes)
        'blank with parent
        Me._appliesTo = New Boolean(UBound(System.Enum.GetNames(GetType(Common.fieldDataTypes)))) {}
        Me._parentCollection = ComparisonCollection
        Me._isInitialized = True
    End Sub
    Public Sub New(ByVal IsGlobal As Boolean, ByVal ComparisonTypeName As String, ByVal ComparisonCollection As cComparisonTypes)
        ' The parent and global flag are set before the named setters run, because those setters
        ' route NeedsSave to the parent's flag for this type's scope.
        Me._appliesTo = New Boolean(UBound(System.Enum.GetNames(GetType(Common.fieldDataTypes)))) {}
        Me._parentCollection = ComparisonCollection
        Me._comparisonGlobal = IsGlobal
        Me.ComparisonTypeName = ComparisonTypeName
        Me.DisplayName = String.Empty
        Me._isInitialized = True
    End Sub
    ''' <summary>
    ''' Fields are set directly, so loading never marks anything as needing a save, and the array
    ''' keeps its loaded length.
    ''' </summary>
    Public Sub New(ByVal XMLNode As XmlNode)
        LoadXML(XMLNode)
    End Sub
#End Region

    Private Sub LoadXML(ByVal XMLN As XmlNode)
        For Each CCN As XmlNode In XMLN.ChildNodes
            ' Element names match case-insensitively; unknown elements are ignored.
            Select Case LCase(CCN.LocalName)
                Case "comparisontypename"
                    Me._comparisonTypeName = CCN.InnerText
                Case "displayname"
                    Me._displayName = CCN.InnerText
                Case "sqltemplate"
                    Me._SQLTemplate = CCN.InnerText
                Case "displaytemplate"
                    Me._displayTemplate = CCN.InnerText
                ' The global flag is read from an IsGlobal or SQLDesignerScript element; "1"/"0" or
                ' "True"/"False" convert to Boolean.
                Case "sqldesignerscript", "isglobal"
                    Me._comparisonGlobal = CCN.InnerText
                Case "appliestoarray"
                    ' The array length follows the number of saved values, not the current enum
                    ' size.
                    ReDim Me._appliesTo(CCN.ChildNodes.Count - 1)
                    For lngR As Integer = 0 To CCN.ChildNodes.Count - 1
                        Me.AppliesToArray(lngR) = CCN.ChildNodes(lngR).InnerText
                    Next
            End Select
        Next
    End Sub

#Region "Public Properties"

    Public Property ComparisonTypeName() As String
        Get
            Return _comparisonTypeName
        End Get
        Set(ByVal value As String)
            _comparisonTypeName = value
            NeedsSave = True
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal value As String)
            _displayName = value
            NeedsSave = True
        End Set
    End Property

    Public Property SQLTemplate() As String
        Get
            Return _SQLTemplate
        End Get
        Set(ByVal value As String)
            _SQLTemplate = value
            NeedsSave = True
        End Set
    End Property

    Public Property DisplayTemplate() As String
        Get
            Return _displayTemplate
        End Get
        Set(ByVal value As String)
            _displayTemplate = value
            NeedsSave = True
        End Set
    End Property

    ''' <summary>
    ''' Changing the scope marks both the old and the new scope as needing a save.
    ''' </summary>
    Public Property IsGlobal() As Boolean
        Get
            Return _comparisonGlobal
        End Get
        Set(ByVal value As Boolean)
            NeedsSave = True
            _comparisonGlobal = value
            NeedsSave = True
        End Set
    End Property

    ''' <summary>
    ''' Returns true if this comparison is dealing with a list of values (ie NOT LIKE or BETWEEN)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsList() As Boolean
        Get

            Return SQLTemplate.IndexOf("@L") > -1 OrElse SQLTemplate.IndexOf("@l") > -1
        End Get
    End Property

    ''' <summary>
    ''' Returns/Sets the value for if this comparison type applies to a certain FieldDataType
    ''' </summary>
    ''' <param name="DataType"></param>
    ''' <remarks>NOTE:  Do not use this for Unknown or Array data types.  
    ''' That may be changed at some point to either throw and error or exception, or to have Unknown refer to the object itself.</remarks>
    Public Property AppliesTo(ByVal DataType As Common.fieldDataTypes) As Boolean
        Get
            ' If slot 0 (enum value 0) is set, the type applies to every field type whatever the
            ' other slots hold. Slots are indexed by the enum's numeric value.
            If Me._appliesTo(0) = True Then Return True

            Return Me._appliesTo(DataType)
        End Get
        Set(ByVal value As Boolean)
            ' The setter writes only the requested slot; the slot 0 shortcut applies to reads
            ' alone.
            Me._appliesTo(DataType) = value
            NeedsSave = True
        End Set
    End Property

    Public Property AppliesToArray() As Boolean()
        Get
            Return Me._appliesTo
        End Get
        Set(ByVal value As Boolean())
            ' Replacing the array does not mark the collection as needing a save; the getter hands
            ' out the live array.
            Me._appliesTo = value
        End Set
    End Property
#End Region

#Region "Public Methods"


    Public Overloads Function ToXML() As String
        Dim bdr As StringBuilder = Nothing
        Dim xtw As XmlTextWriter = Nothing
        Try
            bdr = New StringBuilder
            xtw = New XmlTextWriter(New IO.StringWriter(bdr))
            xtw.Formatting = Formatting.Indented
            ToXML(xtw)
            Return bdr.ToString
        Finally
            If xtw IsNot Nothing Then
                xtw.Close()
                xtw = Nothing
            End If
            bdr = Nothing
        End Try
    End Function
    Public Overloads Sub ToXML(ByVal xmlwriter As XmlWriter)
        With xmlwriter
            .WriteStartElement("ComparisonType")
            .WriteElementString("ComparisonTypeName", ComparisonTypeName)
            .WriteElementString("DisplayName", DisplayName)
            .WriteElementString("SQLTemplate", SQLTemplate)
            .WriteElementString("DisplayTemplate", DisplayTemplate)
            ' VB converts True to -1, so multiplying by -1 writes 1 or 0, which LoadXML reads back
            ' as a Boolean.
            .WriteElementString("IsGlobal", (CInt(IsGlobal) * -1).ToString)

            .WriteStartElement("AppliesToArray")
            If AppliesToArray IsNot Nothing Then
                For lngR As Integer = 0 To AppliesToArray.Length - 1
                    .WriteElementString("Value", (CInt(AppliesToArray(lngR)) * -1).ToString)
                Next
            End If
            .WriteEndElement() 'applies to array

            .WriteEndElement() 'comparison type
        End With
    End Sub

    Public Property ParentCollection() As cComparisonTypes
        Get
            Return Me._parentCollection
        End Get
        Set(ByVal value As cComparisonTypes)
            Me._parentCollection = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the custom display name for this filter
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return DisplayName
    End Function

    Public Function NumValuesNeeded() As Integer
        'figures out how many values are needed to complete this Comparison
        If Len(SQLTemplate) > 0 Then
            Dim locS As String = SQLTemplate
            Dim locI As Integer = 0

            Do While locS.IndexOf("@") > -1
                locI = locS.IndexOf("@")

                If Char.IsDigit(locS.Chars(locI + 1)) Then
                    NumValuesNeeded += 1
                ElseIf LCase(locS.Chars(locI + 1)) = "l" Then
                    NumValuesNeeded = -1
                    Exit Function
                End If

                ' Skips the @ and the character after it, so "@@1" counts nothing.
                locS = locS.Substring(locI + 2)
            Loop

        Else
            NumValuesNeeded = 0
        End If
    End Function

    ''' <summary>
    ''' Returns a string replacing all of the values indicated in the DisplayTemplate with the actual substitued values.
    ''' </summary>
    ''' <param name="Values">Array of string representations of values to replace.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DisplayWithValues(ByVal Values() As String) As String
        ' Example: DisplayName "Between", template "@1 and @2", Values {"1","5"} gives "Between 1
        ' and 5". An empty template returns an empty string even when DisplayName is set.
        If Len(DisplayTemplate) > 0 Then
            Dim locS As String = DisplayName & " " & DisplayTemplate
            Dim locI As Integer = 0

            While locI < locS.Length AndAlso locS.IndexOf("@", locI) > -1
                locI = locS.IndexOf("@", locI)

                If Char.IsDigit(locS.Chars(locI + 1)) AndAlso CInt(locS.Chars(locI + 1).ToString) <= UBound(Values) + 1 AndAlso CInt(locS.Chars(locI + 1).ToString) >= 0 Then
                    Dim valS As String = Values(CInt(locS.Chars(locI + 1).ToString) - 1)
                    locS = locS.Remove(locI, 2)
                    locS = locS.Insert(locI, valS)
                    ' Moves past the inserted value so an @ inside a value is never substituted
                    ' again.
                    locI += Len(valS)
                ElseIf LCase(locS.Chars(locI + 1)) = "l" Then
                    'replace this value with a comma-delimited version of ALL indicies..
                    locS = locS.Remove(locI, 2)
                    ' @L takes every value at once, so any placeholder after it is left untouched.
                    locS = locS.Insert(locI, Join(Values, ", "))
                    Exit While
                Else
                    ' A placeholder with a number beyond the supplied values is left in the text
                    ' as is.
                    locI += 1
                End If
            End While
            Return locS
        Else
            Return String.Empty
        End If
    End Function

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Without a parent, reads return False and writes are dropped.
    ''' </summary>
    Private Property NeedsSave() As Boolean
        Get
            If _parentCollection IsNot Nothing Then
                Return _parentCollection.NeedsSave(IsGlobal)
            Else
                Return False 'I have no Parent Collection so it's never needed for now
            End If
        End Get
        Set(ByVal value As Boolean)
            If _parentCollection IsNot Nothing Then
                _parentCollection.NeedsSave(IsGlobal) = value
            End If
        End Set
    End Property
#End Region

#Region "Shared Methods"
#End Region

End Class

''' <summary>
''' Holds both global and custom comparison types, tracking unsaved changes for each scope.
''' </summary>
Public Class cComparisonTypes
    Inherits System.Collections.CollectionBase

#Region "Private Members"
    Private _globalHasChanged As Boolean
    Private _customHasChanged As Boolean
    Private _schema As cSchema
#End Region

#Region "Constructors"
    Public Sub New()        'initial SCHEMA-less constructor, for quick examining
    End Sub

    Public Sub New(ByVal SchemaOwner As cSchema)
        Me._schema = SchemaOwner
    End Sub
#End Region

#Region "Public Methods"


    ''' <summary>
    ''' Adding does not mark the collection as needing a save; the parent is set after the item is
    ''' in the list.
    ''' </summary>
    Public Sub Add(ByVal ComparisonType As cComparisonType)
        Me.List.Add(ComparisonType)

        ComparisonType.ParentCollection = Me
    End Sub
    Public Sub Add(ByVal XMLNode As XmlNode)
        Try
            AddXMLNodeHelper(XMLNode)
        Catch ex As Exception
            Throw New ArgumentException("Unable to successfully parse a valid XML cComparisonType object from the supplied XMLS.", ex)
        End Try
    End Sub
    Public Sub Remove(ByVal ComparisonType As cComparisonType)
        Me.List.Remove(ComparisonType)
        NeedsSave(ComparisonType.IsGlobal) = True
    End Sub
    Private Sub AddXMLNodeHelper(ByVal XMLNode As XmlNode)
        Me.Add(New cComparisonType(XMLNode))
    End Sub
    Public Sub Add(ByVal XMLString As String)
        Dim locXMLD As XmlDocument = Nothing
        Dim locCT As cComparisonType = Nothing
        Try
            locXMLD = New XmlDocument
            locXMLD.LoadXml(XMLString)

            ' The string's root element must be ComparisonType; any failure, including a missing
            ' root, surfaces as an ArgumentException.
            AddXMLNodeHelper(locXMLD.SelectSingleNode("/ComparisonType"))

        Catch ex As Exception
            Throw New ArgumentException("Unable to successfully parse a valid XML cComparisonType object from the supplied XMLS.", ex)
        Finally
            locXMLD = Nothing
            locCT = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Global and custom types keep separate dirty flags because they are saved to different
    ''' places.
    ''' </summary>
    Public Property NeedsSave(ByVal GlobalScope As Boolean) As Boolean
        Get
            If GlobalScope Then
                Return _globalHasChanged
            Else
                Return _customHasChanged
            End If
        End Get
        Set(ByVal value As Boolean)
            If GlobalScope Then
                _globalHasChanged = value
            Else
                _customHasChanged = value
                ' Custom changes are also pushed to the owning schema, when there is one; the
                ' schema flag is only ever raised here, never cleared.
                If _schema IsNot Nothing Then _schema.NeedsSaving = _schema.NeedsSaving Or value
            End If
        End Set
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As cComparisonType
        Get
            If Me.List(Index) IsNot Nothing Then
                Return CType(Me.List(Index), cComparisonType)
            Else
                Throw New ArgumentOutOfRangeException("Index", String.Format("Item {0} was requested and the collection contains only {1} items.", Index, Me.Count))
            End If
        End Get

    End Property
    Public Function Contains(ByVal ComparisonType As cComparisonType) As Boolean
        Return Me.List.Contains(ComparisonType)
    End Function

    ''' <summary>
    ''' Case-insensitive; the first match in collection order wins, and Nothing is returned when
    ''' none matches.
    ''' </summary>
    Public Function FindByName(ByVal ComparisonTypeName As String) As cComparisonType
        Dim locS As String = ComparisonTypeName.ToLower

        For Each CT As cComparisonType In Me
            If CT.ComparisonTypeName.ToLower = locS Then Return CT
        Next
        Return Nothing
    End Function

    Public Function DefaultFieldComparisonTypesList(ByVal FieldDataType As Common.fieldDataTypes) As Common.GenericCollection
        Dim locGC As New Common.GenericCollection
        For Each CT As cComparisonType In Me
            If CT.AppliesTo(FieldDataType) Then
                locGC.Add(CT)
            End If
        Next
        Return locGC
    End Function
    Public Shared Overloads Sub ToXML(ByVal CTCollection As cComparisonTypes, ByVal xmlwriter As XmlWriter)
        For Each CT As cComparisonType In CTCollection
            ' Only global types are written; custom types go through GetLocalCollectionXML.
            If CT.IsGlobal Then 'only save the globals
                CT.ToXML(xmlwriter)
            End If
        Next
    End Sub
    Public Overloads Sub ToXML(ByVal xmlwriter As XmlWriter)
        For Each CT As cComparisonType In Me
            If CT.IsGlobal Then 'only save the globals
                CT.ToXML(xmlwriter)
            End If
        Next
    End Sub

    Public Shared Overloads Function ToXML(ByVal CTCollection As cComparisonTypes) As String
        Dim bdr As StringBuilder = Nothing
        Try
            bdr = New StringBuilder
            'I never use this version and always use the version to pass and XMLWriter, so I never bothered with the indenting and stuff.
            For Each CT As cComparisonType In CTCollection
                If CT.IsGlobal Then 'only save the globals
                    bdr.Append(CT.ToXML).Append(Environment.NewLine)
                End If
            Next
            If bdr.Length > 0 Then
                ' Drops the trailing newline; an empty result stays an empty string.
                bdr.Remove(bdr.Length - Environment.NewLine.Length, Environment.NewLine.Length)
            End If
            Return bdr.ToString

        Finally
            bdr = Nothing
        End Try
    End Function

    Public Shared Function GetLocalCollectionXML(ByVal CTCollection As cComparisonTypes) As String
        Dim locBDR As New StringBuilder
        Dim locXDoc As New XmlDocument
        For Each ct As cComparisonType In CTCollection
            If ct.IsGlobal = False Then
                locBDR.Append(ct.ToXML).Append(vbCrLf)
            End If
        Next
        ' Indents every line by two tabs, including the line after the last type, so an empty
        ' collection yields just two tabs.
        locBDR.Replace(vbCrLf, vbCrLf & vbTab & vbTab)
        GetLocalCollectionXML = vbTab & vbTab & locBDR.ToString

        locBDR = Nothing
    End Function

    Public Shared Function GetGlobalCollectionCount(ByVal CTCollection As cComparisonTypes) As Integer
        For Each CT As cComparisonType In CTCollection
            If CT.IsGlobal Then GetGlobalCollectionCount += 1
        Next
    End Function
    Public Shared Function GetLocalCollectionCount(ByVal CTCollection As cComparisonTypes) As Integer
        For Each CT As cComparisonType In CTCollection
            If CT.IsGlobal = False Then GetLocalCollectionCount += 1
        Next
    End Function

    Public Function ToArray(ByVal ForThisField As cField) As cComparisonType()
        'creates an array of cComp..Types for THIS FIELD
        Dim locOut() As cComparisonType
        Dim locI As Integer
        Dim locAR() As String


        If Me.List.Count > 0 Then
            ' Sized for every item, then trimmed to the number kept.
            ReDim locOut(Me.List.Count - 1)
            locAR = ForThisField.ComparisonTypeList

            For Each CT As cComparisonType In Me
                ' An unspecified (NotSpecified) field type skips the applies-to test; a non-null field list further
                ' limits results to exact, case-sensitive name matches.
                If (ForThisField.FieldDataType = Common.fieldDataTypes.NotSpecified OrElse CT.AppliesTo(ForThisField.FieldDataType) = True) AndAlso _
                  (locAR Is Nothing OrElse Array.IndexOf(locAR, CT.ComparisonTypeName) >= 0) Then
                    locOut(locI) = CT
                    locI += 1
                End If
            Next
            If locI > 0 Then

                ReDim Preserve locOut(locI - 1)
                Return locOut
            Else
                ' Returns Nothing rather than an empty array when nothing matches.
                Return Nothing
            End If
        Else

            Return Nothing
        End If
    End Function
#End Region 'public methods
End Class
End Namespace
