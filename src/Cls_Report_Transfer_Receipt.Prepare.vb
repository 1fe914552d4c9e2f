Partial Public Class Cls_Report_Transfer_Receipt

    ''' <summary>
    ''' Groups the report by vendor: rows are ordered by vendor name, and with Select_Sum each row
    ''' adds up one VendorID's lines under its VendorName. Like every Prepare_ method here, it
    ''' returns True on every path and never writes StrErr, so a failing statement reaches the
    ''' caller as an exception from Select_Report.
    ''' </summary>
    Private Function Prepare_ByVendor(ByVal Conn As OdbcConnection, ByVal Report_By As Report_By_Type, ByVal Report_Type As Report_Document, ByVal ViewReportStatus As String, ByVal Select_Sum As Boolean, _
                                     ByVal BilleHeadTableName As String, ByVal LastCostHeadTableName As String, _
                                     ByVal GroupMatID As Integer, ByVal DeptMatID As Integer, ByVal MatID As Integer, _
                                     ByVal GroupVendorId As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevelID As String, _
                                     ByVal Dtstart As DateTime, ByVal Dtend As DateTime, ByRef StrErr As String, ByRef ReturnDataSet As DataSet) As Boolean
        ' Key, Group and Order are spliced into the SQL as written. They must therefore be valid
        ' expressions over the aliases b (the header work table) and m (Materials).
        Dim Dt As DataTable = Select_Report(Conn, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, _
                                            "b.VendorName", "b.VendorID", "b.VendorName")
        If Select_Sum Then
            AddHeader_ByVender_Sum(ReturnDataSet)
            AddDataInDataSet_ForShow_SumByVender(Conn, Dt, ReturnDataSet)
        Else
            ' One layout for every document kind, the purchase one.
            AddHeader_ByVendor(ReturnDataSet)
            AddDataInDataSet_ForShow_Data(Conn, Dt, ReturnDataSet)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Groups by document. With Select_Sum there is one row per document, grouped by DocumentID
    ''' together with ShopID because the joins identify a document by both, and ordered by the
    ''' document number.
    ''' </summary>
    Private Function Prepare_ByDocNo(ByVal Conn As OdbcConnection, ByVal Report_By As Report_By_Type, ByVal Report_Type As Report_Document, ByVal ViewReportStatus As String, ByVal Select_Sum As Boolean, _
                                     ByVal BilleHeadTableName As String, ByVal LastCostHeadTableName As String, _
                                     ByVal GroupMatID As Integer, ByVal DeptMatID As Integer, ByVal MatID As Integer, _
                                     ByVal GroupVendorId As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevelID As String, _
                                     ByVal Dtstart As DateTime, ByVal Dtend As DateTime, ByRef StrErr As String, ByRef ReturnDataSet As DataSet) As Boolean
        ' Key '' gives sum rows an empty MaterialName column, which the loop below fills once
        ' Select_Report has formatted the document numbers.
        Dim Dt As DataTable = Select_Report(Conn, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, _
                                            "''", "b.DocumentID, b.ShopID", "b.DocumentNumber")
        If Select_Sum Then
            ' A sum row is named by its document's number, as ChangeHeader formats it.
            For Each Dr As DataRow In Dt.Rows
                Dr("MaterialName") = Dr("DocumentNumber")
            Next
            AddHeader_ByDocNo_Sum(ReturnDataSet, Report_Type)
            AddDataInDataSet_ForShow_SumByDocument(Conn, Dt, ReturnDataSet)
        Else
            AddHeader_ByDocNo(ReturnDataSet, Report_Type)
            AddData_Show(Conn, Dt, ReturnDataSet, Report_Type)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Groups by document day. Grouping and ordering use Date(b.DocumentDate), so a sum row covers
    ''' a whole day and rows sort by the real date, not by the text that DateText shows as the key.
    ''' </summary>
    Private Function Prepare_ByDate(ByVal Conn As OdbcConnection, ByVal Report_By As Report_By_Type, ByVal Report_Type As Report_Document, ByVal ViewReportStatus As String, ByVal Select_Sum As Boolean, _
                                     ByVal BilleHeadTableName As String, ByVal LastCostHeadTableName As String, _
                                     ByVal GroupMatID As Integer, ByVal DeptMatID As Integer, ByVal MatID As Integer, _
                                     ByVal GroupVendorId As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevelID As String, _
                                     ByVal Dtstart As DateTime, ByVal Dtend As DateTime, ByRef StrErr As String, ByRef ReturnDataSet As DataSet) As Boolean
        Dim Dt As DataTable = Select_Report(Conn, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, _
                                            DateText, "Date(b.DocumentDate)", "Date(b.DocumentDate)")
        If Select_Sum Then
            AddHeader_ByDate_Sum(ReturnDataSet, Report_Type)
            AddDataInDataSet_ForShow_SumByDate(Conn, Dt, ReturnDataSet)
        Else
            AddHeader_ByDate(ReturnDataSet, Report_Type)
            AddData_Show(Conn, Dt, ReturnDataSet, Report_Type)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rows are ordered by the other inventory's name, that is the ProductLevel row joined on each
    ''' document's OtherInventoryID.
    ''' </summary>
    Private Function Prepare_ByLocation(ByVal Conn As OdbcConnection, ByVal Report_By As Report_By_Type, ByVal Report_Type As Report_Document, ByVal ViewReportStatus As String, ByVal Select_Sum As Boolean, _
                                     ByVal BilleHeadTableName As String, ByVal LastCostHeadTableName As String, _
                                     ByVal GroupMatID As Integer, ByVal DeptMatID As Integer, ByVal MatID As Integer, _
                                     ByVal GroupVendorId As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevelID As String, _
                                     ByVal Dtstart As DateTime, ByVal Dtend As DateTime, ByRef StrErr As String, ByRef ReturnDataSet As DataSet) As Boolean
        ' There is no sum layout by location: detail rows always.
        Dim Dt As DataTable = Select_Report(Conn, Report_Type, ViewReportStatus, False, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, _
                                            "b.InventoryName", "b.InventoryName", "b.InventoryName")
        AddHeader_ByLocation(ReturnDataSet, Report_Type)
        ' Only TransferIn takes the transfer-in fill; every other kind, not just TransferOut,
        ' takes the transfer-out one.
        If Report_Type = Report_Document.TransferIn Then
            AddDataTransferIn_Show(Conn, Dt, ReturnDataSet)
        Else
            AddDataTransferOut_Show(Conn, Dt, ReturnDataSet)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Groups by material: sum rows are one per MaterialID, named and ordered by the material's
    ''' name.
    ''' </summary>
    Private Function Prepare_ByDescription(ByVal Conn As OdbcConnection, ByVal Report_By As Report_By_Type, ByVal Report_Type As Report_Document, ByVal ViewReportStatus As String, ByVal Select_Sum As Boolean, _
                                     ByVal BilleHeadTableName As String, ByVal LastCostHeadTableName As String, _
                                     ByVal GroupMatID As Integer, ByVal DeptMatID As Integer, ByVal MatID As Integer, _
                                     ByVal GroupVendorId As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevelID As String, _
                                     ByVal Dtstart As DateTime, ByVal Dtend As DateTime, ByRef StrErr As String, ByRef ReturnDataSet As DataSet) As Boolean
        Dim Dt As DataTable = Select_Report(Conn, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, _
                                            "m.MaterialName", "m.MaterialID", "m.MaterialName")
        If Select_Sum Then
            AddHeader_ByDiscription_Sum(ReturnDataSet, Report_Type)
            AddDataInDataSet_ForShow_SumByDescript(Conn, Dt, ReturnDataSet)
        Else
            AddHeader_ByDescription(ReturnDataSet, Report_Type)
            AddData_Show(Conn, Dt, ReturnDataSet, Report_Type)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills the detail rows with the fill whose columns match the document kind's layout.
    ''' </summary>
    Private Sub AddData_Show(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet, ByVal Report_Type As Report_Document)
        ' The document kind chooses the fill. The matching AddHeader_ call must already have laid
        ' out that kind's columns, as each Prepare_ method does just before calling here.
        Select Case Report_Type
            Case Report_Document.TransferIn
                AddDataTransferIn_Show(Conn, Dt, GlShow)
            Case Report_Document.TransferOut
                AddDataTransferOut_Show(Conn, Dt, GlShow)
            Case Report_Document.ReduceDecrease
                AddDataAdjust_Show(Conn, Dt, GlShow)
            ' Perchase, ReceivFromPO, Receipt and any other kind not listed share the
            ' purchase-data fill.
            Case Else
                AddDataInDataSet_ForShow_Data(Conn, Dt, GlShow)
        End Select
    End Sub

    ''' <summary>
    ''' MariaDB writes the date as two-digit day, two-digit month and four-digit year joined by
    ''' slashes. Detail rows show their date this way, and the by-date sum rows use it as their key.
    ''' </summary>
    Const DateText As String = "Date_Format(b.DocumentDate, '%d/%m/%Y')"

    ''' <summary>
    ''' Makes the two work tables anew on Conn and returns the report's rows: one a detail line, or
    ''' with Select_Sum one a group (Group), named by Key in the column MaterialName. Rows come
    ''' ordered by Order, then date and document number, with the document numbers formatted.
    ''' </summary>
    Private Function Select_Report(ByVal Conn As OdbcConnection, ByVal Report_Type As Report_Document, ByVal ViewReportStatus As String, ByVal Select_Sum As Boolean, _
                                   ByVal BilleHeadTableName As String, ByVal LastCostHeadTableName As String, _
                                   ByVal GroupMatID As Integer, ByVal DeptMatID As Integer, ByVal MatID As Integer, _
                                   ByVal GroupVendorId As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevelID As String, _
                                   ByVal Dtstart As DateTime, ByVal Dtend As DateTime, ByVal Key As String, ByVal Group As String, ByVal Order As String) As DataTable
        ' Str and Values are built together: every ? appended to Str has its value added to Values
        ' at the same point, so the two stay in the same order.
        Dim Str As String, Values As New List(Of Object)
        Dim DocumentTypes As String
        ' The purchase kinds as one comma-separated list, used by the cost table whatever kind the
        ' report itself shows.
        Dim PurchaseTypes As String = Perchase_Document & "," & Receive_PO & "," & Receipt_Document
        Select Case Report_Type
            Case Report_Document.Perchase
                DocumentTypes = Perchase_Document
            Case Report_Document.ReceivFromPO
                DocumentTypes = Receive_PO
            Case Report_Document.Receipt
                DocumentTypes = Receipt_Document
            Case Report_Document.TransferIn
                DocumentTypes = TransferIn_Document
            Case Report_Document.TransferOut
                DocumentTypes = TransferOut_Document
            ' ReduceDecrease, and any kind not listed above, takes the live adjustment type IDs as
            ' a comma list such as 10,11. When there are none the list is empty, Find_In_Set
            ' matches no document, and the report comes back empty.
            Case Else
                DocumentTypes = ClsSql.SearchDocumentTypeIDAddReduce(Conn)
        End Select
        ' An empty or -1 status means the default StatusId; any other value is compared with
        ' DocumentStatus as given.
        If ViewReportStatus = "" Or ViewReportStatus = "-1" Then
            ViewReportStatus = StatusId
        End If
        ' The returned text is not used. The call reads the year setting that ChangeHeader adds to
        ' each document year at the end, so the numbers follow the current setting.
        ClsSql.SearchYearSetting(Conn)

        ' The selected document headers, with their vendor, other inventory and referred document.
        ClsSql.DropBase(Conn, BilleHeadTableName)
        ' Dropping first lets the same name be created again on a connection that already holds
        ' it. A temporary table exists only on its own connection, so every later statement must
        ' run on this Conn. The left joins keep a header whose vendor, other inventory or referred
        ' document is missing, with nulls in those columns.
        Str = "Create Temporary Table " & BilleHeadTableName & " As" & _
                " Select d.DocumentID,d.ShopID,d.DocumentDate,d.DocumentNumber,d.DocumentMonth,d.DocumentYear,t.DocumentTypeName,t.DocumentTypeHeader," & _
                " d.InvoiceReference,d.Remark,v.VendorID,v.VendorName,p.ProductLevelName As InventoryName," & _
                " r.DocumentNumber As RefDocumentNumber,r.DocumentMonth As RefDocumentMonth,r.DocumentYear As RefDocumentYear,rt.DocumentTypeHeader As RefDocumentTypeHeader" & _
                " From Document d inner join DocumentType t on t.DocumentTypeID=d.DocumentTypeID" & _
                " left outer join Vendors v on v.VendorID=d.VendorID" & _
                " left outer join ProductLevel p on p.ProductLevelID=d.OtherInventoryID" & _
                " left outer join Document r on r.DocumentID=d.DocumentIdRef and r.ShopID=d.DocIdRefShopId" & _
                " left outer join DocumentType rt on rt.DocumentTypeID=r.DocumentTypeID" & _
                " Where d.ShopID=? And Find_In_Set(d.DocumentTypeID,?) And d.DocumentStatus=? And d.DocumentDate>=? And d.DocumentDate<?"
        ' The end bound is the day after Dtend at midnight, compared with <, so the whole end day
        ' counts whatever time DocumentDate carries. For example, an end of 15:00 on some day
        ' becomes 00:00 on the next day. These five values match the five ? in order.
        Values.AddRange({ProLevelID, DocumentTypes, ViewReportStatus, Dtstart.Date, Dtend.Date.AddDays(1)})
        ' The other-inventory filter applies only to transfers, and only when ToProLevelID is not
        ' -1.
        If (Report_Type = Report_Document.TransferIn Or Report_Type = Report_Document.TransferOut) And ToProLevelID <> "-1" Then
            Str = Str & " And d.OtherInventoryID=?"
            Values.Add(ToProLevelID)
        End If
        ' For each vendor filter, -1 means no filter. Because v is left joined, setting any of
        ' them also drops documents without a vendor, since a null never equals a value.
        If VendorID > -1 Then
            Str = Str & " And v.VendorID=?"
            Values.Add(VendorID)
        End If
        If GroupVendorId > -1 Then
            Str = Str & " And v.VendorGroupID=?"
            Values.Add(GroupVendorId)
        End If
        If VendorShopID > -1 Then
            Str = Str & " And v.ShopID=?"
            Values.Add(VendorShopID)
        End If
        Report_Command(Conn, Str, Values).ExecuteNonQuery()

        ' Each material's last cost and average cost on the purchase kinds' documents up to Dtend.
        ClsSql.DropBase(Conn, LastCostHeadTableName)
        ' Gives one row per material: the window functions give every line of a material the same
        ' two values, and Distinct folds those lines together. LastPricePerUnit is the price on
        ' the latest document, with ties on date going to the higher DocumentID.
        ' AveragePricePerUnit is total value over total quantity; for example, 10 units for 100
        ' and 5 units for 80 give 180/15 = 12. A total quantity of zero gives NULL through NullIf.
        Str = "Create Temporary Table " & LastCostHeadTableName & " As" & _
                " Select Distinct dd.ProductID As MaterialID," & _
                " First_Value(dd.PricePerUnit) Over (Partition By dd.ProductID Order By d.DocumentDate Desc,d.DocumentID Desc) As LastPricePerUnit," & _
                " Sum(dd.TotalPriceExcludeVAT) Over (Partition By dd.ProductID)/NullIf(Sum(dd.Qty) Over (Partition By dd.ProductID),0) As AveragePricePerUnit" & _
                " From Document d inner join DocDetail dd on dd.DocumentID=d.DocumentID and dd.ShopID=d.ShopID" & _
                " Where d.ShopID=? And Find_In_Set(d.DocumentTypeID,?) And d.DocumentDate<?"
        ' The cost covers every purchase-kind document at the shop up to the end of Dtend. It has
        ' no start date and no status or vendor filter, so it does not follow the report's own
        ' selection.
        Report_Command(Conn, Str, New List(Of Object)({ProLevelID, PurchaseTypes, Dtend.Date.AddDays(1)})).ExecuteNonQuery()

        ' DocumentNumber and RefDocumentNumber are cast to text so that these columns can later
        ' hold the formatted numbers, which a numeric column would reject.
        Str = " Select b.DocumentTypeHeader,b.DocumentMonth,b.DocumentYear,Cast(b.DocumentNumber As Char) As DocumentNumber," & _
                " b.RefDocumentTypeHeader,b.RefDocumentMonth,b.RefDocumentYear,Cast(b.RefDocumentNumber As Char) As RefDocumentNumber,"
        ' Sum rows give one row per Group, named by Key in MaterialName. They add up quantity,
        ' discount, VAT and both totals, where the total including VAT is TotalPriceExcludeVAT
        ' plus VAT.
        If Select_Sum Then
            Str = Str & Key & " As MaterialName,Sum(dd.Qty) As Qty,Sum(dd.Discount) As Discount,Sum(dd.TotalPriceExcludeVAT) As TotalPriceExcludeVAT," & _
                    "Sum(dd.VAT) As VAT,Sum(dd.TotalPriceExcludeVAT+dd.VAT) As TotalPriceIncludeVAT"
        Else
            ' Detail rows give one row per document line: the line's material, that material's
            ' last and average cost (null when it had no purchase up to the end), and the line's
            ' amounts.
            Str = Str & DateText & " As DocumentDate,b.DocumentTypeName,b.InvoiceReference,b.Remark,b.VendorName," & _
                    "b.InventoryName As FromInventoryName,b.InventoryName As ToInventoryName,m.MaterialCode,m.MaterialName,m.UnitName," & _
                    "c.LastPricePerUnit,c.AveragePricePerUnit,dd.PricePerUnit,dd.Qty,dd.Discount,dd.TotalPriceExcludeVAT,dd.VAT," & _
                    "dd.TotalPriceExcludeVAT+dd.VAT As TotalPriceIncludeVAT"
        End If
        ' The inner joins to Materials and MaterialDept drop any line whose product has no
        ' material row, or whose material has no department row. The cost table is left joined.
        Str = Str & " From " & BilleHeadTableName & " b inner join DocDetail dd on dd.DocumentID=b.DocumentID and dd.ShopID=b.ShopID" & _
                " inner join Materials m on m.MaterialID=dd.ProductID" & _
                " inner join MaterialDept md on md.MaterialDeptID=m.MaterialDeptID" & _
                " left outer join " & LastCostHeadTableName & " c on c.MaterialID=dd.ProductID"
        ' The header's values have been used; the final select binds only the material filter,
        ' when one is set.
        Values.Clear()
        ' The material wins over its department, and the department over its group.
        If MatID > -1 Then
            Str = Str & " Where m.MaterialID=?"
            Values.Add(MatID)
        ElseIf DeptMatID > -1 Then
            Str = Str & " Where m.MaterialDeptID=?"
            Values.Add(DeptMatID)
        ElseIf GroupMatID > -1 Then
            Str = Str & " Where md.MaterialGroupID=?"
            Values.Add(GroupMatID)
        End If
        ' Group is spliced as given, for example b.VendorID for the vendor report.
        If Select_Sum Then
            Str = Str & " Group By " & Group
        End If
        ' Order comes first; date and then document number break ties within it.
        Str = Str & " Order By " & Order & ",b.DocumentDate,b.DocumentNumber"
        Dim Dt As New DataTable
        ' The command takes the remaining Values, so the material filter's ? is bound when
        ' present.
        Using Adapter As New OdbcDataAdapter(Report_Command(Conn, Str, Values))
            Adapter.Fill(Dt)
        End Using

        ' ChangeHeader reads its four columns by name, so the referred document's are copied out
        ' under those names.
        Dim Ref As DataTable = Dt.DefaultView.ToTable(False, "RefDocumentTypeHeader", "RefDocumentMonth", "RefDocumentYear", "RefDocumentNumber")
        ' Stripping the three-letter prefix "Ref" turns RefDocumentMonth into DocumentMonth, and
        ' so on for all four columns. Ref keeps Dt's row order because the default view is
        ' unsorted, so row Row of Ref is the copy of row Row of Dt.
        For Each Column As DataColumn In Ref.Columns
            Column.ColumnName = Column.ColumnName.Substring(3)
        Next
        ' An untyped column added to hold the formatted reference number as text.
        Dt.Columns.Add("ReferenceDocumentNumber")
        For Row As Integer = 0 To Dt.Rows.Count - 1
            ' ChangeHeader reads the row's raw number before this line overwrites it. For example,
            ' header PO, month 3, year 2024, number 45 and a year setting of 543 become
            ' PO032567/000045.
            Dt.Rows(Row)("DocumentNumber") = ClsSql.ChangeHeader(Dt, Row)
            ' A line whose document refers to no other document has null reference columns, and
            ' ChangeHeader then gives a single space.
            Dt.Rows(Row)("ReferenceDocumentNumber") = ClsSql.ChangeHeader(Ref, Row)
        Next
        Return Dt
    End Function

    Private Function Report_Command(ByVal Conn As OdbcConnection, ByVal Str As String, ByVal Values As List(Of Object)) As OdbcCommand
        Dim Command As New OdbcCommand(Str, Conn)
        For Each Value As Object In Values
            ' ODBC ignores the "?" name and binds by position, so the list order must match the
            ' order of the ? in Str.
            Command.Parameters.AddWithValue("?", Value)
        Next
        Return Command
    End Function

End Class
