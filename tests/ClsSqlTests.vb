''' <summary>
''' Runs ClsSql's searches against the example database and checks exact results, row order
''' included. Each test takes its connection in a Using block, so the connection is disposed at the
''' end. Some tests change rows to reach the empty, missing or unknown cases.
''' </summary>
Public Class ClsSqlTests
    Private Sql As New ClsSql

    ''' <summary>
    ''' Reads one column as strings in row order, so each assertion checks the order as well as the
    ''' members.
    ''' </summary>
    Private Shared Function Column(ByVal Dt As DataTable, ByVal Name As String) As String()
        Return Dt.Rows.Cast(Of DataRow).Select(Function(Row) CStr(Row(Name))).ToArray()
    End Function

    <Fact>
    Sub ChangeHeader_PadsTheNumberAndAddsTheYearSetting()
        Dim Dt As New DataTable
        ' DocumenttypeHeader differs only in case from the name Select_Report passes. This works
        ' because DataTable finds a column ignoring case when no exact match exists.
        For Each Name As String In {"DocumenttypeHeader", "DocumentMonth", "DocumentYear", "DocumentNumber"}
            Dt.Columns.Add(Name)
        Next
        Dt.Rows.Add("PO", 3, 2024, 45)
        Dt.Rows.Add("RC", 11, 2024, 1234567)
        Dt.Rows.Add("PO", DBNull.Value, 2024, 45)
        Using Conn = Db.Load()
            ' With the stored 543, the first row becomes PO032567/000045: the year gains 543 and
            ' the number is padded to six digits. A seven-digit number is kept whole, and a null
            ' month gives a single space.
            Assert.Equal("543", Sql.SearchYearSetting(Conn))
            Assert.Equal("PO032567/000045", Sql.ChangeHeader(Dt, 0))
            Assert.Equal("RC112567/1234567", Sql.ChangeHeader(Dt.Rows(1)))
            Assert.Equal(" ", Sql.ChangeHeader(Dt, 2))
            Assert.Equal(" ", Sql.ChangeHeader(Dt.Rows(2)))

            ' With the Property rows deleted, the search returns an empty string and YearSetting
            ' keeps its earlier 543. After 0 is stored and searched again, the year stays 2024, so
            ' the search must run before ChangeHeader for a new setting to apply.
            Db.Run(Conn, "delete from Property")
            Assert.Equal("", Sql.SearchYearSetting(Conn))
            Assert.Equal(543, Sql.YearSetting)
            Db.Run(Conn, "insert into Property values (0)")
            Assert.Equal("0", Sql.SearchYearSetting(Conn))
            Assert.Equal("PO032024/000045", Sql.ChangeHeader(Dt.Rows(0)))
        End Using
    End Sub

    <Fact>
    Sub Inventories_AreReadByLevelAndByTheStaffRole()
        Using Conn = Db.Load()
            Dim Dt As DataTable = Sql.Search_Ip_And_Base(Conn, 2)
            Assert.Equal("kitchen_db", Dt.Rows(0)("DatabaseName"))
            Assert.Equal("127.0.0.2", Dt.Rows(0)("IpAddress"))
            Assert.Equal("127.0.0.4", Sql.SearchIP_ProLevel(Conn, 4))
            ' An unknown level gives the text -1 rather than an error.
            Assert.Equal("-1", Sql.SearchIP_ProLevel(Conn, 99))
            ' Staff 1 may open three inventories and staff 2 only Main; a second argument of 2
            ' narrows staff 1's list to Main and Bar.
            Assert.Equal({"Kitchen", "Main", "Bar"}, Column(Sql.SearchProLevelID(Conn, "1", "-1"), "ProductLevelName"))
            Assert.Equal({"Main", "Bar"}, Column(Sql.SearchProLevelID(Conn, "1", "2"), "ProductLevelName"))
            Assert.Equal({"Main"}, Column(Sql.SearchProLevelID(Conn, "2", "-1"), "ProductLevelName"))
        End Using
    End Sub

    <Fact>
    Sub Vendors_LeaveOutDeletedOnesAndApplyOnlyTheFiltersThatAreSet()
        Using Conn = Db.Load()
            Assert.Equal({"Dry", "Fresh"}, Column(Sql.SearchVendorGroup(Conn, 1), "VendorGroupName"))
            ' O'Brien\Sons holds a quote and a backslash, and it comes back as stored.
            Assert.Equal({"Farm", "Market", "O'Brien\Sons"}, Column(Sql.SearchVendor(Conn, -1, 1), "VendorName"))
            Assert.Equal({"Farm", "Market"}, Column(Sql.SearchVendor(Conn, 1, 1), "VendorName"))
            Assert.Equal({"Market"}, Column(Sql.SearchVendor(Conn, -1, 1, 2), "VendorName"))
            Assert.Equal(2, Sql.SearchVendorShopID(Conn, 3))
            ' SearchVendorShopID gives -1 for an unknown vendor and for -1, while the by-group
            ' search throws for an unknown group.
            Assert.Equal(-1, Sql.SearchVendorShopID(Conn, 99))
            Assert.Equal(-1, Sql.SearchVendorShopID(Conn, -1))
            Assert.Equal(2, Sql.SearchVendorShopIDByVendorGroup(Conn, 2))
            Assert.ThrowsAny(Of Exception)(Function() Sql.SearchVendorShopIDByVendorGroup(Conn, 99))
        End Using
    End Sub

    <Fact>
    Sub SearchVendorByID_MatchesTheCodeByModeAndSorts()
        Using Conn = Db.Load()
            ' With AB, modes 0 and 1 each give one vendor and mode 2 gives both. With empty text,
            ' mode 2 matches all three, and the fifth argument changes their order.
            Assert.Equal({"Farm"}, Column(Sql.SearchVendorByID(Conn, -1, 1, "AB", 1, 0), "VendorName"))
            Assert.Equal({"Market"}, Column(Sql.SearchVendorByID(Conn, -1, 1, "AB", 1, 1), "VendorName"))
            Assert.Equal({"Farm", "Market"}, Column(Sql.SearchVendorByID(Conn, -1, 1, "AB", 1, 2), "VendorName"))
            Assert.Equal({"Market", "O'Brien\Sons", "Farm"}, Column(Sql.SearchVendorByID(Conn, -1, 1, "", 0, 2), "VendorName"))
            Assert.Equal({"O'Brien\Sons", "Farm", "Market"}, Column(Sql.SearchVendorByID(Conn, -1, 1, "AB", 2, 3), "VendorName"))
            Assert.Equal({"Farm", "Market"}, Column(Sql.SearchVendorByID(Conn, 1, 1, "", 1, 0), "VendorName"))
            ' Search text made of a quote and a backslash finds nothing and raises no error.
            Assert.Empty(Sql.SearchVendorByID(Conn, -1, 1, "'\", 1, 2).Rows)
        End Using
    End Sub

    <Fact>
    Sub SearchVendorByName_MatchesTheNameByItsOwnModes()
        Using Conn = Db.Load()
            ' For m, mode 0 gives Market and mode 1 gives Farm, the reverse of the code search's
            ' AB case.
            Assert.Equal({"Market"}, Column(Sql.SearchVendorByName(Conn, -1, 1, "m", 1, 0), "VendorName"))
            Assert.Equal({"Farm"}, Column(Sql.SearchVendorByName(Conn, -1, 1, "m", 1, 1), "VendorName"))
            Assert.Equal({"Farm", "Market"}, Column(Sql.SearchVendorByName(Conn, -1, 1, "m", 1, 2), "VendorName"))
            Assert.Equal({"O'Brien\Sons"}, Column(Sql.SearchVendorByName(Conn, -1, 1, "O'Brien", 0, 0), "VendorName"))
        End Using
    End Sub

    <Fact>
    Sub MaterialsAndProducts_TakeTheDepartmentOverTheGroup()
        Using Conn = Db.Load()
            Assert.Equal({"Drink", "Food"}, Column(Sql.SearchMaterialGroup(Conn, 1), "MaterialGroupName"))
            Assert.Equal({"Grain", "Juice", "Meat"}, Column(Sql.SearchMaterialDept(Conn, 1, "-1"), "MaterialDeptName"))
            Assert.Equal({"Grain", "Meat"}, Column(Sql.SearchMaterialDept(Conn, 1, "1"), "MaterialDeptName"))
            Assert.Equal({"Chicken", "Orange juice", "Pork", "Rice"}, Column(Sql.SearchMaterials(Conn, 1, "-1", "-1"), "MaterialName"))
            ' With department 1 given alongside group 2, the department wins: Chicken and Pork
            ' come back rather than group 2's Orange juice.
            Assert.Equal({"Chicken", "Pork"}, Column(Sql.SearchMaterials(Conn, 1, "2", "1"), "MaterialName"))
            Assert.Equal({"Orange juice"}, Column(Sql.SearchMaterials(Conn, 1, "2", "-1"), "MaterialName"))

            Assert.Equal({"Dishes"}, Column(Sql.SearchProductGroup(Conn, 1), "ProductGroupName"))
            Assert.Equal({"Noodles", "Notes", "Rice dishes"}, Column(Sql.SearchProductDept(Conn, 1, "-1"), "ProductDeptName"))
            Assert.Equal({"Noodles", "Rice dishes"}, Column(Sql.SearchProductDept(Conn, 1, "1"), "ProductDeptName"))
            Assert.Equal({"Pad thai", "Fried rice", "No chili"}, Column(Sql.SearchProduct(Conn, 1, "-1", "-1"), "ProductName"))
            Assert.Equal({"Fried rice"}, Column(Sql.SearchProduct(Conn, 1, "2", "1"), "ProductName"))
            Assert.Equal({"No chili"}, Column(Sql.SearchProduct(Conn, 1, "2", "-1"), "ProductName"))
        End Using
    End Sub

    <Fact>
    Sub SearchStaffName_JoinsTheNamesOrGivesASpace()
        Using Conn = Db.Load()
            Assert.Equal("Ann Lee", Sql.SearchStaffName(Conn, "1"))
            ' An unknown staff member gives a single space, not an empty string.
            Assert.Equal(" ", Sql.SearchStaffName(Conn, "99"))
        End Using
    End Sub

    <Fact>
    Sub SearchDocumentTypeIDAddReduce_ListsTheLiveAdjustmentTypes()
        Using Conn = Db.Load()
            ' The IDs come as a comma list for Find_In_Set in Select_Report. With no adjustment
            ' types the list is empty, and the adjustment report then selects no documents.
            Assert.Equal("10,11", Sql.SearchDocumentTypeIDAddReduce(Conn))
            Db.Run(Conn, "update DocumentType set IsAddReduceDoc=0")
            Assert.Equal("", Sql.SearchDocumentTypeIDAddReduce(Conn))
        End Using
    End Sub

    <Fact>
    Sub Search_Ref_Id_Adjust_ListsMaterialLinesOfTheDocumentsThatReferToADocument()
        Using Conn = Db.Load()
            ' Changing the last argument to 99, or the third to 2, gives no rows.
            Dim Dt As DataTable = Sql.Search_Ref_Id_Adjust(Conn, 1, 1, 1)
            Assert.Equal({"13"}, Column(Dt, "DocumentID"))
            Assert.Equal(2D, CDec(Dt.Rows(0)("Qty")))
            Assert.Empty(Sql.Search_Ref_Id_Adjust(Conn, 1, 1, 99).Rows)
            Assert.Empty(Sql.Search_Ref_Id_Adjust(Conn, 1, 2, 1).Rows)
        End Using
    End Sub

    <Fact>
    Sub DropBase_DropsTheTableAndIgnoresAMissingOne()
        Using Conn = Db.Load()
            Db.Run(Conn, "create table DropMe (a int)")
            ' The second call finds no table and must not throw; Select_Report relies on this when
            ' it drops its work tables before creating them.
            Sql.DropBase(Conn, "DropMe")
            Sql.DropBase(Conn, "DropMe")
            Assert.Equal(0L, CLng(New OdbcCommand("select count(*) from information_schema.tables where table_schema=database() and table_name='dropme'", Conn).ExecuteScalar()))
        End Using
    End Sub
End Class
