Imports System.IO
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports MyWebControls
Imports MyEnumTools.EnumSQL

''' <summary>
''' Tests drive the data controls, buttons and repeater outside a live page. Two helpers raise
''' protected lifecycle methods by reflection and render a control to a string. Each test builds
''' fresh controls, sets properties, fires Init or PreRender where the behaviour needs it, then
''' checks rendered HTML, view state or GetValue results. The data-control tests loop over one list
''' of seven controls, typed as Object so members not declared on Control can be set late-bound.
''' </summary>
Public Class ControlsTests

    ''' <summary>Raises a control's Init or PreRender as the page would, through OnInit or OnPreRender.</summary>
    Private Shared Sub Fire(ByVal ctl As Control, ByVal method As String)
        ' OnInit and OnPreRender are protected on Control, so they are found with NonPublic
        ' binding flags and invoked with EventArgs.Empty as their only argument.
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Writes the control's markup into an in-memory StringWriter so that assertions can search the
    ''' HTML as text.
    ''' </summary>
    Private Shared Function Render(ByVal ctl As Control) As String
        Dim sw As New StringWriter()
        ctl.RenderControl(New HtmlTextWriter(sw))
        Return sw.ToString()
    End Function

    ''' <summary>
    ''' Builds new instances on every call, so state set in one test never carries into another.
    ''' </summary>
    Private Shared Function DataControls() As Control()
        Return New Control() {New MyTextBox(), New MyInputText(), New MyInputHidden(), New MyLabel(),
                              New MyCheckBox(), New MyDropDownList(), New MyListBox()}
    End Function

    <Fact>
    Public Sub EachDataControlRendersItsTagsAtPreRender()
        For Each ctl As Object In DataControls()
            ctl.MyName = "Name"
            ctl.DBTableName = "Customer"
            Fire(ctl, "OnPreRender")
            Dim html As String = Render(ctl)
            ' DBFieldName is never set, so the attribute is expected with an empty value.
            Assert.Contains("DBFieldName=""""", html)
            Assert.Contains("MyName=""Name""", html)
            Assert.Contains("DBTableName=""Customer""", html)
        Next
    End Sub

    <Fact>
    Public Sub EachDataControlKeepsTypeAndFilterUnrendered()
        ' ViewState is protected, so it is read through reflection to see the keys that WhereText
        ' and WhereOperator are kept under.
        Dim viewStateOf As PropertyInfo = GetType(Control).GetProperty("ViewState", BindingFlags.Instance Or BindingFlags.NonPublic)
        For Each ctl As Object In DataControls()
            Assert.Equal(SqlDbType.VarChar, ctl.DBFieldDataType)
            Assert.Equal(WhereOperatorType.Equal, ctl.WhereOperator)
            ctl.DBFieldDataType = SqlDbType.Int
            ctl.WhereText = "42"
            ' EQ has the same value as Equal, so this sets the default again; the view-state check
            ' below still needs an entry under MyWhereOperator.
            ctl.WhereOperator = WhereOperatorType.EQ
            Dim vs As StateBag = viewStateOf.GetValue(ctl)
            Assert.Equal("42", vs("MyWhereText"))
            Assert.Equal(WhereOperatorType.EQ, vs("MyWhereOperator"))
            Assert.Equal(SqlDbType.Int, ctl.DBFieldDataType)
            Fire(ctl, "OnPreRender")
            ' The filter value must stay out of the rendered HTML, yet remain readable from the
            ' property afterwards.
            Assert.DoesNotContain("42", Render(ctl))
            Assert.Equal("42", ctl.WhereText)
        Next
    End Sub

    <Fact>
    Public Sub EachDataControlGivesItsValue()
        Dim dropDown As New MyDropDownList()
        dropDown.Items.Add("A")
        dropDown.Items.Add("B")
        dropDown.SelectedIndex = 1
        Dim listBox As New MyListBox()
        For Each v As String In {"3", "5", "7"}
            listBox.Items.Add(v)
        Next
        listBox.Items(0).Selected = True
        listBox.Items(2).Selected = True
        Dim controls As IMyControls() = {New MyTextBox() With {.Text = "Wang"}, New MyInputText() With {.Value = "in"},
            New MyInputHidden() With {.Value = "7"}, New MyLabel() With {.Text = "lbl"},
            New MyCheckBox() With {.Checked = True}, dropDown, listBox}
        ' A checked box gives "1", the drop-down gives its selected item "B", and the list box
        ' joins its selected values 3 and 7 with a comma, leaving out 5.
        Assert.Equal({"Wang", "in", "7", "lbl", "1", "B", "3,7"}, Array.ConvertAll(controls, Function(c) c.GetValue()))
    End Sub

    <Fact>
    Public Sub EmptyChoicesGiveZeroOrNothing()
        Assert.Equal("0", New MyCheckBox().GetValue())
        Dim listBox As New MyListBox()
        listBox.Items.Add("3")
        Assert.Equal("", listBox.GetValue())
    End Sub

    <Fact>
    Public Sub DropDownAddsAMissingValueOnceAndReusesAMatch()
        Dim dropDown As New MyDropDownList()
        dropDown.Items.Add(New ListItem("One", "1"))
        dropDown.Items.Add(New ListItem("Two", "2"))
        ' The first set adds an item "9" and selects it; the second finds that item, so the count
        ' is 3, not 4. Setting "2" then matches an existing item and adds nothing.
        dropDown.SelectedValue = "9"
        dropDown.SelectedValue = "9"
        Assert.Equal(3, dropDown.Items.Count)
        Assert.Equal("9", dropDown.Items(2).Text)
        Assert.Equal("9", dropDown.GetValue())
        dropDown.SelectedValue = "2"
        Assert.Equal(3, dropDown.Items.Count)
        Assert.Equal("Two", dropDown.SelectedItem.Text)
    End Sub

    <Fact>
    Public Sub DeleteButtonAsksTwiceAtInit()
        Dim button As New MyButtonDel()
        Fire(button, "OnInit")
        Assert.Equal("刪除", button.Text)
        ' The second confirm runs only if the first is accepted; refusing either one returns
        ' false, which cancels the postback.
        Assert.Equal("if(confirm('是否確定刪除本筆資料?')){return confirm('確定要永久刪除本筆資料?');} else {return false;}", button.Attributes("onclick"))
    End Sub

    <Fact>
    Public Sub ConfirmButtonAsksOnceOrTwice()
        Dim once As New MyButtonConfirm() With {.ConfirmMessage1 = "Save?"}
        Fire(once, "OnInit")
        ' With only ConfirmMessage1 the accepted branch returns true; with a second message it
        ' returns that confirm's answer.
        Assert.Equal("if (confirm('Save?')) { return true } else {return false; }", once.Attributes("onclick"))
        Dim twice As New MyButtonConfirm() With {.ConfirmMessage1 = "Save?", .ConfirmMessage2 = "Sure?"}
        Fire(twice, "OnInit")
        Assert.Equal("if (confirm('Save?')) { return confirm('Sure?');} else {return false; }", twice.Attributes("onclick"))
    End Sub

    Private Class ItemTemplate
        Implements ITemplate
        Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
            Dim item As New Literal()
            ' Each item renders its bound string followed by a semicolon, so two items render as
            ' "a=1;b=2;".
            AddHandler item.DataBinding, Sub(s, e) item.Text = DataBinder.Eval(container, "DataItem") & ";"
            container.Controls.Add(item)
        End Sub
    End Class

    <Fact>
    Public Sub ButtonAndRepeaterWorkAsTheirBases()
        Assert.Contains("type=""submit""", Render(New MyButton() With {.Text = "Go"}))
        Dim repeater As New MyRepeater() With {.ItemTemplate = New ItemTemplate(), .DataSource = {"a=1", "b=2"}}
        repeater.DataBind()
        Assert.Equal("a=1;b=2;", Render(repeater))
    End Sub
End Class
