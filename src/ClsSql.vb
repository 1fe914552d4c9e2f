' Builds SQL text for lookups of vendors, materials, products, product levels, staff and document
' types. Each statement runs through the Dbutil field over an ODBC connection that the caller
' supplies and keeps open, and returns a DataTable or a single value. Strings placed inside quotes
' go through SqlText first, while numeric IDs are appended directly. In the vendor, material and
' product list searches, -1 in an ID parameter means no filter. YearSetting is shared state:
' SearchYearSetting fills it and ChangeHeader adds it to the document year, so SearchYearSetting
' must run first for the offset to apply.
Imports POSMySQL.POSControl
Imports System.Data.Odbc


Public Class ClsSql
    ''' <summary>
    ''' Dbutil runs every statement built here: List for queries that return a DataTable, and
    ''' sqlExecute for DropBase.
    ''' </summary>
    Private Dbutil As New CDBUtil
    Private Dbutils As New CDBUtil
    Private ClsFunc As New ClsFunction
    Private ClsCost As New CostingClass.pRoMiSeCosting.CostClass
    ''' <summary>
    ''' This is the offset that ChangeHeader adds to DocumentYear. It is 543 or 0 as set by
    ''' SearchYearSetting, and stays 0 until that method runs.
    ''' </summary>
    Public YearSetting As Integer
    Public WriteOnly Property Status() As String
        Set(ByVal Value As String)
            StatusId = Value
        End Set
    End Property
    Enum GroupBy
        ByVendor = 1
        ByDocNo = 2
        ByDate = 3
        ByLocation = 4
        ByDescription = 5
    End Enum
    Enum TranFer
        TranIn = 1
        TranOut = 2
    End Enum

    ''' <summary>
    ''' Written only through Status; the Integer literal 2 is converted to the string "2".
    ''' </summary>
    Private StatusId As String = 2

    ''' <summary>
    ''' Builds a document number from the type header, a two-digit month, the offset year, a slash
    ''' and a six-digit zero-padded number. For header "PO", month 3, year Y and number 42, the
    ''' result is "PO03" &amp; (Y + YearSetting) &amp; "/000042". Any failure, such as a missing
    ''' column or a DBNull field, returns a single space instead of throwing.
    ''' </summary>
    Public Function ChangeHeader(ByVal Dt As DataTable, ByVal Row As Integer) As String
        Try
            Dim DocNo As String
            Dim DocMonth As String = Dt.Rows(Row)("DocumentMonth")
            Dim DocYear As Integer = Dt.Rows(Row)("DocumentYear")
            Dim DocNumber As String = Dt.Rows(Row)("DocumentNumber")
            If CDbl(DocMonth) < 10 Then
                DocMonth = "0" & DocMonth
            End If
            If DocNumber.Length < 6 Then
                ' Ln makes the loop run 6 minus the length times. For "42", Ln is 3, so iterations
                ' 0 to 3 add four zeros; numbers of six or more digits stay unchanged.
                Dim Ln As Integer = 6 - DocNumber.Length - 1
                For i = 0 To Ln
                    DocNumber = "0" & DocNumber
                Next
            End If
            DocNo = Dt.Rows(Row)("DocumenttypeHeader") & DocMonth & (DocYear + YearSetting) & "/" & DocNumber
            Return DocNo
        Catch ex As Exception
            Return " "
        End Try
    End Function

    ''' <summary>
    ''' Builds the same number as the DataTable overload, but takes the row directly.
    ''' </summary>
    Public Function ChangeHeader(ByVal Dr As DataRow) As String
        Try
            Dim DocNo As String
            Dim DocMonth As String = Dr("DocumentMonth")
            Dim DocYear As Integer = Dr("DocumentYear")
            Dim DocNumber As String = Dr("DocumentNumber")
            If CDbl(DocMonth) < 10 Then
                DocMonth = "0" & DocMonth
            End If
            If DocNumber.Length < 6 Then
                Dim Ln As Integer = 6 - DocNumber.Length - 1
                For i = 0 To Ln
                    DocNumber = "0" & DocNumber
                Next
            End If
            DocNo = Dr("DocumenttypeHeader") & DocMonth & (DocYear + YearSetting) & "/" & DocNumber
            Return DocNo
        Catch ex As Exception
            Return " "
        End Try
    End Function

    ''' <summary>
    ''' Reads the first column of the first Property row: 1 selects an offset of 543 and any other
    ''' value selects 0. The offset is returned as a string. If Property has no rows, an empty
    ''' string is returned and YearSetting keeps its previous value.
    ''' </summary>
    Public Function SearchYearSetting(ByVal ObjConn As OdbcConnection) As String
        Dim Dt As DataTable
        Dim Str As String
        Str = " Select YearSetting From Property "
        Dt = Dbutil.List(Str, ObjConn)
        If Dt.Rows.Count > 0 Then
            If Dt.Rows(0)(0) = 1 Then
                YearSetting = 543
            Else
                YearSetting = 0
            End If
        Else
            Return ""
        End If
        Return YearSetting
    End Function

    Public Function Search_Ip_And_Base(ByVal ObjConn As OdbcConnection, ByVal ProLevelID As Integer) As DataTable
        Dim Str As String
        Str = "select DatabaseName,IpAddress " & _
                " From " & _
                " ProductLevel  " & _
                " where(ProductLevelID =" & CStr(ProLevelID) & ")"
        Return Dbutil.List(Str, ObjConn)
    End Function
    ''' <summary>
    ''' Returns the first IpAddress found; if the level has no row, -1 is returned as the string
    ''' "-1".
    ''' </summary>
    Public Function SearchIP_ProLevel(ByVal Objconn As OdbcConnection, ByVal ProductLevelID As Integer) As String
        Dim strSql As String = "select IpAddress " & _
       " From " & _
       " ProductLevel  " & _
       " where(ProductLevelID =" & ProductLevelID & ")"
        Dim dt As DataTable = Dbutil.List(strSql, Objconn)
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0)(0)
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Lists the product levels reachable through the staff member's role where Isinv is '1',
    ''' ordered by ProductLevelOrder.
    ''' </summary>
    Public Function SearchProLevelID(ByVal ObjConn As OdbcConnection, ByVal StaffID As String, ByVal NotProLevelID As String) As DataTable
        Dim Str As String
        Str = "select p.ProductLevelId,p.ProductLevelName" & _
                " From" & _
                " Staffs s" & _
                " left outer join StaffRoleAccessInventory st on st.StaffRoleID=s.StaffRoleid" & _
                " inner  join ProductLevel p on st.ProductLevelID=p.ProductLevelId where(StaffID ='" & SqlText(StaffID) & "' and Isinv='1')"
        ' NotProLevelID is compared as a string, not a number; the value "-1" adds no exclusion.
        If NotProLevelID > "-1" Then
            Str = Str & " and p.ProductLevelID<>'" & SqlText(NotProLevelID) & "'"
        End If
        Str = Str & " Order By ProductLevelOrder "
        Return Dbutil.List(Str, ObjConn)

    End Function


    Public Function SearchVendorGroup(ByVal ObjConn As OdbcConnection, ByVal ShopID As Integer) As DataTable
        Dim Str As String

        Str = " Select VendorGroupID,VendorGroupCode,VendorGroupName,ShopID" & _
                " from VendorGroup " & _
                " Where deleted=0 " & _
                " Order by VendorGroupName "

        Return Dbutil.List(Str, ObjConn)
    End Function

    ''' <summary>
    ''' The optional group and vendor filters are combined with AND, and -1 leaves either one out.
    ''' Because vg.deleted=0 is in WHERE, a vendor with no matching VendorGroup row is excluded
    ''' despite the outer join.
    ''' </summary>
    Public Function SearchVendor(ByVal ObjConn As OdbcConnection, ByVal VendorGroupID As Integer, ByVal ShopID As Integer, Optional ByVal VendorId As Integer = -1) As DataTable
        Dim Str As String
        Str = " Select v.VendorID,v.VendorCode,v.VendorName" & _
                " From Vendors v left outer join VendorGroup vg on v.VendorGroupid=vg.VendorGroupid " & _
                " Where v.Deleted=0 and vg.deleted=0 "
        If VendorGroupID > -1 Then
            Str = Str & " And v.VendorGroupID=" & CStr(VendorGroupID)
        End If
        If VendorId > -1 Then
            Str = Str & " And v.Vendorid=" & CStr(VendorId)
        End If
        Str = Str & " Order By v.VendorName "

        Return Dbutil.List(Str, ObjConn)
    End Function
    Public Function SearchVendorShopID(ByVal objCnn As Odbc.OdbcConnection, ByVal VendorID As Integer) As Integer
        ' -1 returns at once without a query; a vendor that is not found also gives -1.
        If VendorID = -1 Then
            Return -1
        End If
        Dim strsql As String, dt As DataTable
        strsql = "select ShopID from vendors "
        strsql &= " where VendorID=" & VendorID
        dt = Dbutil.List(strsql, objCnn)
        If dt.Rows.Count > 0 Then
            Return dt.Rows(0).Item("ShopID")
        End If
        Return -1
    End Function

    Public Function SearchVendorShopIDByVendorGroup(ByVal objcnn As OdbcConnection, ByVal VendorGroupID As Integer) As Integer
        Dim strsql As String, dt As DataTable
        strsql = "select ShopID from vendorgroup where VendorGroupID =" & VendorGroupID
        dt = Dbutil.List(strsql, objcnn)
        ' The first row is read without a count check, so a group ID with no row makes Rows(0)
        ' throw.
        Return dt.Rows(0).Item("ShopID")
    End Function

    ''' <summary>
    ''' SelLike sets the VendorCode match: 0 means ends with, 1 starts with, 2 contains, so "A1"
    ''' with 1 gives like 'A1%'. An empty code or any other SelLike adds no code filter. OrderBy 0,
    ''' 1 or 2 picks a sort; other values leave the order to the server.
    ''' </summary>
    Public Function SearchVendorByID(ByVal ObjConn As OdbcConnection, ByVal VendorGroupID As Integer, ByVal ShopID As Integer, ByVal VendorCode As String, ByVal OrderBy As Integer, ByVal SelLike As Integer) As DataTable
        Dim Str As String
        Str = " Select vg.VendorGroupName,v.VendorGroupid,v.VendorID,v.VendorCode,v.VendorName" & _
                " From Vendors v left outer join VendorGroup vg on v.VendorGroupid=vg.VendorGroupid " & _
                " Where v.Deleted=0 and vg.deleted=0 "
        If VendorGroupID > -1 Then
            Str = Str & " And v.VendorGroupID=" & CStr(VendorGroupID)
        End If
        If Not VendorCode = "" Then
            Select Case SelLike
                Case 0
                    Str = Str & " And v.VendorCode like '%" & SqlText(VendorCode) & "'"
                Case 1
                    Str = Str & " And v.VendorCode like '" & SqlText(VendorCode) & "%'"
                Case 2
                    Str = Str & " And v.VendorCode like '%" & SqlText(VendorCode) & "%'"
            End Select
        End If
        Select Case OrderBy
            Case 0
                Str = Str & " Order By v.VendorCode,v.VendorName,vg.vendorGroupName "
            Case 1
                Str = Str & " Order By v.VendorName,v.VendorCode,vg.vendorGroupName "
            Case 2
                Str = Str & " Order By vg.vendorGroupName,v.VendorName,v.VendorID "
        End Select

        Return Dbutil.List(Str, ObjConn)
    End Function
    ''' <summary>
    ''' Works like SearchVendorByID but matches VendorName, with SelLike 0 and 1 swapped: 0 means
    ''' starts with, 1 ends with, 2 contains.
    ''' </summary>
    Public Function SearchVendorByName(ByVal ObjConn As OdbcConnection, ByVal VendorGroupID As Integer, ByVal ShopID As Integer, ByVal VendorName As String, ByVal OrderBy As Integer, ByVal SelLike As Integer) As DataTable
        Dim Str As String
        Str = " Select vg.VendorGroupName,v.VendorGroupid,v.VendorID,v.VendorCode,v.VendorName" & _
                " From Vendors v left outer join VendorGroup vg on v.VendorGroupid=vg.VendorGroupid " & _
                " Where v.Deleted=0 and vg.deleted=0 "
        If VendorGroupID > -1 Then
            Str = Str & " And v.VendorGroupID=" & CStr(VendorGroupID)
        End If
        If Not VendorName = "" Then
            Select Case SelLike
                Case 0
                    Str = Str & " And v.Vendorname like '" & SqlText(VendorName) & "%'"
                Case 1
                    Str = Str & " And v.VendorName like '%" & SqlText(VendorName) & "'"
                Case 2
                    Str = Str & " And v.VendorName like '%" & SqlText(VendorName) & "%'"
            End Select
        End If
        Select Case OrderBy
            Case 0
                Str = Str & " Order By v.VendorCode,v.VendorName,vg.vendorGroupName "
            Case 1
                Str = Str & " Order By v.VendorName,v.VendorCode,vg.vendorGroupName "
            Case 2
                Str = Str & " Order By vg.vendorGroupName,v.VendorName,v.VendorID "
        End Select

        Return Dbutil.List(Str, ObjConn)
    End Function

    Public Function SearchMaterialGroup(ByVal ObjConn As OdbcConnection, ByVal ShopID As Integer) As DataTable
        Dim Str As String
        Str = " Select MaterialGroupID,MaterialGroupCode,MaterialGroupName" &
                " From MaterialGroup " &
                " Where deleted=0 " &
                " Order by MaterialGroupName "

        Return Dbutil.List(Str, ObjConn)
    End Function

    ''' <summary>
    ''' MaterialGroupID goes through CDbl, so a non-numeric value throws; the text is then appended
    ''' without quotes.
    ''' </summary>
    Public Function SearchMaterialDept(ByVal ObjConn As OdbcConnection, ByVal Shopid As Integer, ByVal MaterialGroupID As String) As DataTable
        Dim Str As String
        Str = " Select md.MaterialDeptID,md.MaterialDeptCode,md.MaterialDeptname" & _
                " From MaterialDept md,MaterialGroup mg " & _
                " Where md.Deleted=0  and mg.MaterialGroupID=md.MaterialGroupID And mg.Deleted=0"
        If CDbl(MaterialGroupID) > -1 Then
            Str = Str & " And md.MaterialGroupID=" & MaterialGroupID
        End If
        Str = Str & " Order by md.MaterialDeptName "


        Return Dbutil.List(Str, ObjConn)
    End Function

    Public Function SearchMaterials(ByVal ObjConn As OdbcConnection, ByVal ShopID As Integer, ByVal MaterialGroupID As String, ByVal MaterialDeptID As String) As DataTable
        Dim Str As String
        Str = " Select m.MaterialId,m.MaterialCode,m.Materialname" & _
                " From Materials m,MaterialDept md,MaterialGroup mg " & _
                " where m.deleted=0 and md.MaterialDeptid=m.MaterialDeptid and md.Deleted=0  And md.MaterialGroupid=mg.MaterialGroupid And mg.Deleted=0 "
        ' A department ID above -1 takes precedence over the group ID; with both at -1, every
        ' non-deleted material is returned.
        If CDbl(MaterialDeptID) > -1 Then
            Str = Str & " And md.MaterialDeptid=" & MaterialDeptID
        ElseIf CDbl(MaterialGroupID) > -1 Then
            Str = Str & " And mg.MaterialGroupid=" & MaterialGroupID
        End If
        Str = Str & " Order By m.MaterialName"

        Return Dbutil.List(Str, ObjConn)

    End Function

    ''' <summary>
    ''' Excludes groups flagged Iscomment as well as deleted ones.
    ''' </summary>
    Public Function SearchProductGroup(ByVal objConn As OdbcConnection, ByVal ShopID As Integer) As DataTable
        Dim Str As String
        Str = "select ProductGroupID,ProductGroupCode,ProductGroupName" & _
                " from productgroup " & _
                " where deleted = 0 and Iscomment = 0" & _
                " order by Productgroupname"
        Return Dbutil.List(Str, objConn)
    End Function

    Public Function SearchProductDept(ByVal objConn As OdbcConnection, ByVal ShopID As Integer, ByVal ProductGroupID As String) As DataTable
        Dim str As String
        str = "select pd.ProductDeptID,pd.ProductDeptCode,pd.ProductDeptName" & _
                " from productdept pd, productgroup pg" & _
                " where pg.productgroupid = pd.productgroupid And pd.deleted = 0 And pg.deleted = 0 "
        If CDbl(ProductGroupID) > -1 Then
            str = str & " and pg.ProductGroupID=" & ProductGroupID
        End If
        str = str & " order by pd.productdeptname"
        Return Dbutil.List(str, objConn)
    End Function
    Public Function SearchProduct(ByVal objConn As OdbcConnection, ByVal ShopID As Integer, ByVal ProductGroupID As String, ByVal ProductDeptID As String) As DataTable
        Dim str As String
        str = "select p.ProductID,p.ProductCode,p.ProductName" & _
                " from products p, productdept pd, productgroup pg" & _
                " where p.Deleted = 0 And p.ProductDeptID = pd.ProductDeptID And pd.Deleted = 0 And pd.ProductGroupID = pg.ProductGroupID And pg.Deleted = 0"
        ' As in SearchMaterials, a department ID above -1 takes precedence over the group ID.
        If CDbl(ProductDeptID) > -1 Then
            str = str & " and pd.productdeptid=" & ProductDeptID
        ElseIf CDbl(ProductGroupID) > -1 Then
            str = str & " and pg.ProductGroupID=" & ProductGroupID
        End If
        str = str & " order by p.ProductName1"
        Return Dbutil.List(str, objConn)
    End Function

    ''' <summary>
    ''' Drops the table named by ReportName if it exists; the name is appended exactly as given.
    ''' </summary>
    Public Sub DropBase(ByVal ObjConn As OdbcConnection, ByVal ReportName As String)
        Dim Str As String
        Str = " Drop Table If Exists " & ReportName & ";"
        Dbutil.sqlExecute(Str, ObjConn)
    End Sub

    ''' <summary>
    ''' Returns the first and last name joined by a space, or a single space if the staff ID has no
    ''' row.
    ''' </summary>
    Public Function SearchStaffName(ByVal ObjConn As OdbcConnection, ByVal StaffID As String) As String
        Dim Dt As DataTable
        Dim str As String

        str = " Select StaffFirstName,StafflastName " & _
                " From Staffs" & _
                " Where StaffID='" & SqlText(StaffID) & "'"
        Dt = Dbutil.List(str, ObjConn)
        If Dt.Rows.Count > 0 Then
            Return Dt.Rows(0).Item(0) & " " & Dt.Rows(0).Item(1)
        Else
            Return " "
        End If
    End Function
    ''' <summary>
    ''' Joins the IDs of non-deleted document types with IsAddReduceDoc=1 into comma-separated text,
    ''' e.g. IDs 3 and 7 give "3,7". GROUP BY keeps each ID once, and no rows give an empty string.
    ''' </summary>
    Public Function SearchDocumentTypeIDAddReduce(ByVal ObjCnn As OdbcConnection) As String
        Dim Str As String = ""
        Dim strsql As String, dt As DataTable, i As Integer
        strsql = "select DocumentTypeID from documenttype where IsAddReduceDoc=1 and Deleted=0 group by DocumentTypeID"
        dt = Dbutil.List(strsql, ObjCnn)
        If dt.Rows.Count > 0 Then
            For i = 0 To dt.Rows.Count - 1
                If Str = "" Then
                    Str = dt.Rows(i)("DocumentTypeID").ToString
                Else
                    Str = Str & "," & dt.Rows(i)("DocumentTypeID").ToString
                End If
            Next
            Return Str
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns detail lines of documents whose DocumentIdRef and DocIdRefShopId point at the given
    ''' document and shop. Results are limited to the given ProductId, which must also exist in
    ''' Materials, and ordered by document and shop.
    ''' </summary>
    Public Function Search_Ref_Id_Adjust(ByVal ObjConn As OdbcConnection, ByVal DocID As Integer, ByVal ShopID As Integer, ByVal ProductId As Integer) As DataTable
        Dim Str As String
        Str = " Select dd.* " & _
                " From Document as d inner join DocDetail as dd on d.Documentid=dd.Documentid and d.ShopId=dd.ShopId" & _
                " Inner join  Materials as m on m.materialid=dd.ProductId " & _
                " Where d.DocumentIdRef=" & CStr(DocID) & " And d.DocIdRefShopId=" & CStr(ShopID) & _
                " And dd.ProductId=" & CStr(ProductId) & _
                " Order by d.documentId ,d.ShopId "
        Return Dbutil.List(Str, ObjConn)
    End Function

    ''' <summary>
    ''' Escapes text placed between single quotes. Backslashes are doubled for servers that treat
    ''' them as escape characters, and each quote becomes two, so O'B\x becomes O''B\\x. Nothing
    ''' becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then
            Return ""
        End If
        Return Value.Replace("\", "\\").Replace("'", "''")
    End Function

End Class
