Imports System.IO
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.WinUI.Mini

''' <summary>
''' Builds a query whose criterion is prompted for, asks for its value with fUserPrompt and
''' prints the SQL that comes back.
''' </summary>
Module Program
    ''' <summary>
    ''' The global settings path and database engine type are static. They are set here, before any
    ''' schema or query is built.
    ''' </summary>
    Sub Main()
        cSchema.GlobalSettingsFilePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SQLDesigner.gxml")
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase

        ' The in-memory DataSet supplies the schema: table Customers, with columns CustomerID and
        ' Name.
        Dim ds As New DataSet("Shop")
        Dim customers As DataTable = ds.Tables.Add("Customers")
        customers.Columns.Add("CustomerID", GetType(Integer))
        customers.Columns.Add("Name", GetType(String))
        Dim query As New cQuery(New cSchema(ds, Nothing))

        Dim field As cReturnField = query.ReturnFields.NewReturnField()
        query.ReturnFields.Add(field)
        field.FieldName = "Customers.CustomerID"

        Dim criterion As cCondition = query.WhereConditions.NewCondition()
        criterion.ComparisonField = query.Schema.FindFieldByName("Customers.Name", False)
        criterion.ComparisonTypeName = "equals"
        ' This criterion has no fixed value; the value comes from the QueryNeedsUserInput handler
        ' below, with ValueSourceTitle as the prompt text.
        criterion.ValueSourceType = ValueSourceTypes.UserPrompt
        criterion.ValueSourceTitle = "Customer name:"

        AddHandler query.QueryNeedsUserInput,
            Sub(q As cQuery, ByRef e As QueryUserInputEventArgs)
                ' Handled marks the prompt as done here. Cancel is True when fUserPrompt.Display
                ' returns False for the condition group.
                e.Handled = True
                e.Cancel = Not fUserPrompt.Display(e.ConditionGroup)
            End Sub
        AddHandler query.QueryInvalidDefinition,
            Sub(q As cQuery, ByRef e As QueryInvalidDefinitionEventArgs)
                ' Prints a cancel message when PromptWasCancelled is set; otherwise it prints the
                ' event's text.
                Console.WriteLine(If(e.PromptWasCancelled, "The prompt was cancelled.", e.ToString))
            End Sub

        ' Both handlers are attached before SQL() is called, since the query raises them while it
        ' builds the SQL.
        Console.WriteLine(query.SQL())
    End Sub
End Module
