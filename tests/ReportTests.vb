''' <summary>
''' Tests Cls_Report_Transfer_Receipt.Prepare_Report against a database that Db.Load fills afresh at
''' the start of each database test. It reads back the "Report" table of field-named columns and the
''' "Show" table of display headers. The private Run helper supplies the December 2026 defaults and
''' fails the test with the returned error text. Column turns one Report column into an ordered
''' string array, so assertions check row order as well as content. The tests cover each document
''' kind and grouping, agreement between sum and detail modes, the filters, cost derivation, the
''' year setting, error reporting and the public header builders, which need no database.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Every Prepare_Report call in a test reuses this object; xUnit builds a new test class
    ''' instance per test, so a change to it lasts only for the current test.
    ''' </summary>
    Private Report As New Cls_Report_Transfer_Receipt

    ''' <summary>
    ''' Runs Prepare_Report over inventory 1 in December 2026, every material and vendor, the
    ''' default status, unless told otherwise, and asserts that it succeeded.
    ''' </summary>
    Private Function Run(ByVal Conn As OdbcConnection, ByVal By As Report_By_Type, ByVal Kind As Report_Document, Optional ByVal Sum As Boolean = False,
                         Optional ByVal Status As String = "-1", Optional ByVal Inventory As Integer = 1, Optional ByVal ToInventory As String = "-1",
                         Optional ByVal GroupMat As Integer = -1, Optional ByVal DeptMat As Integer = -1, Optional ByVal Mat As Integer = -1,
                         Optional ByVal GroupVendor As Integer = -1, Optional ByVal VendorShop As Integer = -1, Optional ByVal Vendor As Integer = -1,
                         Optional ByVal StartDate As String = "01/12/2026", Optional ByVal EndDate As String = "31/12/2026") As DataSet
        Dim Result As New DataSet, StrErr As String = ""
        ' Passing StrErr as the assertion message puts the database's error text in the test
        ' failure when Prepare_Report returns False.
        Assert.True(Report.Prepare_Report(Conn, By, Kind, Status, Sum, "TestBill", "TestLastCost", GroupMat, DeptMat, Mat, GroupVendor, VendorShop, Vendor,
                                          Inventory, ToInventory, StartDate, EndDate, StrErr, Result), StrErr)
        Return Result
    End Function

    ''' <summary>
    ''' Values are converted with CStr in row order, so comparing with an array literal checks
    ''' ordering too, and every column compares as text.
    ''' </summary>
    Private Shared Function Column(ByVal Result As DataSet, ByVal Name As String) As String()
        Return Result.Tables("Report").Rows.Cast(Of DataRow).Select(Function(Row) CStr(Row(Name))).ToArray()
    End Function

    <Fact>
    Sub Prepare_Report_ListsReceiptsByVendor()
        Using Conn = Db.Load()
            Dim Result As DataSet = Run(Conn, Report_By_Type.ByVendor, Report_Document.Receipt)
            ' Single fails unless exactly one receipt line falls in December 2026 for inventory 1.
            Dim Row As DataRow = Result.Tables("Report").Rows.Cast(Of DataRow).Single()
            Assert.Equal({"Market", "03/12/2026", "RC122569/000001", "INV-2", "M2", "Pork", "kg"},
                         {Row("VendorName"), Row("DocumentDate"), Row("DocumentNumber"), Row("InvoiceReference"), Row("MaterialCode"), Row("MaterialName"), Row("UnitName")})
            ' The figures must agree with each other: 3 kg at 130 gives 390 excluding VAT, 27.3 is
            ' 7% of 390, and 390 + 27.3 = 417.3.
            Assert.Equal({130D, 123.75D, 130D, 3D, 0D, 390D, 27.3D, 417.3D},
                         {"LastCostExcludeVAT", "AverageCost", "PricePerUnit", "Qty", "Discount", "TotalCostExcludeVAT", "VAT", "TotalCostIncludeVAT"}.Select(Function(Name) CDec(Row(Name))))
            Assert.Equal("late", Row("Remark"))
            ' Show holds display headers where Report keeps field names, yet Show also receives
            ' the data rows, as the next check reads a document number from it.
            Assert.Equal("Avg. Cost", Result.Tables("Show").Columns(8).ColumnName)
            Assert.Equal("RC122569/000001", Result.Tables("Show").Rows(0)("DocumentNumber"))
        End Using
    End Sub

    <Fact>
    Sub EachGrouping_LeadsWithItsColumnAndOrdersByIt()
        Using Conn = Db.Load()
            Dim Result As DataSet = Run(Conn, Report_By_Type.ByVendor, Report_Document.Perchase)
            ' Rows come out sorted on the grouping column, and the vendor whose name has a quote
            ' and a backslash must come back intact and sort after "Market".
            Assert.Equal({"Farm", "Farm", "Market", "O'Brien\Sons"}, Column(Result, "VendorName"))
            Result = Run(Conn, Report_By_Type.ByDocNo, Report_Document.Perchase)
            ' With the year setting the data leaves in place, document numbers carry "2569" rather
            ' than "2026"; the year-setting test shows the switch.
            Assert.Equal({"PO122569/000001", "PO122569/000001", "PO122569/000003", "PO122569/000012"}, Column(Result, "DocumentNumber"))
            Result = Run(Conn, Report_By_Type.ByDate, Report_Document.Perchase)
            Assert.Equal({"01/12/2026", "01/12/2026", "15/12/2026", "31/12/2026"}, Column(Result, "DocumentDate"))
            Result = Run(Conn, Report_By_Type.ByDescription, Report_Document.Perchase)
            Assert.Equal({"Chicken", "Orange juice", "Pork", "Rice"}, Column(Result, "MaterialName"))
            Result = Run(Conn, Report_By_Type.ByLocation, Report_Document.TransferOut)
            ' With the location grouping, the leading column is the destination rather than a
            ' vendor or a document.
            Assert.Equal({"Bar", "Kitchen"}, Column(Result, "To Location"))
            Assert.Equal("To Location", Result.Tables("Show").Columns(0).ColumnName)
        End Using
    End Sub

    <Fact>
    Sub EachDocumentKind_FillsItsOwnColumns()
        Using Conn = Db.Load()
            Dim Result As DataSet = Run(Conn, Report_By_Type.ByDocNo, Report_Document.ReceivFromPO)
            Assert.Equal({"RP122569/000001"}, Column(Result, "DocumentNumber"))
            Assert.Equal({"INV-1"}, Column(Result, "InvoiceReference"))
            Result = Run(Conn, Report_By_Type.ByDocNo, Report_Document.TransferOut)
            Assert.Equal({"TO122569/000001", "TO122569/000002"}, Column(Result, "DocumentNumber"))
            ' Ordered by document number, Kitchen comes first, whereas the location grouping above
            ' lists Bar first.
            Assert.Equal({"Kitchen", "Bar"}, Column(Result, "To Location"))
            Result = Run(Conn, Report_By_Type.ByDate, Report_Document.TransferIn)
            Assert.Equal({"TI122569/000001"}, Column(Result, "DocumentNumber"))
            Assert.Equal({"TO122569/000007"}, Column(Result, "ReferenceDocumentNumber"))
            Assert.Equal({"Kitchen"}, Column(Result, "From Location"))
            Assert.Equal({"0.00"}, Column(Result, "Vat."))
            Result = Run(Conn, Report_By_Type.ByDocNo, Report_Document.ReduceDecrease)
            Assert.Equal({"AA122569/000001", "AR122569/000001"}, Column(Result, "DocumentNumber"))
            ' A single ReduceDecrease run returns both adjust-add and adjust-reduce documents, and
            ' DocumentTypeName tells them apart.
            Assert.Equal({"Adjust Add", "Adjust Reduce"}, Column(Result, "DocumentTypeName"))
        End Using
    End Sub

    <Fact>
    Sub EveryKindAndGrouping_SumsAgreeWithTheDetailRows()
        ' Each kind maps to its expected detail row count and total quantity, for example four
        ' purchase lines totalling 25; the row count widens to Decimal so the pair compares with
        ' this array.
        Dim Lines As New Dictionary(Of Report_Document, Decimal()) From {
            {Report_Document.Perchase, {4, 25}}, {Report_Document.ReceivFromPO, {1, 10}}, {Report_Document.Receipt, {1, 3}},
            {Report_Document.TransferIn, {1, 1}}, {Report_Document.TransferOut, {2, 5}}, {Report_Document.ReduceDecrease, {2, 3}}}
        Using Conn = Db.Load()
            For Each Kind As Report_Document In Lines.Keys
                ' Looping over every Report_By_Type value means that a grouping added to the enum
                ' is checked without editing the test.
                For Each By As Report_By_Type In [Enum].GetValues(GetType(Report_By_Type))
                    Dim Detail As DataTable = Run(Conn, By, Kind).Tables("Report")
                    Dim Sums As DataTable = Run(Conn, By, Kind, Sum:=True).Tables("Report")
                    ' Detail layouts name the quantity column either "Qty" or "Qty.", while the
                    ' sum tables are read as "Qty" below.
                    Dim Qty As String = If(Detail.Columns.Contains("Qty"), "Qty", "Qty.")
                    ' Grouping must not change which lines are reported, so every grouping must
                    ' give the same count and total for a kind.
                    Assert.Equal(Lines(Kind), {Detail.Rows.Count, Detail.Rows.Cast(Of DataRow).Sum(Function(Row) CDec(Row(Qty)))})
                    ' For the location grouping, the sums table only has to have as many rows as
                    ' the detail table.
                    If By = Report_By_Type.ByLocation Then
                        Assert.Equal(Detail.Rows.Count, Sums.Rows.Count)
                        Continue For
                    End If
                    ' The sums table leads with its grouping column, and the detail table must
                    ' have a column of the same name for the grouping below to work.
                    Dim Key As String = Sums.Columns(0).ColumnName
                    Dim Groups = Detail.Rows.Cast(Of DataRow).GroupBy(Function(Row) CStr(Row(Key))).ToArray()
                    ' Sums.DataSet is the result whose Report table is Sums, so Column reads the
                    ' sum keys. Sorting both sides requires one sum row per distinct key and no
                    ' others, whatever order each table uses.
                    Assert.Equal(Groups.Select(Function(Group) Group.Key).Distinct().OrderBy(Function(Name) Name), Column(Sums.DataSet, Key).OrderBy(Function(Name) Name))
                    For Each Group In Groups
                        Dim Row As DataRow = Sums.Rows.Cast(Of DataRow).Single(Function(SumRow) CStr(SumRow(Key)) = Group.Key)
                        Assert.Equal(Group.Sum(Function(Line) CDec(Line(Qty))), CDec(Row("Qty")))
                        Assert.Equal(Group.Sum(Function(Line) CDec(Line("TotalCostIncludeVAT"))), CDec(Row("TotalCostIncludeVAT")))
                    Next
                Next
            Next
        End Using
    End Sub

    <Fact>
    Sub Filters_SelectByStatusDateInventoryMaterialVendorAndOtherInventory()
        Using Conn = Db.Load()
            ' Status "1" picks a purchase that the default status leaves out.
            Assert.Equal({"PO122569/000004"}, Column(Run(Conn, Report_By_Type.ByDocNo, Report_Document.Perchase, Status:="1"), "DocumentNumber"))
            Report.Status = "1"
            ' An empty status argument is expected to fall back to the object's own Status, so
            ' this still yields only PO122569/000004.
            Assert.Equal({"PO122569/000004"}, Column(Run(Conn, Report_By_Type.ByDocNo, Report_Document.Perchase, Status:=""), "DocumentNumber"))
            ' A fresh object clears that Status, so the remaining filters run with the default.
            Report = New Cls_Report_Transfer_Receipt

            ' Both ends of the date range are inclusive: 2 to 30 December drops the documents
            ' dated 1 and 31 December, and a one-day range in November still finds its document.
            Assert.Equal({"PO122569/000003"}, Column(Run(Conn, Report_By_Type.ByDocNo, Report_Document.Perchase, StartDate:="02/12/2026", EndDate:="30/12/2026"), "DocumentNumber"))
            Assert.Equal({"PO112569/000005"}, Column(Run(Conn, Report_By_Type.ByDocNo, Report_Document.Perchase, StartDate:="30/11/2026", EndDate:="30/11/2026"), "DocumentNumber"))
            Assert.Equal({"Chicken"}, Column(Run(Conn, Report_By_Type.ByDocNo, Report_Document.Perchase, Inventory:=2), "MaterialName"))

            ' Material 2 within department 2 leaves Pork. The next two checks show that a
            ' department takes precedence over a group, because group 2 alone gives Orange juice
            ' but department 1 with group 2 gives Chicken and Pork.
            Assert.Equal({"Pork"}, Column(Run(Conn, Report_By_Type.ByDescription, Report_Document.Perchase, Mat:=2, DeptMat:=2), "MaterialName"))
            Assert.Equal({"Chicken", "Pork"}, Column(Run(Conn, Report_By_Type.ByDescription, Report_Document.Perchase, DeptMat:=1, GroupMat:=2), "MaterialName"))
            Assert.Equal({"Orange juice"}, Column(Run(Conn, Report_By_Type.ByDescription, Report_Document.Perchase, GroupMat:=2), "MaterialName"))

            Assert.Equal({"Farm", "Farm"}, Column(Run(Conn, Report_By_Type.ByVendor, Report_Document.Perchase, Vendor:=1), "VendorName"))
            Assert.Equal({"O'Brien\Sons"}, Column(Run(Conn, Report_By_Type.ByVendor, Report_Document.Perchase, GroupVendor:=2), "VendorName"))
            ' Vendor shop 1 covers Farm and Market but not O'Brien\Sons.
            Assert.Equal({"Farm", "Farm", "Market"}, Column(Run(Conn, Report_By_Type.ByVendor, Report_Document.Perchase, VendorShop:=1), "VendorName"))

            ' The destination inventory is passed as a string, and "4" limits transfers out to the
            ' Bar destination.
            Assert.Equal({"Bar"}, Column(Run(Conn, Report_By_Type.ByLocation, Report_Document.TransferOut, ToInventory:="4"), "To Location"))
        End Using
    End Sub

    <Fact>
    Sub NumbersFollowTheYearSettingAndCostsTakeThePurchasesUpToTheEnd()
        Using Conn = Db.Load()
            Dim Result As DataSet = Run(Conn, Report_By_Type.ByDescription, Report_Document.Perchase)
            ' Row 0 is Chicken because the description grouping sorts by material name.
            Dim Chicken As DataRow = Result.Tables("Report").Rows(0)
            Assert.Equal(90D, CDec(Chicken("LastCostExcludeVAT")))
            ' Average cost here is spend over quantity up to EndDate, 1820 over 22 units. Both
            ' sides are rounded to four places because the division does not terminate.
            Assert.Equal(Math.Round(1820D / 22D, 4), Math.Round(CDec(Chicken("AverageCost")), 4))
            Assert.Equal(875D, CDec(Result.Tables("Report").Rows(3)("AverageCost")))
            ' Ending on 1 December leaves 920 over 12 units and a last cost of 80. The later
            ' purchases therefore add 900 for 10 units, which matches the last cost of 90 above.
            Chicken = Run(Conn, Report_By_Type.ByDescription, Report_Document.Perchase, EndDate:="01/12/2026").Tables("Report").Rows(0)
            Assert.Equal(80D, CDec(Chicken("LastCostExcludeVAT")))
            Assert.Equal(Math.Round(920D / 12D, 4), Math.Round(CDec(Chicken("AverageCost")), 4))

            ' The change goes straight through the connection, so the next run sees it, and both
            ' the document and its referenced transfer switch to the "2026" form.
            Db.Run(Conn, "update Property set YearSetting=0")
            Result = Run(Conn, Report_By_Type.ByDocNo, Report_Document.TransferIn)
            Assert.Equal({"TI122026/000001"}, Column(Result, "DocumentNumber"))
            Assert.Equal({"TO122026/000007"}, Column(Result, "ReferenceDocumentNumber"))
        End Using
    End Sub

    <Fact>
    Sub Prepare_Report_ReturnsFalseWithTheMessageWhenTheDatabaseFails()
        Using Conn = Db.Load()
            Dim Result As New DataSet, StrErr As String = ""
            ' Replacing the "TestBill" argument with "no such" makes the database reject the
            ' statement. Prepare_Report must then return False with the driver's message in StrErr
            ' instead of throwing.
            Assert.False(Report.Prepare_Report(Conn, Report_By_Type.ByVendor, Report_Document.Receipt, "-1", False, "no such", "TestLastCost",
                                               -1, -1, -1, -1, -1, -1, 1, "-1", "01/12/2026", "31/12/2026", StrErr, Result))
            Assert.Contains("syntax", StrErr)
        End Using
    End Sub

    <Fact>
    Sub PublicHeaders_LayOutACallersOwnTables()
        ' Header builders only lay out tables, so this test needs no connection.
        Dim Result As New DataSet
        Report.AddHeader_ByDocNo(Result, Report_Document.TransferIn)
        ' On an empty DataSet, AddHeader_ByDocNo adds a "Show" table and then a "Report" table.
        Assert.Equal({"Show", "Report"}, Result.Tables.Cast(Of DataTable).Select(Function(Dt) Dt.TableName))
        Assert.Equal({"DocumentNumber", "ReferenceDocumentNumber"}, Result.Tables("Report").Columns.Cast(Of DataColumn).Take(2).Select(Function(C) C.ColumnName))
        Report.AddHeader_ByVendor(Result)
        ' After the vendor builder runs on the same DataSet, Show has 16 columns, and at index 12
        ' Report holds the field name where Show holds the display header.
        Assert.Equal(16, Result.Tables("Show").Columns.Count)
        Assert.Equal("TotalCostExcludeVAT", Result.Tables("Report").Columns(12).ColumnName)
        Assert.Equal("TotalCost(Exc.Vat)", Result.Tables("Show").Columns(12).ColumnName)
        Report.AddHeader_ByLocation(Result, Report_Document.TransferOut)
        Assert.Equal("To Location", Result.Tables("Report").Columns(0).ColumnName)
        Report.AddHeader_ByDescription(Result, Report_Document.ReduceDecrease)
        Assert.Equal("DocumentTypeName", Result.Tables("Report").Columns(3).ColumnName)

        Dim Sums As New DataTable
        ' Sum header builders take a DataTable. The Boolean chooses a Decimal or a String "Total"
        ' column, and each call puts its own grouping column first.
        Report.AddHeaderSum_ByVendor(Sums, True)
        Assert.Equal({"Vendor", "Total"}, Sums.Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName))
        Assert.Equal(GetType(Decimal), Sums.Columns("Total").DataType)
        Report.AddHeaderSum_ByDocNO(Sums, False)
        Assert.Equal("DocumentNumber", Sums.Columns(0).ColumnName)
        Assert.Equal(GetType(String), Sums.Columns("Total").DataType)
        Report.AddHeaderSum_ByLocation(Sums, True)
        Assert.Equal("Location", Sums.Columns(0).ColumnName)
        Report.AddHeaderSum_ByDescription(Sums, True)
        Assert.Equal("Description", Sums.Columns(0).ColumnName)
    End Sub
End Class
