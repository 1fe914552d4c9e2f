''' <summary>
''' Uses the library as the inventory system's web pages would, on the example's data (data.sql),
''' and prints each result. The connection string comes from INVENTORY_ODBC, else this machine's
''' MariaDB.
''' </summary>
Module Program
    ''' <summary>
    ''' A single report object serves every ShowReport call below, so each call reuses it.
    ''' </summary>
    Private Report As New Cls_Report_Transfer_Receipt

    Sub Main()
        ' If(...) falls back to the local MariaDB string only when INVENTORY_ODBC is unset,
        ' meaning the lookup returns Nothing.
        Dim Conn As New OdbcConnection(If(Environment.GetEnvironmentVariable("INVENTORY_ODBC"), "Driver={MariaDB Unicode};Server=localhost;Database=inventory;User=inventory;Password=inventory;"))
        Dim Sql As New ClsSql
        ' Opened once here, the connection is shared by every search and report below and closed
        ' at the end.
        Conn.Open()
        Console.WriteLine("Year setting: " & Sql.SearchYearSetting(Conn))
        Show("Vendor groups", Sql.SearchVendorGroup(Conn, 1))
        ' Here the fifth argument 0 orders by code and the sixth argument 1 keeps codes that start
        ' with the text, as the title says.
        Show("Vendors whose code starts with V00, by code", Sql.SearchVendorByID(Conn, -1, 1, "V00", 0, 1))
        Show("Vendors whose name holds ""Market"", by name", Sql.SearchVendorByName(Conn, -1, 1, "Market", 1, 2))
        Show("Material groups", Sql.SearchMaterialGroup(Conn, 1))
        Show("Material departments", Sql.SearchMaterialDept(Conn, 1, "-1"))
        Show("Materials", Sql.SearchMaterials(Conn, 1, "-1", "-1"))
        Show("Inventories that staff 1 may open", Sql.SearchProLevelID(Conn, "1", "-1"))
        Console.WriteLine("Staff 1: " & Sql.SearchStaffName(Conn, "1"))

        Dim Cbo As New DropDownList
        ' Fills the list with VendorName as text and VendorID as value. It puts an All item with
        ' value -1 first and selects the vendor whose value is "2".
        Call New ClsFunction().AddDataTableIntoCbo(Sql.SearchVendor(Conn, -1, 1), Cbo, "VendorName", "VendorID", "2", True, ClsFunction._TypeList.Value)
        Console.WriteLine()
        Console.WriteLine("Vendor drop-down:")
        For Each Item As ListItem In Cbo.Items
            Console.WriteLine("  " & Item.Value & " " & Item.Text)
        Next
        Console.WriteLine("  selected: " & Cbo.SelectedItem.Text)

        ShowReport("Receipts by vendor", Cls_Report_Transfer_Receipt.Report_By_Type.ByVendor, Cls_Report_Transfer_Receipt.Report_Document.Receipt, False, Conn)
        ' This is the only report run with Sum set, so its rows are one per day rather than one
        ' per document line.
        ShowReport("Purchases by date, sums", Cls_Report_Transfer_Receipt.Report_By_Type.ByDate, Cls_Report_Transfer_Receipt.Report_Document.Perchase, True, Conn)
        ShowReport("Transfers in by document", Cls_Report_Transfer_Receipt.Report_By_Type.ByDocNo, Cls_Report_Transfer_Receipt.Report_Document.TransferIn, False, Conn)
        ShowReport("Transfers out by location", Cls_Report_Transfer_Receipt.Report_By_Type.ByLocation, Cls_Report_Transfer_Receipt.Report_Document.TransferOut, False, Conn)
        ShowReport("Adjustments by description", Cls_Report_Transfer_Receipt.Report_By_Type.ByDescription, Cls_Report_Transfer_Receipt.Report_Document.ReduceDecrease, False, Conn)

        Console.WriteLine()
        Console.WriteLine("Staff 99, who does not exist: """ & Sql.SearchStaffName(Conn, "99") & """")
        ' An explicit range with no documents shows the report on zero rows; the other calls take
        ' ShowReport's default range.
        ShowReport("Receipts by vendor in 2020, when there were no documents", Cls_Report_Transfer_Receipt.Report_By_Type.ByVendor, Cls_Report_Transfer_Receipt.Report_Document.Receipt, False, Conn, "01/01/2020", "31/12/2020")
        Conn.Close()
    End Sub

    Private Sub ShowReport(ByVal Title As String, ByVal By As Cls_Report_Transfer_Receipt.Report_By_Type, ByVal Kind As Cls_Report_Transfer_Receipt.Report_Document, ByVal Sum As Boolean, ByVal Conn As OdbcConnection,
                           Optional ByVal StartDate As String = "01/12/2026", Optional ByVal EndDate As String = "31/12/2026")
        Dim Result As New DataSet, StrErr As String = ""
        ' Inventory 1 (Main Store), every material and vendor, the default status.
        If Report.Prepare_Report(Conn, By, Kind, "-1", Sum, "ExampleBill", "ExampleLastCost", -1, -1, -1, -1, -1, -1, 1, "-1", StartDate, EndDate, StrErr, Result) Then
            ' Only the result's "Show" table is printed.
            Show(Title & ", " & StartDate & " to " & EndDate, Result.Tables("Show"))
        Else
            Console.WriteLine(Title & " failed: " & StrErr)
        End If
    End Sub

    Private Sub Show(ByVal Title As String, ByVal Dt As DataTable)
        Console.WriteLine()
        Console.WriteLine(Title & " (" & Dt.Rows.Count & " rows):")
        ' The column names are printed once as a header line, joined the same way as the rows.
        Console.WriteLine("  " & String.Join(" | ", Dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        For Each Row As DataRow In Dt.Rows
            ' ItemArray is joined as text, so a DBNull field prints as an empty slot between the
            ' bars.
            Console.WriteLine("  " & String.Join(" | ", Row.ItemArray))
        Next
    End Sub
End Module
