Imports System.Data
Imports System.Windows.Forms
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.WinUI
Imports Xunit

<Collection("Engine")>
Public Class WinUITests

    <Fact>
    Public Sub EveryPublicFormAndControlConstructs()
        Dim failures As New List(Of String)
        ' Walks every public type in the assembly that defines uQueryPanel.
        For Each t As Type In GetType(uQueryPanel).Assembly.GetExportedTypes()
            ' Skips abstract types, types that are not controls, and types without a public
            ' parameterless constructor.
            If t.IsAbstract OrElse Not GetType(Control).IsAssignableFrom(t) OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Try
                ' Each control is disposed at once, so handles or timers created by one type
                ' cannot affect the next.
                CType(Activator.CreateInstance(t), Control).Dispose()
            Catch ex As Exception
                ' Activator wraps a constructor's exception in TargetInvocationException, and
                ' GetBaseException recovers the constructor's own message. Failures are collected
                ' rather than thrown, so one run lists every type that fails.
                failures.Add(t.FullName & ": " & ex.GetBaseException.Message)
            End Try
        Next
        Assert.Empty(failures)
    End Sub

    ''' <summary>
    ''' criteria is ByRef so the caller gets the criteria panel back for opening editors; the
    ''' return-set panel stays reachable through query.ReturnSetGUI.
    ''' </summary>
    Private Shared Function BoundQuery(ByVal schema As cSchema, ByRef criteria As uQueryPanel) As cQuery
        criteria = New uQueryPanel With {.PanelMode = PanelModes.Criteria}
        Dim returnSet As New uQueryPanel With {.PanelMode = PanelModes.ReturnSet}
        Dim query As New cQuery(schema)
        ' Assigning the two panels binds them to the query, so conditions and return fields added
        ' later get rows in them, as the next test checks.
        query.CriteriaGUI = criteria
        query.ReturnSetGUI = returnSet
        Return query
    End Function

    <Fact>
    Public Sub PanelsShowARowPerConditionAndReturnField()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        Dim criteria As uQueryPanel = Nothing
        Dim query As cQuery = BoundQuery(EngineTests.NewSampleSchema(), criteria)
        Dim rf As cReturnField = query.ReturnFields.NewReturnField()
        query.ReturnFields.Add(rf)
        rf.FieldName = "Orders.Amount"
        query.WhereConditions.NewCondition().ComparisonField = query.Schema.FindFieldByName("Customers.Full Name", False)
        query.WhereConditions.NewCondition().ComparisonField = query.Schema.FindFieldByName("Orders.Amount", False)

        ' Each of the two NewCondition calls added one row to the where group's panel, and the
        ' single return field added one row.
        Assert.Equal(2, CType(query.WhereConditions.UIObject, uGroupBase).Rows.Count)
        Assert.Equal(1, CType(query.ReturnFields.UIObject, uGroupBase).Rows.Count)
    End Sub

    <Fact>
    Public Sub ValuesEnteredThroughTheChosenEditorsEndInTheSQL()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        ' A bare DataSet whose columns differ by type, so the editors chosen below differ: a text
        ' box for String, a date editor for Date, a list editor for "in list", and a yes/no editor
        ' for Boolean.
        Dim ds As New DataSet("Sample")
        Dim orders As DataTable = ds.Tables.Add("Orders")
        orders.Columns.Add("Customer", GetType(String))
        orders.Columns.Add("Placed", GetType(Date))
        orders.Columns.Add("Region", GetType(String))
        orders.Columns.Add("Paid", GetType(Boolean))
        ' Static state shared with other tests; it is set before the schema is built from the
        ' DataSet.
        cSchema.GlobalSettingsFilePath = EngineTests.GlobalSettingsFile
        Dim criteria As uQueryPanel = Nothing
        Dim query As cQuery = BoundQuery(New cSchema(ds, Nothing), criteria)
        Dim rf As cReturnField = query.ReturnFields.NewReturnField()
        query.ReturnFields.Add(rf)
        rf.FieldName = "Orders.Customer"

        Dim text As cCondition = NewCondition(query, "Orders.Customer", "equals")
        Dim textEditor As Control = OpenEditor(criteria, text)
        Assert.IsType(Of Editors.TextBoxEditor)(textEditor)
        textEditor.Text = "Smith"
        ' EndEdit returns True when the editor accepts its value and stores it on the condition.
        Assert.True(CType(textEditor, ICustomEditor).EndEdit())

        Dim placed As cCondition = NewCondition(query, "Orders.Placed", "greater than")
        Dim dateEditor As Control = OpenEditor(criteria, placed)
        Assert.IsType(Of Editors.DateEditor)(dateEditor)
        ' A date chosen on 5 March 2024 shows as '2024-03-05' in the SQL checked at the end.
        CType(dateEditor, DateTimePicker).Value = New Date(2024, 3, 5)
        Assert.True(CType(dateEditor, ICustomEditor).EndEdit())

        Dim region As cCondition = NewCondition(query, "Orders.Region", "in list")
        Dim listEditor As Control = OpenEditor(criteria, region)
        Assert.IsType(Of Editors.UserEnteredList)(listEditor)
        CType(listEditor, Editors.UserEnteredList).Value = New String() {"North", "West"}
        Assert.True(CType(listEditor, ICustomEditor).EndEdit())

        ' Escape on a yes/no value that was never set leaves it unset.
        Dim paid As cCondition = NewCondition(query, "Orders.Paid", "equals")
        Dim booleanEditor As Control = OpenEditor(criteria, paid)
        Assert.IsType(Of Editors.BooleanEditor)(booleanEditor)
        CType(booleanEditor, ICustomEditor).CancelEdit()
        ' Index 0 is the yes/no editor's unset entry.
        Assert.Equal(0, CType(booleanEditor, ComboBox).SelectedIndex)
        ' Removed so the unset yes/no condition plays no part in the SQL checked below.
        query.WhereConditions.DeleteCondition(paid)

        Dim sql As String = query.SQL()
        Assert.Contains("Orders.Customer = 'Smith'", sql)
        Assert.Contains("Orders.Placed > '2024-03-05'", sql)
        ' \s lets the SQL break lines around the IN list.
        Assert.Matches("Orders.Region IN\s+\(\s*'North', 'West'\s*\)", sql)
    End Sub

    <Fact>
    Public Sub ListPopupHandsTheTickedValuesOnAndEscapeKeepsTheOldOnes()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        Dim criteria As uQueryPanel = Nothing
        Dim query As cQuery = BoundQuery(EngineTests.NewSampleSchema(), criteria)
        Dim rf As cReturnField = query.ReturnFields.NewReturnField()
        query.ReturnFields.Add(rf)
        rf.FieldName = "Orders.Amount"
        ' DataTableList makes the editor ask the query for its options through
        ' QueryNeedsOptionsList, which the handler below answers.
        query.Schema.FindFieldByName("Customers.Full Name", False).ValueData.ValueDataType = ValueDataTypes.DataTableList
        Dim names As New DataTable
        names.Columns.Add("Name")
        For Each name As String In {"Ann", "Bob", "Cy"}
            names.Rows.Add(name)
        Next
        AddHandler query.QueryNeedsOptionsList,
            Sub(q As cQuery, ByRef e As QueryNeedsOptionListEventArgs)
                ' DefaultView is a live view of the table, so rows added after an editor opens
                ' still show in it; Name is both the stored value and the shown text.
                e.OptionsList = names.DefaultView
                e.ValueData.ValueDataValueID = "Name"
                e.ValueData.ValueDataValueDisp = "Name"
            End Sub
        ' The panel is placed on a shown form so the drop-down popup can open and host points can
        ' be turned into screen positions.
        Using host As New Form
            host.Controls.Add(criteria)
            host.Show()
            Dim cnd As cCondition = NewCondition(query, "Customers.Full Name", "in list")

            ' Both passes use the same condition: the first cancels and must store nothing, and
            ' the second commits the values the final SQL shows.
            For Each commit As Boolean In {False, True}
                Dim editor As Editors.MultiSelectListEditor = CType(OpenEditor(criteria, cnd), Editors.MultiSelectListEditor)
                ' Each pass opens a fresh editor, and Using disposes its popup at the end of the
                ' pass.
                Using popup As Form = editor.PopupControl
                    editor.ShowDropDown()
                    Dim list As CheckedListBox = popup.Controls.OfType(Of CheckedListBox).Single()
                    list.SetItemChecked(0, True)
                    ' Ticks Ann (index 0) and Cy (index 2) but not Bob, which gives IN ('Ann',
                    ' 'Cy') at the end.
                    list.SetItemChecked(2, True)
                    If commit Then
                        ' A click outside the popup closes it; the editor then ends the edit.
                        Cursor.Position = host.PointToScreen(New Drawing.Point(1, 1))
                        ' The popup is an IMessageFilter; calling PreFilterMessage directly feeds
                        ' it the message without any real input.
                        CType(popup, IMessageFilter).PreFilterMessage(Message.Create(host.Handle, &H201, IntPtr.Zero, IntPtr.Zero))
                        Assert.False(editor.IsDropDownShown)
                        Assert.True(editor.EndEdit())
                    Else
                        editor.HideDropDown()
                        editor.CancelEdit()
                        ' After a cancel the condition holds no values at all: Nothing, not an
                        ' empty list.
                        Assert.Null(cnd.ConditionValues)
                    End If
                End Using
            Next

            ' A null in the list serves as its blank entry, and a row added later shows in its place.
            names.Rows.Add(DBNull.Value)
            Dim singleValue As cCondition = NewCondition(query, "Customers.Full Name", "equals")
            Dim singleEditor As Editors.SingleSelectList = CType(OpenEditor(criteria, singleValue), Editors.SingleSelectList)
            names.Rows.Add("Dee")
            ' The DBNull row shows as an empty string, and "Dee", added after the editor opened,
            ' appears after it.
            Assert.Equal({"Ann", "Bob", "Cy", "", "Dee"}, singleEditor.Items.Cast(Of Editors.ComboBoxCustomDataSource.WrapperItem).Select(Function(i) i.Display))
            ' Removed so only the IN condition takes part in the SQL checked after the form
            ' closes.
            query.WhereConditions.DeleteCondition(singleValue)
        End Using
        Assert.Matches("`Full Name` IN\s+\(\s*'Ann', 'Cy'\s*\)", query.SQL())
    End Sub

    <Fact>
    Public Sub IntegerFieldsOfferAggregatesAndDateCriteriaTheEditorWithTime()
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        Dim ds As New DataSet("Sample")
        Dim orders As DataTable = ds.Tables.Add("Orders")
        orders.Columns.Add("OrderID", GetType(Integer))
        orders.Columns.Add("Placed", GetType(Date))
        cSchema.GlobalSettingsFilePath = EngineTests.GlobalSettingsFile
        Dim criteria As uQueryPanel = Nothing
        Dim query As cQuery = BoundQuery(New cSchema(ds, Nothing), criteria)
        ' The panels build these menus as the user opens a row's menu or a value link.
        Dim sumOffered As New List(Of Boolean)
        For Each name As String In {"Orders.Placed", "Orders.OrderID"}
            Dim rf As cReturnField = query.ReturnFields.NewReturnField()
            query.ReturnFields.Add(rf)
            rf.FieldName = name
            ' The aggregate menu is built through reflection for each return field in turn; Sum
            ' should be enabled only for the integer field.
            Dim aggregates As MenuItem = CType(CallFriend(query.ReturnSetGUI, "GetAggregateFunctionMenu", rf), MenuItem)
            sumOffered.Add(aggregates.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = "Sum").Enabled)
        Next
        ' The order follows the loop: Placed first, then OrderID.
        Assert.Equal({False, True}, sumOffered)

        CallFriend(criteria, "BuildValueMenu", NewCondition(query, "Orders.Placed", "equals"))
        ' BuildValueMenu filled the panel's non-public cm_Values menu, which is read here through
        ' reflection.
        Dim values As Menu = CType(criteria.GetType().GetProperty("cm_Values", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(criteria), Menu)
        Assert.Contains("Enter Value (with Time)", values.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))

        ' Cancelling the prompt text on a row whose value is a function keeps that function.
        Dim monthStart As cCondition = NewCondition(query, "Orders.Placed", "greater than")
        monthStart.ValueSourceType = ValueSourceTypes.FunctionResult
        monthStart.ValueSourceTitle = "thismonthstart"
        ' The value menu's owner is set to the function-valued row so that the click below applies
        ' to that row.
        CType(values, CommonUI.ContextMenuEx).Owner = CType(monthStart.UIObject, uRowBase)
        ' Armed before ValueClicked, which opens fUserPromptSetup modally and gets the Cancel
        ' click from the timer.
        MiniTests.WhenShown(Of fUserPromptSetup)(Sub(f) MiniTests.Click(f, "btn_Cancel"))
        ' Invokes the panel's value-click handler as if its Prompt item had been chosen.
        CallFriend(criteria, "ValueClicked", New CommonUI.ValueMenuItem("Prompt", ValueSourceTypes.UserPrompt), Nothing)
        Assert.Equal(ValueSourceTypes.FunctionResult, monthStart.ValueSourceType)
        Assert.Equal("thismonthstart", monthStart.ValueSourceTitle)
    End Sub

    Private Shared Function CallFriend(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' Looks only at non-public instance methods. A missing name gives Nothing and fails at
        ' Invoke, an overloaded name makes GetMethod throw, and Invoke wraps any exception the
        ' method throws.
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>Clicks the condition's first value link, as a user does, and returns the editor it opens.</summary>
    Private Shared Function OpenEditor(ByVal criteria As uQueryPanel, ByVal cnd As cCondition) As Control
        ' UIObject is the row the criteria panel built when the condition was added.
        Dim row As uCriteriaRow = CType(cnd.UIObject, uCriteriaRow)
        Dim link As LinkLabel = row.GetReferenceToFirstValueLabel()
        criteria.ActivateEditor(row, link, False)
        ' Single requires exactly one editor beside the link.
        Return link.Parent.Controls.OfType(Of ICustomEditor).Cast(Of Control).Single()
    End Function

    Private Shared Function NewCondition(ByVal query As cQuery, ByVal field As String, ByVal comparison As String) As cCondition
        ' NewCondition adds the condition to the where group, so the bound criteria panel already
        ' has a row for it when this returns.
        Dim cnd As cCondition = query.WhereConditions.NewCondition()
        cnd.ComparisonField = query.Schema.FindFieldByName(field, False)
        cnd.ComparisonTypeName = comparison
        Return cnd
    End Function

    <Fact>
    Public Sub PropertyGridShowsAndChangesASchemaField()
        Dim schema As cSchema = EngineTests.NewSampleSchema()
        Dim field As cField = schema.FindFieldByName("Customers.Full Name", False)
        ' FieldProperties exposes the bag's active engine object as properties the grid can show
        ' and edit.
        Dim bag As New cSchemaPropertyBag
        bag.ActiveEngineObject = field
        Dim grid As New PropertyGrid With {.SelectedObject = bag.FieldProperties}
        ' TypeDescriptor returns the same descriptors the grid uses, with their display names and
        ' read-only flags.
        Dim props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject)

        Assert.Equal("Full Name", props("FieldName").GetValue(grid.SelectedObject))
        Assert.Equal("Field Name", props("FieldName").DisplayName)
        Assert.True(props("FieldDataType").IsReadOnly)
        ' Setting a value through the descriptor writes straight to the cField, as the next assert
        ' shows.
        props("FieldDisplayName").SetValue(grid.SelectedObject, "Customer name")
        Assert.Equal("Customer name", field.DisplayName)

        ' The Editor Type dialog shows the mask page for plain text and clears an unticked case conversion.
        Dim caseConversion As cValueEditorData.cPropertyElement = field.ValueEditorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Case")
        ' Given a value first, so the test can see SaveProperties clear it.
        caseConversion.PropValue = "Upper"
        ' Value hands the dialog the field's editor data, and SaveProperties writes the dialog's
        ' state back into that same object.
        Using dialog As New fValueEditorSelect With {.Value = field.ValueEditorData}
            ' Choosing plain text is what should bring up the mask page.
            CType(dialog.Controls.Find("rad_Editor_PlainText", True).Single(), RadioButton).Checked = True
            Assert.Contains("tp_Mask", CType(dialog.Controls.Find("tab_Properties", True).Single(), TabControl).TabPages.Cast(Of TabPage).Select(Function(page) page.Name))
            CType(dialog.Controls.Find("ckb_Val_ConvertTo", True).Single(), CheckBox).Checked = False
            dialog.SaveProperties()
        End Using
        ' An unticked case conversion is saved as an empty string, not Nothing.
        Assert.Equal(String.Empty, caseConversion.PropValue)
    End Sub

End Class
