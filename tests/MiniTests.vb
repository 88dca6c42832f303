Imports System.Windows.Forms
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Mini = Dalteno.SQLDesigner.WinUI.Mini
Imports Xunit

<Collection("Engine")>
Public Class MiniTests

    ''' <summary>Runs the action on the first open form of type T, other than the type left out, once the modal dialog shows.</summary>
    Friend Shared Sub WhenShown(Of T As Form)(ByVal action As Action(Of T), Optional ByVal leftOut As Type = Nothing)
        ' The timer polls every 100 ms on the UI thread, so its Tick still fires while a modal
        ' ShowDialog is pumping messages, and the action then runs inside that modal loop. Callers
        ' must arm it before the call that opens the dialog, because that call returns only once
        ' the action has closed the dialog.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' When leftOut is Nothing no form's type matches it, so the first open T is taken.
                ' A caller waiting for any Form passes the dialog already open, so that only the
                ' box shown over it is caught.
                Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(o) o.GetType IsNot leftOut)
                ' A form can be listed in OpenForms before it is visible. Waiting for Visible
                ' keeps the action from running before the dialog's own message loop has started.
                If f Is Nothing OrElse Not f.Visible Then Exit Sub
                ' The timer is stopped before the action runs, so a second dialog opened by the
                ' action cannot fire this handler again.
                timer.Stop()
                action(f)
            End Sub
        timer.Start()
    End Sub

    Friend Shared Sub Click(ByVal f As Form, ByVal button As String)
        ' Find searches all nested controls. Single throws when the name is missing or appears
        ' twice, so a renamed button fails the test at once.
        CType(f.Controls.Find(button, True).Single(), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Set by the QueryInvalidDefinition handler that PromptedQuery adds. xUnit makes a new
    ''' instance for each test, so it starts False every time.
    ''' </summary>
    Private _cancelled As Boolean

    Private Function PromptedQuery() As cQuery
        ' DatabaseEngineType is shared static state, which is why these classes share the Engine
        ' collection and do not run in parallel with each other.
        cSchema.DatabaseEngineType = DatabaseEngineTypes.MySQLDatabase
        Dim query As New cQuery(EngineTests.NewSampleSchema())
        Dim cnd As cCondition = query.WhereConditions.NewCondition()
        cnd.ComparisonField = query.Schema.FindFieldByName("Customers.Full Name", False)
        cnd.ComparisonTypeName = "equals"
        cnd.ValueSourceType = ValueSourceTypes.UserPrompt
        AddHandler query.QueryNeedsUserInput,
            Sub(q As cQuery, ByRef e As QueryUserInputEventArgs)
                e.Handled = True
                ' Display returns False when the user cancels, and that becomes e.Cancel; Handled
                ' tells the query this handler answered the prompt.
                e.Cancel = Not Mini.fUserPrompt.Display(e.ConditionGroup)
            End Sub
        AddHandler query.QueryInvalidDefinition, Sub(q As cQuery, ByRef e As QueryInvalidDefinitionEventArgs) _cancelled = e.PromptWasCancelled
        Return query
    End Function

    <Fact>
    Public Sub PromptedValueEndsInTheSQL()
        Dim query As cQuery = PromptedQuery()
        ' MaxChars 5 makes "Smithson" (8 characters) fail validation while "Smith" (5 characters)
        ' passes.
        query.Schema.FindFieldByName("Customers.Full Name", False).ValueEditorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue = "5"
        Dim message As String = Nothing, stayedOpen As Boolean
        ' query.SQL() below raises QueryNeedsUserInput, whose Display call shows the prompt
        ' modally; this timer is what fills it in while SQL() waits.
        WhenShown(Of Mini.fUserPrompt)(
            Sub(f)
                Dim editor As Control = CType(f.Controls.Find("pnl_Main", True).Single().Controls.OfType(Of Mini.uPromptValueEntry).Single().EditorControl(0), Control)
                ' A value that fails validation keeps the prompt open.
                editor.Text = "Smithson"
                ' Armed before the first OK click, so the validation message box that opens over
                ' the prompt is read and closed, letting PerformClick return.
                WhenShown(Of Form)(
                    Sub(box)
                        message = box.Text
                        box.Close()
                    End Sub, GetType(Mini.fUserPrompt))
                Click(f, "btn_OK")
                ' Read after the message box has closed; a failed validation must leave the prompt
                ' showing.
                stayedOpen = f.Visible
                editor.Text = "Smith"
                Click(f, "btn_OK")
            End Sub)

        Assert.Matches("WHERE[\s(]*Customers.`Full Name` = 'Smith'", query.SQL())
        Assert.False(_cancelled)
        Assert.Equal("Validation Error", message)
        Assert.True(stayedOpen)
    End Sub

    <Fact>
    Public Sub CancelReportsThePromptAsCancelled()
        Dim query As cQuery = PromptedQuery()
        WhenShown(Of Mini.fUserPrompt)(Sub(f) Click(f, "btn_Cancel"))

        ' A cancelled prompt yields an empty SQL string and raises QueryInvalidDefinition with
        ' PromptWasCancelled set.
        Assert.Equal(String.Empty, query.SQL())
        Assert.True(_cancelled)
    End Sub

    <Fact>
    Public Sub PromptSetupStoresThePromptTextOnTheCondition()
        Dim query As New cQuery(EngineTests.NewSampleSchema())
        Dim cnd As cCondition = query.WhereConditions.NewCondition()
        cnd.ValueSourceType = ValueSourceTypes.UserPrompt
        WhenShown(Of Mini.fUserPromptSetup)(
            Sub(f)
                f.Controls.Find("txt_Prompt", True).Single().Text = "Which customer?"
                Click(f, "btn_OK")
            End Sub)

        ' ShowForm runs modally; the timer armed above types the prompt text and clicks OK, which
        ' makes it return DialogResult.OK.
        Assert.Equal(DialogResult.OK, Mini.fUserPromptSetup.ShowForm(cnd.ValueSourceTitle))
        Assert.Equal("Which customer?", cnd.ValueSourceTitle)
    End Sub

End Class
