Imports POSMySQL.POSControl
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports Costing.CostingClass
Partial Public Class Cls_Report_Transfer_Receipt
    ''' <summary>
    ''' Document-type identifiers kept as text. Their numbers follow a different scheme from the
    ''' Report_Document enum at the end of the class: TransferIn is 4 there but 25 here, and
    ''' TransferOut is 5 there but 3 here. A value from one scheme must not be passed where the
    ''' other is expected.
    ''' </summary>
    Const Receipt_Document As String = "39"
    Const Receive_PO As String = "2"
    Const TransferIn_Document As String = "25"
    Const TransferOut_Document As String = "3"
    Const Perchase_Document As String = "1"
    Private ClsSql As New ClsSql
    ''' <summary>
    ''' ClsFunc provides CheckNull and CheckNull1. Every filler below uses them to read one cell of
    ''' the source table by row index and column name.
    ''' </summary>
    Private ClsFunc As New ClsFunction
    ''' <summary>
    ''' Starts at "2" and changes only through the Status property.
    ''' </summary>
    Private StatusId As String = "2"
    Private Dbutil As New CDBUtil
    ''' <summary>
    ''' The property is write-only. Setting it replaces StatusId with the given text as-is, without
    ''' any check, and there is no getter, so callers cannot read back what they set.
    ''' </summary>
    Public WriteOnly Property [Status]() As String
        Set(ByVal StrStatus As String)
            StatusId = StrStatus
        End Set
    End Property

    ''' <summary>
    ''' Adds one column with the same name to both tables of the pair. Tables(0) is the "Show" table
    ''' and Tables(1) is the "Report" table. When IntOrString is True, the Report copy is typed
    ''' Decimal; otherwise both copies get the DataColumn default type of String. The Show copy is
    ''' always String. Adding a name that already exists throws DuplicateNameException, which is why
    ''' every header builder clears Columns before calling this.
    ''' </summary>
    Private Sub AddTxtHeader(ByRef GlShow As DataSet, ByVal StrTmp As String, Optional ByVal IntOrString As Boolean = False)
        GlShow.Tables(0).Columns.Add(StrTmp)
        If IntOrString Then
            GlShow.Tables(1).Columns.Add(StrTmp, GetType(Decimal))
        Else
            GlShow.Tables(1).Columns.Add(StrTmp)
        End If
    End Sub
    ''' <summary>
    ''' Overload for columns whose on-screen caption differs from the report field name, e.g. "Total
    ''' Cost (Exc.Vat)" on screen and "TotalCostExcludeVAT" in the report. Fillers must write Show
    ''' rows with strShow and Report rows with strReport. Using the wrong name makes the DataRow
    ''' indexer throw ArgumentException, because that column does not exist in that table.
    ''' </summary>
    Private Sub AddTxtHeader(ByRef GlShow As DataSet, ByVal strShow As String, ByVal strReport As String, Optional ByVal IntOrString As Boolean = False)
        GlShow.Tables(0).Columns.Add(strShow)
        If IntOrString Then
            GlShow.Tables(1).Columns.Add(strReport, GetType(Decimal))
        Else
            GlShow.Tables(1).Columns.Add(strReport)
        End If
    End Sub
    ''' <summary>
    ''' Builds the two-table layout for the per-material summary, which
    ''' AddDataInDataSet_ForShow_SumByDescript fills using these same six names. Select_Type does
    ''' not change the columns here.
    ''' </summary>
    Private Sub AddHeader_ByDiscription_Sum(ByRef GlShow As DataSet, ByVal Select_Type As Report_Document)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        ' On a DataSet with no tables, Tables(0) throws IndexOutOfRangeException, so in that case
        ' the Catch branch creates the Show/Report pair. An existing pair is reused. Either way
        ' Tables(0) must end up as Show and Tables(1) as Report, because every later step
        ' addresses them by index, never by name.
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        ' Columns and rows are wiped so that a DataSet reused from an earlier report gets only
        ' this layout. Without this, AddTxtHeader would hit duplicate column names, and fillers
        ' would meet columns left over from a different report.
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        ' The order of these calls sets the left-to-right column order of both tables. The Show
        ' table gets the caption names and the Report table gets the field names.
        AddTxtHeader(GlShow, "MaterialName")
        AddTxtHeader(GlShow, "Qty")
        AddTxtHeader(GlShow, "Discount")
        AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
        AddTxtHeader(GlShow, "VAT")
        AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
    End Sub
    ''' <summary>
    ''' Document-number summary layout, filled by AddDataInDataSet_ForShow_SumByDocument with the
    ''' same six names. Only the first column differs from the other summary builders.
    ''' </summary>
    Private Sub AddHeader_ByDocNo_Sum(ByRef GlShow As DataSet, ByVal Select_Type As Report_Document)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        ' Same reset as in the other builders, so a DataSet holding a previous report's columns
        ' can be passed in safely.
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        AddTxtHeader(GlShow, "DocumentNumber")
        AddTxtHeader(GlShow, "Qty")
        AddTxtHeader(GlShow, "Discount")
        AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
        AddTxtHeader(GlShow, "VAT")
        AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
    End Sub

    ''' <summary>
    ''' Vendor summary layout, filled by AddDataInDataSet_ForShow_SumByVender. Unlike the other
    ''' summary builders, it takes no document type at all.
    ''' </summary>
    Private Sub AddHeader_ByVender_Sum(ByRef GlShow As DataSet)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        AddTxtHeader(GlShow, "VendorName")
        AddTxtHeader(GlShow, "Qty")
        AddTxtHeader(GlShow, "Discount")
        AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
        AddTxtHeader(GlShow, "VAT")
        AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
    End Sub


    ''' <summary>
    ''' Copies transfer-in detail rows into a pair built for TransferIn by AddHeader_ByDate,
    ''' AddHeader_ByDescription, AddHeader_ByDocNo or AddHeader_ByLocation. Cells are written by
    ''' column name, so the filler fits whichever column order those builders chose. For each source
    ''' row i, one Show row and one Report row are created, so row i of both tables describes the
    ''' same line. An empty Dt leaves both tables without rows.
    ''' </summary>
    Private Sub AddDataTransferIn_Show(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("DocumentDate") = ClsFunc.CheckNull(Dt, index, "DocumentDate")
            Drow("DocumentDate") = ClsFunc.CheckNull(Dt, index, "DocumentDate")
            Drow1("DocumentNumber") = ClsFunc.CheckNull(Dt, index, "DocumentNumber")
            Drow("DocumentNumber") = ClsFunc.CheckNull(Dt, index, "DocumentNumber")
            ' Only the TransferIn branch of the header builders adds ReferenceDocumentNumber,
            ' which ties this filler to TransferIn layouts.
            Drow1("ReferenceDocumentNumber") = ClsFunc.CheckNull(Dt, index, "ReferenceDocumentNumber")
            Drow("ReferenceDocumentNumber") = ClsFunc.CheckNull(Dt, index, "ReferenceDocumentNumber")
            Drow1("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow1("MaterialName") = ClsFunc.CheckNull(Dt, index, "MaterialName")
            Drow("MaterialName") = ClsFunc.CheckNull(Dt, index, "MaterialName")
            Drow1("UnitName") = ClsFunc.CheckNull(Dt, index, "UnitName")
            Drow("UnitName") = ClsFunc.CheckNull(Dt, index, "UnitName")
            ' The source PricePerUnit appears as "Standard Cost". Qty, DisCount and VAT land in
            ' the names "Qty.", "DisCount" and "Vat." used by transfer layouts. They do not go to
            ' the "Qty", "Discount" and "VAT" used by purchase layouts, so each filler works only
            ' with its own family of headers.
            Drow1("Standard Cost") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow("Standard Cost") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow1("Qty.") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty.") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("DisCount") = ClsFunc.CheckNull1(Dt, index, "DisCount")
            Drow("DisCount") = ClsFunc.CheckNull1(Dt, index, "DisCount")
            ' The Report row takes the field name and the Show row takes the caption. This is the
            ' pair registered through the two-name AddTxtHeader.
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow("Total Cost (Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("Vat.") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("Vat.") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("Total Cost (Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            ' Transfer-in rows carry the source location FromInventoryName. Header builders add
            ' "From Location" only for TransferIn, so this line throws on a TransferOut layout.
            Drow1("From Location") = ClsFunc.CheckNull(Dt, index, "FromInventoryName")
            Drow("From Location") = ClsFunc.CheckNull(Dt, index, "FromInventoryName")
            Drow1("Remark") = ClsFunc.CheckNull(Dt, index, "Remark")
            Drow("Remark") = ClsFunc.CheckNull(Dt, index, "Remark")
            ' Rows are added only after every cell is set. If a column name is missing, the
            ' exception keeps this record out of both tables, but records added in earlier passes
            ' stay.
            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)
        Next
    End Sub

    ''' <summary>
    ''' Transfer-out counterpart of AddDataTransferIn_Show. It has no ReferenceDocumentNumber, and
    ''' its location column is "To Location", filled from ToInventoryName. This matches the
    ''' TransferOut branch of the header builders and the non-TransferIn path of
    ''' AddHeader_ByLocation.
    ''' </summary>
    Private Sub AddDataTransferOut_Show(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("DocumentDate") = ClsFunc.CheckNull(Dt, index, "DocumentDate")
            Drow("DocumentDate") = ClsFunc.CheckNull(Dt, index, "DocumentDate")
            Drow1("DocumentNumber") = ClsFunc.CheckNull(Dt, index, "DocumentNumber")
            Drow("DocumentNumber") = ClsFunc.CheckNull(Dt, index, "DocumentNumber")
            Drow1("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow1("MaterialName") = ClsFunc.CheckNull(Dt, index, "MaterialName")
            Drow("MaterialName") = ClsFunc.CheckNull(Dt, index, "MaterialName")
            Drow1("UnitName") = ClsFunc.CheckNull(Dt, index, "UnitName")
            Drow("UnitName") = ClsFunc.CheckNull(Dt, index, "UnitName")
            Drow1("Standard Cost") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow("Standard Cost") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow1("Qty.") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty.") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("DisCount") = ClsFunc.CheckNull1(Dt, index, "DisCount")
            Drow("DisCount") = ClsFunc.CheckNull1(Dt, index, "DisCount")
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow("Total Cost (Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("Vat.") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("Vat.") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("Total Cost (Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            ' A TransferIn layout has "From Location" instead, so calling this filler on one
            ' throws here.
            Drow1("To Location") = ClsFunc.CheckNull(Dt, index, "ToInventoryName")
            Drow("To Location") = ClsFunc.CheckNull(Dt, index, "ToInventoryName")
            Drow1("Remark") = ClsFunc.CheckNull(Dt, index, "Remark")
            Drow("Remark") = ClsFunc.CheckNull(Dt, index, "Remark")
            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)
        Next
    End Sub

    ''' <summary>
    ''' Fills the AddHeader_ByDate_Sum layout with one output row per source row; nothing is
    ''' totalled here, so any grouping must already be done in Dt. The label cell "DocumentDate" is
    ''' read from the source column MaterialName. The other three summary fillers do the same, so
    ''' all four expect the group key under that one source name and differ only in which target
    ''' column receives it.
    ''' </summary>
    Private Sub AddDataInDataSet_ForShow_SumByDate(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("DocumentDate") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow("DocumentDate") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            ' Summary layouts use the plain names "Qty", "Discount" and "VAT", not the dotted
            ' transfer names. Only the two totals have separate caption and field names.
            Drow1("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow("Total Cost (Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("Total Cost (Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)
        Next
    End Sub

    ''' <summary>
    ''' Per-material summary filler for the AddHeader_ByDescription_Sum layout. The key goes into
    ''' MaterialName in both tables.
    ''' </summary>
    Private Sub AddDataInDataSet_ForShow_SumByDescript(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("MaterialName") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow("MaterialName") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow1("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow("Total Cost (Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("Total Cost (Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)
        Next
    End Sub

    ''' <summary>
    ''' Per-document summary filler for the AddHeader_ByDocNo_Sum layout. The key read from
    ''' MaterialName goes into DocumentNumber.
    ''' </summary>
    Private Sub AddDataInDataSet_ForShow_SumByDocument(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("DocumentNumber") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow("DocumentNumber") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow1("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow("Total Cost (Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("Total Cost (Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)
        Next
    End Sub

    ''' <summary>
    ''' Per-vendor summary filler for the AddHeader_ByVender_Sum layout. The key read from
    ''' MaterialName goes into VendorName.
    ''' </summary>
    Private Sub AddDataInDataSet_ForShow_SumByVender(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("VendorName") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow("VendorName") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow1("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow("Total Cost (Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("Total Cost (Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)
        Next
    End Sub

    ''' <summary>
    ''' Fills the column set shared by the Perchase, ReceivFromPO and Receipt layouts of
    ''' AddHeader_ByDate, AddHeader_ByDescription and AddHeader_ByDocNo, and also the
    ''' AddHeader_ByVendor layout. All four define the same sixteen names in different orders, and
    ''' this filler writes by name, so it fits any of them.
    ''' </summary>
    Private Sub AddDataInDataSet_ForShow_Data(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("DocumentDate") = ClsFunc.CheckNull1(Dt, index, "DocumentDate")
            Drow("DocumentDate") = ClsFunc.CheckNull1(Dt, index, "DocumentDate")
            Drow1("DocumentNumber") = ClsFunc.CheckNull1(Dt, index, "DocumentNumber")
            Drow("DocumentNumber") = ClsFunc.CheckNull1(Dt, index, "DocumentNumber")
            Drow1("InvoiceReference") = ClsFunc.CheckNull1(Dt, index, "InvoiceReference")
            Drow("InvoiceReference") = ClsFunc.CheckNull1(Dt, index, "InvoiceReference")
            Drow1("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow1("MaterialName") = ClsFunc.CheckNull(Dt, index, "MaterialName")
            Drow("MaterialName") = ClsFunc.CheckNull1(Dt, index, "MaterialName")
            Drow1("UnitName") = ClsFunc.CheckNull1(Dt, index, "UnitName")
            Drow("UnitName") = ClsFunc.CheckNull1(Dt, index, "UnitName")
            ' The source LastPricePerUnit and AveragePricePerUnit become the two cost columns.
            ' Their Show captions "LastCost(Exc.Vat)" and "Avg. Cost" differ from the Report names
            ' "LastCostExcludeVAT" and "AverageCost".
            Drow1("LastCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "LastPricePerUnit")
            Drow("LastCost(Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "LastPricePerUnit")
            Drow1("AverageCost") = ClsFunc.CheckNull1(Dt, index, "AveragePricePerUnit")
            Drow("Avg. Cost") = ClsFunc.CheckNull1(Dt, index, "AveragePricePerUnit")
            Drow1("PricePerUnit") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow("PricePerUnit") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow1("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow("Discount") = ClsFunc.CheckNull1(Dt, index, "Discount")
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            ' Purchase layouts spell the captions without spaces, as "TotalCost(Exc.Vat)".
            ' Transfer and summary layouts use "Total Cost (Exc.Vat)". The caption must match the
            ' header builder exactly.
            Drow("TotalCost(Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("VAT") = ClsFunc.CheckNull1(Dt, index, "VAT")

            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("TotalCost(Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")

            Drow1("Remark") = ClsFunc.CheckNull1(Dt, index, "Remark")
            Drow("Remark") = ClsFunc.CheckNull1(Dt, index, "Remark")
            ' VendorName appears in purchase-type layouts only. Transfer and adjustment fillers
            ' have no vendor column.
            Drow1("VendorName") = ClsFunc.CheckNull1(Dt, index, "VendorName")
            Drow("VendorName") = ClsFunc.CheckNull1(Dt, index, "VendorName")

            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)

        Next
    End Sub


    ''' <summary>
    ''' Fills the ReduceDecrease layout. It is the only filler with DocumentTypeName and has neither
    ''' a location nor a vendor column. Otherwise it uses the same dotted names as the transfer
    ''' fillers.
    ''' </summary>
    Private Sub AddDataAdjust_Show(ByVal Conn As OdbcConnection, ByVal Dt As DataTable, ByRef GlShow As DataSet)
        Dim Drow As DataRow, Drow1 As DataRow
        For index As Integer = 0 To Dt.Rows.Count - 1
            Drow = GlShow.Tables(0).NewRow
            Drow1 = GlShow.Tables(1).NewRow
            Drow1("DocumentDate") = ClsFunc.CheckNull(Dt, index, "DocumentDate")
            Drow("DocumentDate") = ClsFunc.CheckNull(Dt, index, "DocumentDate")
            Drow1("DocumentTypeName") = ClsFunc.CheckNull(Dt, index, "DocumentTypeName")
            Drow("DocumentTypeName") = ClsFunc.CheckNull(Dt, index, "DocumentTypeName")
            Drow1("DocumentNumber") = ClsFunc.CheckNull(Dt, index, "DocumentNumber")
            Drow("DocumentNumber") = ClsFunc.CheckNull(Dt, index, "DocumentNumber")
            Drow1("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow("MaterialCode") = ClsFunc.CheckNull1(Dt, index, "MaterialCode")
            Drow1("MaterialName") = ClsFunc.CheckNull(Dt, index, "MaterialName")
            Drow("MaterialName") = ClsFunc.CheckNull(Dt, index, "MaterialName")
            Drow1("UnitName") = ClsFunc.CheckNull(Dt, index, "UnitName")
            Drow("UnitName") = ClsFunc.CheckNull(Dt, index, "UnitName")
            Drow1("Standard Cost") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow("Standard Cost") = ClsFunc.CheckNull1(Dt, index, "PricePerUnit")
            Drow1("Qty.") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow("Qty.") = ClsFunc.CheckNull1(Dt, index, "Qty")
            Drow1("DisCount") = ClsFunc.CheckNull1(Dt, index, "DisCount")
            Drow("DisCount") = ClsFunc.CheckNull1(Dt, index, "DisCount")
            Drow1("TotalCostExcludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow("Total Cost (Exc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceExcludeVAT")
            Drow1("Vat.") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow("Vat.") = ClsFunc.CheckNull1(Dt, index, "VAT")
            Drow1("TotalCostIncludeVAT") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow("Total Cost (Inc.Vat)") = ClsFunc.CheckNull1(Dt, index, "TotalPriceIncludeVAT")
            Drow1("Remark") = ClsFunc.CheckNull(Dt, index, "Remark")
            Drow("Remark") = ClsFunc.CheckNull(Dt, index, "Remark")
            GlShow.Tables(0).Rows.Add(Drow)
            GlShow.Tables(1).Rows.Add(Drow1)

        Next
    End Sub

    ''' <summary>
    ''' Date summary layout, filled by AddDataInDataSet_ForShow_SumByDate with the same six names.
    ''' </summary>
    Private Sub AddHeader_ByDate_Sum(ByRef GlShow As DataSet, ByVal Select_Type As Report_Document)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        AddTxtHeader(GlShow, "DocumentDate")
        AddTxtHeader(GlShow, "Qty")
        AddTxtHeader(GlShow, "Discount")
        AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
        AddTxtHeader(GlShow, "VAT")
        AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
    End Sub

    ''' <summary>
    ''' Detail layout with the date first. Select_Type picks the column set: Perchase, ReceivFromPO
    ''' and Receipt share one set; TransferIn and TransferOut share another; ReduceDecrease has its
    ''' own. A number outside the six enum values adds no columns, so a later filler call would
    ''' throw on its first cell.
    ''' </summary>
    Private Sub AddHeader_ByDate(ByRef GlShow As DataSet, ByVal Select_Type As Report_Document)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        Select Case Select_Type
            ' This gives sixteen columns, matching AddDataInDataSet_ForShow_Data.
            Case Report_Document.Perchase, Report_Document.ReceivFromPO, Report_Document.Receipt

                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "DocumentNumber")
                AddTxtHeader(GlShow, "InvoiceReference")
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "LastCost(Exc.Vat)", "LastCostExcludeVAT")
                AddTxtHeader(GlShow, "Avg. Cost", "AverageCost")
                AddTxtHeader(GlShow, "PricePerUnit")
                AddTxtHeader(GlShow, "Qty")
                AddTxtHeader(GlShow, "Discount")
                AddTxtHeader(GlShow, "TotalCost(Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "VAT")
                AddTxtHeader(GlShow, "TotalCost(Inc.Vat)", "TotalCostIncludeVAT")
                AddTxtHeader(GlShow, "VendorName")
                AddTxtHeader(GlShow, "Remark")
            Case Report_Document.TransferIn, Report_Document.TransferOut

                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "DocumentNumber")
                ' TransferIn gets 14 columns (with ReferenceDocumentNumber and "From Location").
                ' TransferOut gets 13 (with "To Location" only). These match
                ' AddDataTransferIn_Show and AddDataTransferOut_Show respectively.
                If Select_Type = Report_Document.TransferIn Then AddTxtHeader(GlShow, "ReferenceDocumentNumber")
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "Standard Cost")
                AddTxtHeader(GlShow, "Qty.")
                AddTxtHeader(GlShow, "DisCount")
                AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "Vat.")
                AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
                If Select_Type = Report_Document.TransferIn Then
                    AddTxtHeader(GlShow, "From Location")
                Else
                    AddTxtHeader(GlShow, "To Location")
                End If
                AddTxtHeader(GlShow, "Remark")
            ' This gives thirteen columns including DocumentTypeName, matching AddDataAdjust_Show.
            Case Report_Document.ReduceDecrease
                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "DocumentTypeName")
                AddTxtHeader(GlShow, "DocumentNumber")
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "Standard Cost")
                AddTxtHeader(GlShow, "Qty.")
                AddTxtHeader(GlShow, "DisCount")
                AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "Vat.")
                AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
                AddTxtHeader(GlShow, "Remark")
        End Select

    End Sub
    ''' <summary>
    ''' The same three column sets as AddHeader_ByDate, but with material code and name first so the
    ''' grid reads by item. The fillers write by name, so the same fillers serve this order.
    ''' </summary>
    Public Sub AddHeader_ByDescription(ByRef GlShow As DataSet, ByVal Select_Type As Report_Document)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        Select Case Select_Type

            Case Report_Document.TransferIn, Report_Document.TransferOut
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "DocumentNumber")
                If Select_Type = Report_Document.TransferIn Then AddTxtHeader(GlShow, "ReferenceDocumentNumber")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "Standard Cost")
                AddTxtHeader(GlShow, "Qty.")
                AddTxtHeader(GlShow, "DisCount")
                AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "Vat.")
                AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
                If Select_Type = Report_Document.TransferIn Then
                    AddTxtHeader(GlShow, "From Location")
                Else
                    AddTxtHeader(GlShow, "To Location")
                End If
                AddTxtHeader(GlShow, "Remark")
            ' The sixteen purchase-type columns, reordered so document number and invoice come
            ' before the date.
            Case Report_Document.Perchase, Report_Document.ReceivFromPO, Report_Document.Receipt
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "DocumentNumber")
                AddTxtHeader(GlShow, "InvoiceReference")
                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "LastCost(Exc.Vat)", "LastCostExcludeVAT")
                AddTxtHeader(GlShow, "Avg. Cost", "AverageCost")
                AddTxtHeader(GlShow, "PricePerUnit")
                AddTxtHeader(GlShow, "Qty")
                AddTxtHeader(GlShow, "Discount")
                AddTxtHeader(GlShow, "TotalCost(Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "VAT")
                AddTxtHeader(GlShow, "TotalCost(Inc.Vat)", "TotalCostIncludeVAT")
                AddTxtHeader(GlShow, "VendorName")
                AddTxtHeader(GlShow, "Remark")
            Case Report_Document.ReduceDecrease
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "DocumentTypeName")
                AddTxtHeader(GlShow, "DocumentNumber")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "Standard Cost")
                AddTxtHeader(GlShow, "Qty.")
                AddTxtHeader(GlShow, "DisCount")
                AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "Vat.")
                AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
                AddTxtHeader(GlShow, "Remark")
        End Select

    End Sub
    ''' <summary>
    ''' Single-table layout for a key-plus-total list, unlike the Show/Report pair builders. The
    ''' caller supplies the DataTable, and both its columns and rows are cleared. If CheckDeci is
    ''' True, Total is typed Decimal, so values sort numerically (9 before 10) and can be summed. If
    ''' False, Total is String, where "10" sorts before "9" and DataTable.Compute cannot apply Sum
    ''' to it.
    ''' </summary>
    Public Sub AddHeaderSum_ByDescription(ByRef dt As DataTable, ByVal CheckDeci As Boolean)
        dt.Columns.Clear()
        dt.Rows.Clear()
        dt.Columns.Add("Description", GetType(String))
        If CheckDeci = True Then
            dt.Columns.Add("Total", GetType(Decimal))
        Else
            dt.Columns.Add("Total", GetType(String))
        End If
    End Sub
    ''' <summary>
    ''' Detail layout led by document number. It offers the same three column sets, chosen by
    ''' Select_Type, as AddHeader_ByDate and AddHeader_ByDescription.
    ''' </summary>
    Public Sub AddHeader_ByDocNo(ByRef GlShow As DataSet, ByVal Select_Type As Report_Document)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()

        Select Case Select_Type

            Case Report_Document.TransferIn, Report_Document.TransferOut
                AddTxtHeader(GlShow, "DocumentNumber")
                ' ReferenceDocumentNumber sits right after DocumentNumber here, so the two
                ' document numbers appear side by side.
                If Select_Type = Report_Document.TransferIn Then AddTxtHeader(GlShow, "ReferenceDocumentNumber")
                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "Standard Cost")
                AddTxtHeader(GlShow, "Qty.")
                AddTxtHeader(GlShow, "DisCount")
                AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "Vat.")
                AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
                If Select_Type = Report_Document.TransferIn Then
                    AddTxtHeader(GlShow, "From Location")
                Else
                    AddTxtHeader(GlShow, "To Location")
                End If
                AddTxtHeader(GlShow, "Remark")
            Case Report_Document.Perchase, Report_Document.ReceivFromPO, Report_Document.Receipt
                AddTxtHeader(GlShow, "DocumentNumber")
                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "InvoiceReference")
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "LastCost(Exc.Vat)", "LastCostExcludeVAT")
                AddTxtHeader(GlShow, "Avg. Cost", "AverageCost")
                AddTxtHeader(GlShow, "PricePerUnit")
                AddTxtHeader(GlShow, "Qty")
                AddTxtHeader(GlShow, "Discount")
                AddTxtHeader(GlShow, "TotalCost(Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "VAT")
                AddTxtHeader(GlShow, "TotalCost(Inc.Vat)", "TotalCostIncludeVAT")
                AddTxtHeader(GlShow, "VendorName")
                AddTxtHeader(GlShow, "Remark")
            Case Report_Document.ReduceDecrease
                AddTxtHeader(GlShow, "DocumentNumber")
                AddTxtHeader(GlShow, "DocumentDate")
                AddTxtHeader(GlShow, "DocumentTypeName")
                AddTxtHeader(GlShow, "MaterialCode")
                AddTxtHeader(GlShow, "MaterialName")
                AddTxtHeader(GlShow, "UnitName")
                AddTxtHeader(GlShow, "Standard Cost")
                AddTxtHeader(GlShow, "Qty.")
                AddTxtHeader(GlShow, "DisCount")
                AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
                AddTxtHeader(GlShow, "Vat.")
                AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")
                AddTxtHeader(GlShow, "Remark")
        End Select

    End Sub
    ''' <summary>
    ''' Same construction as AddHeaderSum_ByDescription, with DocumentNumber as the key column.
    ''' </summary>
    Public Sub AddHeaderSum_ByDocNO(ByRef dt As DataTable, ByVal CheckDeci As Boolean)
        dt.Columns.Clear()
        dt.Rows.Clear()
        dt.Columns.Add("DocumentNumber", GetType(String))
        If CheckDeci = True Then
            dt.Columns.Add("Total", GetType(Decimal))
        Else
            dt.Columns.Add("Total", GetType(String))
        End If
    End Sub
    ''' <summary>
    ''' Location-led layout built only from transfer columns. TransferIn gets "From Location" and
    ''' ReferenceDocumentNumber. Every other value, including purchase types, gets the transfer-out
    ''' set with "To Location". So only the two transfer fillers can fill this layout.
    ''' </summary>
    Public Sub AddHeader_ByLocation(ByRef GlShow As DataSet, ByVal Select_Type As Report_Document)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        ' The location column comes first so rows group visually by location. Its name decides
        ' which transfer filler will succeed.
        If Select_Type = Report_Document.TransferIn Then
            AddTxtHeader(GlShow, "From Location")
        Else
            AddTxtHeader(GlShow, "To Location")
        End If
        AddTxtHeader(GlShow, "DocumentNumber")
        If Select_Type = Report_Document.TransferIn Then AddTxtHeader(GlShow, "ReferenceDocumentNumber")
        AddTxtHeader(GlShow, "DocumentDate")
        AddTxtHeader(GlShow, "MaterialCode")
        AddTxtHeader(GlShow, "MaterialName")
        AddTxtHeader(GlShow, "UnitName")
        AddTxtHeader(GlShow, "Standard Cost")
        AddTxtHeader(GlShow, "Qty.")
        AddTxtHeader(GlShow, "DisCount")
        AddTxtHeader(GlShow, "Total Cost (Exc.Vat)", "TotalCostExcludeVAT")
        AddTxtHeader(GlShow, "Vat.")
        AddTxtHeader(GlShow, "Total Cost (Inc.Vat)", "TotalCostIncludeVAT")

        AddTxtHeader(GlShow, "Remark")
    End Sub

    ''' <summary>
    ''' Same construction as AddHeaderSum_ByDescription, with Location as the key column.
    ''' </summary>
    Public Sub AddHeaderSum_ByLocation(ByRef dt As DataTable, ByVal CheckDeci As Boolean)
        dt.Columns.Clear()
        dt.Rows.Clear()
        dt.Columns.Add("Location", GetType(String))
        If CheckDeci = True Then
            dt.Columns.Add("Total", GetType(Decimal))
        Else
            dt.Columns.Add("Total", GetType(String))
        End If
    End Sub

    ''' <summary>
    ''' Vendor-led layout. With no document type parameter, it always builds the sixteen
    ''' purchase-type columns, so AddDataInDataSet_ForShow_Data is the filler that matches it.
    ''' </summary>
    Public Sub AddHeader_ByVendor(ByRef GlShow As DataSet)
        Dim dt1 As New DataTable, dt2 As New DataTable
        dt1.TableName = "Show"
        dt2.TableName = "Report"
        Try
            If GlShow.Tables(0) Is Nothing Then
                GlShow.Tables.Add(dt1)
                GlShow.Tables.Add(dt2)
            End If
        Catch ex As Exception
            GlShow.Tables.Add(dt1)
            GlShow.Tables.Add(dt2)
        End Try
        GlShow.Tables(0).Columns.Clear()
        GlShow.Tables(0).Rows.Clear()
        GlShow.Tables(1).Columns.Clear()
        GlShow.Tables(1).Rows.Clear()
        AddTxtHeader(GlShow, "VendorName")
        AddTxtHeader(GlShow, "DocumentDate")
        AddTxtHeader(GlShow, "DocumentNumber")
        AddTxtHeader(GlShow, "InvoiceReference")
        AddTxtHeader(GlShow, "MaterialCode")
        AddTxtHeader(GlShow, "MaterialName")
        AddTxtHeader(GlShow, "UnitName")
        AddTxtHeader(GlShow, "LastCost(Exc.Vat)", "LastCostExcludeVAT")
        AddTxtHeader(GlShow, "Avg. Cost", "AverageCost")
        AddTxtHeader(GlShow, "PricePerUnit")
        AddTxtHeader(GlShow, "Qty")
        AddTxtHeader(GlShow, "Discount")
        AddTxtHeader(GlShow, "TotalCost(Exc.Vat)", "TotalCostExcludeVAT")
        AddTxtHeader(GlShow, "VAT")
        AddTxtHeader(GlShow, "TotalCost(Inc.Vat)", "TotalCostIncludeVAT")
        AddTxtHeader(GlShow, "Remark")
    End Sub

    ''' <summary>
    ''' Same construction as AddHeaderSum_ByDescription, with Vendor as the key column.
    ''' </summary>
    Public Sub AddHeaderSum_ByVendor(ByRef dt As DataTable, ByVal CheckDeci As Boolean)
        dt.Columns.Clear()
        dt.Rows.Clear()
        dt.Columns.Add("Vendor", GetType(String))
        If CheckDeci = True Then
            dt.Columns.Add("Total", GetType(Decimal))
        Else
            dt.Columns.Add("Total", GetType(String))
        End If
    End Sub

    ''' <summary>
    ''' Entry point for the report. It parses both date texts, then passes every filter argument
    ''' unchanged to the Prepare_By method chosen by Report_By and returns that method's result.
    ''' StrErr and ReturnDataSet are ByRef so the chosen method can report a message and fill the
    ''' tables.
    ''' </summary>
    Public Function Prepare_Report(ByVal Conn As OdbcConnection, ByVal Report_By As Report_By_Type, ByVal Report_Type As Report_Document, ByVal ViewReportStatus As String, ByVal Select_Sum As Boolean, _
                                     ByVal BilleHeadTableName As String, ByVal LastCostHeadTableName As String, _
                                     ByVal GroupMatID As Integer, ByVal DeptMatID As Integer, ByVal MatID As Integer, _
                                     ByVal GroupVendorId As Integer, ByVal VendorShopID As Integer, ByVal VendorID As Integer, ByVal ProLevelID As Integer, ByVal ToProLevelID As String, _
                                     ByVal StartDateText As String, ByVal EndDateText As String, ByRef StrErr As String, ByRef ReturnDataSet As DataSet) As Boolean
        ' DataSet.Clear removes the rows of every table but keeps the tables and their columns.
        ' The header builders later clear and rebuild the columns as well.
        ReturnDataSet.Clear()
        Dim Dtstart As DateTime
        Dim Dtend As DateTime
        ' Date text is read day first: after splitting on '/', part 0 is the day, part 1 the month
        ' and part 2 the year, and the time is midnight. These lines run before the Try, so errors
        ' reach the caller instead of StrErr. Fewer than three parts throws
        ' IndexOutOfRangeException, a non-numeric part throws InvalidCastException, and an
        ' impossible day such as 31 in month 2 throws ArgumentOutOfRangeException.
        Dim str() As String = StartDateText.Split("/"c)
        Dtstart = New DateTime(CInt(str(2)), CInt(str(1)), CInt(str(0)))
        str = EndDateText.Split("/"c)
        Dtend = New DateTime(CInt(str(2)), CInt(str(1)), CInt(str(0)))
        Try
            ' If Report_By matches none of the five cases, execution falls through to the final
            ' Return False and StrErr is left unchanged.
            Select Case Report_By
                Case Report_By_Type.ByDate
                    Return Prepare_ByDate(Conn, Report_By, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, StrErr, ReturnDataSet)
                Case Report_By_Type.ByDescription
                    Return Prepare_ByDescription(Conn, Report_By, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, StrErr, ReturnDataSet)
                Case Report_By_Type.ByDocNo
                    Return Prepare_ByDocNo(Conn, Report_By, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, StrErr, ReturnDataSet)
                Case Report_By_Type.ByLocation
                    Return Prepare_ByLocation(Conn, Report_By, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, StrErr, ReturnDataSet)
                Case Report_By_Type.ByVendor
                    Return Prepare_ByVendor(Conn, Report_By, Report_Type, ViewReportStatus, Select_Sum, BilleHeadTableName, LastCostHeadTableName, GroupMatID, DeptMatID, MatID, GroupVendorId, VendorShopID, VendorID, ProLevelID, ToProLevelID, Dtstart, Dtend, StrErr, ReturnDataSet)
            End Select
        Catch ex As Exception
            ' Any exception from the chosen method becomes its message in StrErr and a False
            ' result, so the caller must check the return value before using ReturnDataSet.
            StrErr = ex.Message
            Return False
        End Try
        Return False
    End Function


    ''' <summary>
    ''' The numbers do not follow declaration order (ByLocation is 4, ByDescription is 5). Any code
    ''' that stores or compares these as integers must rely on the values, not on their position.
    ''' </summary>
    Public Enum Report_By_Type
        ByVendor = 1
        ByDocNo = 2
        ByDate = 3
        ByDescription = 5
        ByLocation = 4
    End Enum
    ''' <summary>
    ''' These numbers are separate from the text document constants at the top of the class. Only
    ''' Perchase happens to share its number (1) with Perchase_Document.
    ''' </summary>
    Public Enum Report_Document
        Receipt = 3
        ReceivFromPO = 2
        TransferIn = 4
        TransferOut = 5
        Perchase = 1
        ReduceDecrease = 6
    End Enum

End Class
