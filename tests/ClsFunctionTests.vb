''' <summary>
''' Checks ClsFunction's helpers on small tables and controls built in memory, asserting the exact
''' text produced.
''' </summary>
Public Class ClsFunctionTests
    Private Func As New ClsFunction

    ''' <summary>
    ''' Three rows with IDs 10, 20 and 30, each with its own name.
    ''' </summary>
    Private Shared Function Items() As DataTable
        Dim Dt As New DataTable
        Dt.Columns.Add("ID")
        Dt.Columns.Add("Name")
        Dt.Rows.Add("10", "Item 1")
        Dt.Rows.Add("20", "Item 2")
        Dt.Rows.Add("30", "Item 3")
        Return Dt
    End Function

    <Fact>
    Sub AddDataTableIntoCbo_PutsAllFirstAndSelectsByValueOrByIndex()
        Dim Cbo As New DropDownList
        Func.AddDataTableIntoCbo(Items(), Cbo, "Name", "ID", "20", True, ClsFunction._TypeList.Value)
        Assert.Equal({"-1", "10", "20", "30"}, Cbo.Items.Cast(Of ListItem).Select(Function(Item) Item.Value))
        Assert.Equal("--  All --", Cbo.Items(0).Text)
        Assert.Equal("Item 2", Cbo.SelectedItem.Text)

        ' Refilling the same list leaves three items, so the earlier All item and rows are
        ' cleared. Index mode counts from zero, so "2" selects Item 3.
        Func.AddDataTableIntoCbo(Items(), Cbo, "Name", "ID", "2", False, ClsFunction._TypeList.Index)
        Assert.Equal(3, Cbo.Items.Count)
        Assert.Equal("Item 3", Cbo.SelectedItem.Text)

        Cbo = New DropDownList
        ' With the text and value fields swapped, the names become the values and Value mode
        ' matches "Item 1".
        Func.AddDataTableIntoCbo(Items(), Cbo, "ID", "Name", "Item 1", False, ClsFunction._TypeList.Value)
        Assert.Equal("Item 1", Cbo.SelectedValue)
    End Sub

    <Fact>
    Sub AddFieldDataInCbo_InsertsAtItsPosition()
        Dim Cbo As New DropDownList
        Func.AddDataTableIntoCbo(Items(), Cbo, "Name", "ID", "2", False)
        ' The item is inserted at index 1, after Item 1, and the selection stays on index 0.
        Func.AddFieldDataInCbo(Cbo, "New", "99", 1, True)
        Assert.Equal({"10", "99", "20", "30"}, Cbo.Items.Cast(Of ListItem).Select(Function(Item) Item.Value))
        Assert.Equal("New", Cbo.Items(1).Text)
        Assert.Equal(0, Cbo.SelectedIndex)
    End Sub

    <Fact>
    Sub CheckNull_TurnsNullsIntoEmptyOrZeroAndFormatsTableNumbers()
        Dim Dt As New DataTable
        Dt.Columns.Add("Number", GetType(Decimal))
        Dt.Columns.Add("Text")
        Dt.Rows.Add(1234.5D, "abc")
        Dt.Rows.Add(DBNull.Value, DBNull.Value)
        ' The table overload formats a number with a thousands separator and two decimals, while
        ' the row overload gives the plain value. The object overload returns a Decimal, and 0 for
        ' DBNull.
        Assert.Equal("1,234.50", Func.CheckNull(Dt, 0, "Number"))
        Assert.Equal("abc", Func.CheckNull(Dt, 0, "Text"))
        Assert.Equal("", Func.CheckNull(Dt, 1, "Number"))
        Assert.Equal("1234.5", Func.CheckNull(Dt.Rows(0), "Number"))
        Assert.Equal("", Func.CheckNull(Dt.Rows(1), "Text"))
        Assert.Equal(12.5D, Func.CheckNull(CObj("12.5")))
        Assert.Equal(0D, Func.CheckNull(DBNull.Value))
        Assert.Equal("abc", Func.CheckNull1(Dt, "0", "Text"))
        Assert.Equal("", Func.CheckNull1(Dt, "1", "Number"))
    End Sub

    <Fact>
    Sub Check_For_Insert_DoublesSingleQuotes()
        Assert.Equal("O''Brien''s", ClsFunction.Check_For_Insert("O'Brien's"))
    End Sub

    <Fact>
    Sub CheckDate_ShiftsBuddhistYearsAbove2500()
        ' Years above 2500 lose 543, and the result is written as month / day / year; 2500 itself
        ' is kept.
        Assert.Equal("03 / 07 / 2024", Func.CheckDate(New Date(2567, 3, 7)))
        Assert.Equal("12 / 25 / 1958", Func.CheckDate(New Date(2501, 12, 25)))
        Assert.Equal("01 / 02 / 2500", Func.CheckDate(New Date(2500, 1, 2)))
    End Sub

    <Fact>
    Sub MessageBox_RegistersItsScriptOnThePage()
        Dim Page As New System.Web.UI.Page
        Func.MessageBox("Saved", Page)
        Assert.True(Page.ClientScript.IsClientScriptBlockRegistered("OnLoad"))

        Dim Recorder As New ScriptRecorder
        Func.MessageBox("It's <b>done</b>" & vbCrLf & "</SCRIPT>", Recorder)
        ' The prefix <SCRIPT>alert(' is 15 characters and the suffix ');</SCRIPT> is 12, so this
        ' cuts out the message text alone.
        Dim Text As String = Recorder.Script.Substring(15, Recorder.Script.Length - 27)
        Assert.Equal("<SCRIPT>alert('" & Text & "');</SCRIPT>", Recorder.Script)
        ' The message must reach the script without quotes, angle brackets or line breaks, so it
        ' cannot close the string or the script block.
        Assert.Equal(-1, Text.IndexOfAny({"'"c, "<"c, ">"c, ChrW(13), ChrW(10)}))
    End Sub

    ''' <summary>Takes the script block that MessageBox registers, as a page does.</summary>
    Public Class ScriptRecorder
        Public Script As String
        Public Sub RegisterClientScriptBlock(ByVal Key As String, ByVal Script As String)
            Me.Script = Script
        End Sub
    End Class
End Class
