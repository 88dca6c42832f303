Imports System.Data
Imports System.IO
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Xunit

' The database dialect settings of cSchema are Shared, so the Engine tests run one at a time.
<Collection("Engine")>
Public Class EngineTests

    Public Shared ReadOnly GlobalSettingsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SQLDesigner.gxml")

    ''' <summary>Customers 1-n Orders, as a DataSet with one DataRelation.</summary>
    Public Shared Function NewSampleSchema() As cSchema
        Dim ds As New DataSet("Sample")
        Dim customers As DataTable = ds.Tables.Add("Customers")
        customers.Columns.Add("CustomerID", GetType(Integer))
        ' The space in this column name makes the dialect's identifier delimiters appear in the
        ' SQL: backticks for MySQL and square brackets for Access, as the tests assert.
        customers.Columns.Add("Full Name", GetType(String))
        Dim orders As DataTable = ds.Tables.Add("Orders")
        orders.Columns.Add("OrderID", GetType(Integer))
        orders.Columns.Add("CustomerID", GetType(Integer))
        orders.Columns.Add("Amount", GetType(Decimal))
        ' Customers is the parent and Orders the child, and the tests expect this relation as the
        ' INNER JOIN on CustomerID; False asks the DataSet not to add unique or foreign-key
        ' constraints for it.
        ds.Relations.Add("CustomerOrders", customers.Columns("CustomerID"), orders.Columns("CustomerID"), False)
        ' GlobalSettingsFilePath is Shared, so it is set on every call, before the schema is
        ' built, rather than once per test run.
        cSchema.GlobalSettingsFilePath = GlobalSettingsFile
        Return New cSchema(ds, Nothing)
    End Function

    ''' <summary>SELECT Customers.Name, Orders.Amount WHERE Customers.Name = value.</summary>
    Public Shared Function NewSampleQuery(ByVal schema As cSchema, ByVal comparison As String, ByVal ParamArray values() As String) As cQuery
        Dim q As New cQuery(schema)
        For Each name As String In {"Orders.Amount", "Customers.Full Name"}
            Dim rf As cReturnField = q.ReturnFields.NewReturnField()
            q.ReturnFields.Add(rf)
            rf.FieldName = name
        Next
        Dim cnd As cCondition = q.WhereConditions.NewCondition()
        cnd.ComparisonField = schema.FindFieldByName("Customers.Full Name", False)
        cnd.ComparisonTypeName = comparison
        ' Value i goes to ConditionValue(i); with no values the loop does nothing and the
        ' criterion is left without a value, which the "Is null" case uses and
        ' CriterionWithoutValueIsReportedInsteadOfSQL relies on.
        For i As Integer = 0 To values.Length - 1
            cnd.ConditionValue(i) = values(i)
        Next
        Return q
    End Function

    <Fact>
    Public Sub QueryWritesFieldsJoinAndDelimitedValueInMySQLDialect()
        ' The dialect is Shared and outlives the test, so every test that checks delimiters sets
        ' it first, and the Engine collection keeps two such tests from running at once.
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        ' The apostrophe in O'Hara must come out doubled inside the quoted literal, as the last
        ' assertion shows.
        Dim sql As String = NewSampleQuery(NewSampleSchema(), "equals", "O'Hara").SQL()

        Assert.Contains("Customers.`Full Name`", sql)
        Assert.Contains("Orders.Amount", sql)
        ' The \s* parts let the generator put spaces or line breaks around the equals sign of the
        ' join.
        Assert.Matches("Customers INNER JOIN Orders ON Customers.CustomerID\s*=\s*Orders.CustomerID", sql)
        ' The [\s(]* part allows any mix of whitespace and opening parentheses between WHERE and
        ' the criterion, so condition grouping cannot break the match.
        Assert.Matches("WHERE[\s(]*Customers.`Full Name` = 'O''Hara'", sql)
    End Sub

    <Fact>
    Public Sub QueryWritesAccessDialectDelimiters()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MSAccessDatabase
        Dim sql As String = NewSampleQuery(NewSampleSchema(), "equals", "Smith").SQL()

        ' The brackets are escaped because they are regex syntax; the pattern matches a literal
        ' [Full Name].
        Assert.Matches("WHERE[\s(]*Customers.\[Full Name\] = 'Smith'", sql)
    End Sub

    <Fact>
    Public Sub TemplatesFillEveryTokenAndList()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        Dim schema As cSchema = NewSampleSchema()
        ' Between takes two values, a and m, filling both value slots; \s+ accepts a line break
        ' before AND.
        Assert.Matches("`Full Name` BETWEEN 'a'\s+AND 'm'", NewSampleQuery(schema, "is between", "a", "m").SQL())
        Assert.Matches("`Full Name` LIKE '%mit%'", NewSampleQuery(schema, "contains", "mit").SQL())
        ' In list joins its values with a comma and a space inside parentheses, so a and b give
        ' ('a', 'b').
        Assert.Matches("`Full Name` IN\s+\(\s*'a', 'b'\s*\)", NewSampleQuery(schema, "in list", "a", "b").SQL())
        Assert.Matches("`Full Name` IS NULL", NewSampleQuery(schema, "Is null").SQL())

        ' A negated group whose nested group yields nothing keeps its condition whole.
        Dim negated As cQuery = NewSampleQuery(schema, "equals", "Smith")
        ' The outer group gets NotAllConjunction, and an empty nested group is added after the
        ' condition; the expected SQL ends with NOT and the one criterion, followed by at most one
        ' closing parenthesis, so the empty group adds no operator and no empty parentheses.
        negated.WhereConditions.GroupBehavior = GroupConjunctionTypes.NotAllConjunction
        negated.WhereConditions.AddCondition(New cConditionGroup(negated, negated.WhereConditions, ConditionsModes.WhereClause))
        Assert.Matches("NOT Customers.`Full Name` = 'Smith'\s*\)?\s*$", negated.SQL())
    End Sub

    <Fact>
    Public Sub DateTokensGiveYearAndQuarterEndsInALeapYear()
        Dim june As New DateTime(2024, 6, 1)
        ' From 1 June 2024 the year end is 31 December, and the quarter end is 30 June, the last
        ' day of the April to June quarter; both sides are formatted with
        ' cSchema.DatabaseDateFormat, so the test holds whatever that format is.
        Assert.Equal(New DateTime(2024, 12, 31).ToString(cSchema.DatabaseDateFormat), cQuery.GetTokenValue("yearend", june))
        Assert.Equal(New DateTime(2024, 6, 30).ToString(cSchema.DatabaseDateFormat), cQuery.GetTokenValue("qtrend", june))
        Assert.Equal(New DateTime(2024, 12, 31).ToString(cSchema.DatabaseDateFormat), cQuery.GetTokenValue("thiscalyearend", june))
    End Sub

    <Fact>
    Public Sub SchemaAndQuerySavedAndLoadedGiveTheSameSQL()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        ' A new folder under the temp path for each run keeps files saved by other runs from being
        ' loaded.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim schema As cSchema = NewSampleSchema()
        Dim query As cQuery = NewSampleQuery(schema, "equals", "Smith")
        ' The alias is set before the expected SQL is taken, so the round trip must keep it, and
        ' the Contains check confirms that the alias is really in that SQL.
        query.ReturnFields.Item(0).AliasName = "Total"
        Dim expected As String = query.SQL()
        Assert.Contains("` AS Total", expected)
        schema.SchemaToXMLFile("Sample.xds", dir)
        query.SaveQueryDefinition("Sample.xdq", dir)

        ' The query is reloaded against the schema read back from disk rather than the original,
        ' and its SQL must match the original character for character.
        Dim loadedSchema As New cSchema("Sample.xds", dir)
        Dim loaded As New cQuery(loadedSchema)
        loaded.LoadQueryDefinition("Sample.xdq", dir)

        Assert.Equal(expected, loaded.SQL())
    End Sub

    <Fact>
    Public Sub SchemaComparisonTypesAreSavedAndLoaded()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim schema As cSchema = NewSampleSchema()
        ' In the template, @f becomes the delimited field and @1 the first value in quotes, so the
        ' query below must give Customers.`Full Name` SOUNDS LIKE 'Smith'.
        Dim custom As New cComparisonType(False, "sounds like", schema.ComparisonTypes) With {.SQLTemplate = "@f SOUNDS LIKE @1", .DisplayTemplate = "@1"}
        ' Enabling the type for strings lets it be chosen for Full Name, a String column.
        custom.AppliesTo(fieldDataTypes.StringType) = True
        schema.ComparisonTypes.Add(custom)
        schema.SchemaToXMLFile("Sample.xds", dir)

        ' Only the reloaded schema is queried, so the custom type must survive the .xds round trip
        ' for SOUNDS LIKE to appear.
        Dim loaded As New cSchema("Sample.xds", dir)
        Assert.Contains("Customers.`Full Name` SOUNDS LIKE 'Smith'", NewSampleQuery(loaded, "sounds like", "Smith").SQL())

        ' Global settings of a schema that never loaded them export as an empty settings element.
        Dim changesAllowed As Boolean = cSchema.GlobalSettingsChangesAllowed
        ' The Shared flag is turned on only for the export and put back in Finally, so a failed
        ' assertion cannot leave it changed for later tests.
        cSchema.GlobalSettingsChangesAllowed = True
        Try
            Assert.Contains("GlobalSettings", NewSampleSchema().ExportGlobalSettingsXML())
        Finally
            cSchema.GlobalSettingsChangesAllowed = changesAllowed
        End Try
        ' A collection made without a schema can still be changed.
        Dim standalone As New cComparisonTypes()
        ' The type is given the standalone collection as its owner; adding it and then removing it
        ' must still mark the collection as needing a save.
        standalone.Add(New cComparisonType(False, "sounds like", standalone))
        standalone.Remove(standalone.Item(0))
        Assert.True(standalone.NeedsSave(False))
    End Sub

    <Fact>
    Public Sub SchemaWithCircularRelationsIsInvalid()
        Dim schema As cSchema = NewSampleSchema()
        Assert.True(schema.IsValid())
        ' The DataSet reached through the schema's first table gets a second column and a second
        ' relation from Customers to Orders, and then a new schema is built from it.
        Dim ds As DataSet = schema.Tables.Item(0).DataTbl.DataSet
        ds.Tables("Orders").Columns.Add("ShipToID", GetType(Integer))
        ds.Relations.Add("CustomerShipments", ds.Tables("Customers").Columns("CustomerID"), ds.Tables("Orders").Columns("ShipToID"), False)
        Dim circular As New cSchema(ds, Nothing)

        ' IsValid() reports the problem as False, while IsValid(True) throws
        ' SchemaInvalidException instead.
        Assert.False(circular.IsValid())
        Assert.Throws(Of Exceptions.Schema.SchemaInvalidException)(Function() circular.IsValid(True))
    End Sub

    <Fact>
    Public Sub ValidationBoundsOverflowAndFormat()
        Dim query As cQuery = NewSampleQuery(NewSampleSchema(), "equals", "Smith")
        Dim cnd As cCondition = query.WhereConditions.NewCondition()
        cnd.ComparisonField = query.Schema.FindFieldByName("Orders.OrderID", False)
        With cnd.ComparisonField.ValueEditorData
            ' On Orders.OrderID a value must be greater than 9, at most 2 characters long, and
            ' made of digits only.
            .PropElement(cValueEditorData.PropElementType.ValidationProp, "GTValue").PropValue = "9"
            .PropElement(cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue = "2"
            .PropElement(cValueEditorData.PropElementType.ValidationProp, "Regex").PropValue = "^\d+$"
        End With

        ' 10 meets all three rules; 8 fails the greater-than rule; 100 has three characters;
        ' 99999999999 has 11 characters and is beyond Integer.MaxValue (2147483647), so it must
        ' fail rather than overflow.
        Assert.True(Common.Validate(cnd, "10").Passed)
        Assert.False(Common.Validate(cnd, "8").Passed)
        Assert.False(Common.Validate(cnd, "100").Passed)
        Assert.False(Common.Validate(cnd, "99999999999").Passed)
    End Sub

    <Fact>
    Public Sub CriterionWithoutValueIsReportedInsteadOfSQL()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        ' No values are passed, so the criterion has none; SQL() then returns an empty string and
        ' raises QueryInvalidDefinition with a message that mentions the value.
        Dim query As cQuery = NewSampleQuery(NewSampleSchema(), "equals")
        Dim reported As QueryInvalidDefinitionEventArgs = Nothing
        AddHandler query.QueryInvalidDefinition, Sub(q As cQuery, ByRef e As QueryInvalidDefinitionEventArgs) reported = e

        Assert.Equal(String.Empty, query.SQL())
        Assert.NotNull(reported)
        Assert.Contains("value", reported.ToString())

        ' When invalid criteria are left out, a criterion with no field still leaves the FROM clause whole.
        CType(query.WhereConditions.ChildCondition(0), cCondition).ConditionValue(0) = "Smith"
        query.WhereConditions.NewCondition()
        ' IgnoreInvalidQueryElements is Shared, so it is reset in Finally; while it is on, the
        ' fieldless criterion is left out and the FROM join must still appear.
        cQuery.IgnoreInvalidQueryElements = True
        Try
            Assert.Matches("FROM\s+\(?\s*Customers INNER JOIN Orders", query.SQL())
        Finally
            cQuery.IgnoreInvalidQueryElements = False
        End Try
    End Sub

End Class
