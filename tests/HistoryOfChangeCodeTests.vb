' The report page over HTTP, as served by scripts/serve.sh, on history rows that the tests put into its database.
Public Class TestData
    ''' <summary>
    ''' The TEST_DB environment variable overrides the local default connection.
    ''' </summary>
    Public Shared ReadOnly Connection As String = If(Environment.GetEnvironmentVariable("TEST_DB"), "Server=127.0.0.1;Port=3307;Database=pos;Uid=root;SslMode=None")
    ''' <summary>
    ''' Last year keeps every seeded month in the past and inside the year combo, which spans the
    ''' last ten years and this one.
    ''' </summary>
    Public Shared ReadOnly Year As Integer = Date.Today.Year - 1

    Public Sub New()
        ' Rows in the 9000 to 9999 range are deleted before being inserted again, history and
        ' members before the groups and shops they refer to, so every run starts from the same
        ' data. Shop 9031 gets no StaffRoleAccess row for role 1, so it stays out of the role's
        ' shops.
        Execute("DELETE FROM MemberCodeHistory WHERE MemberID BETWEEN 9000 AND 9999",
                "DELETE FROM Members WHERE MemberID BETWEEN 9000 AND 9999",
                "DELETE FROM MemberGroup WHERE MemberGroupID BETWEEN 9000 AND 9999",
                "DELETE FROM StaffRoleAccess WHERE ProductLevelID BETWEEN 9000 AND 9999",
                "DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 9000 AND 9999",
                "INSERT INTO ProductLevel VALUES (9001, 'Test Master North', 1, 0), (9002, 'Test Master South', 1, 0), (9011, 'Test Shop A', 0, 9001)," &
                " (9012, 'Test Shop B', 0, 9001), (9021, 'Test Shop C', 0, 9002), (9031, 'Test Shop Hidden', 0, 9002)",
                "INSERT INTO StaffRoleAccess VALUES (1, 9001), (1, 9002), (1, 9011), (1, 9012), (1, 9021)",
                "INSERT INTO MemberGroup VALUES (9001, 'Test Gold'), (9002, 'Test Silver')",
                "INSERT INTO Members VALUES (9001, 'T001', 'Anna', 9001), (9002, 'T002', 'Ben', 9002), (9003, 'TX100', 'Carl', 9001)",
                "INSERT INTO MemberCodeHistory (MemberID, ShopID, FrontFunctionID, HistoryDateTime) VALUES" &
                $" (9002, 9011, 1, '{Year}-03-05 10:00'), (9001, 9021, 1, '{Year}-03-10 11:00'), (9001, 9011, 2, '{Year}-03-31 23:30')," &
                $" (9003, 9012, 2, '{Year}-04-01 00:00'), (9003, 9031, 1, '{Year}-03-20 09:00')")
    End Sub

    Public Shared Sub Execute(ParamArray statements() As String)
        ' Opens a fresh connection for each call and runs the statements in the order given.
        Using cnn As New MySqlConnection(Connection)
            cnn.Open()
            For Each statement In statements
                Call New MySqlCommand(statement, cnn).ExecuteNonQuery()
            Next
        End Using
    End Sub
End Class

''' <summary>
''' The fixture seeds the database once for the class, while each test gets its own instance and so
''' a freshly opened page.
''' </summary>
Public Class HistoryOfChangeCodeTests
    Implements IClassFixture(Of TestData)

    Private ReadOnly page As New PageClient

    Public Sub New(data As TestData)
        page.Open()
    End Sub

    ' Views the report of a month of the test year, after the changes that are made to the form
    Private Function ViewMonth(month As Integer) As String()()
        page.SetField("cboMonthlyMonth", CStr(month))
        page.SetField("cboMonthlyYear", CStr(TestData.Year))
        page.Post("cmdDisplayReport")
        Return page.Rows()
    End Function

    Private Function Column(rows As String()(), index As Integer) As String()
        Return rows.Select(Function(row) row(index)).ToArray()
    End Function

    <Fact>
    Public Sub OpenPage_ShowsTheConditionsOfTheReport()
        Assert.Contains("<span id=""lblHeader"">History of Activate/ Renew Member</span>", page.Html)
        ' Only the "All" entry and the test shops are compared, since the database may hold other
        ' shops. Test Shop Hidden is absent because role 1 has no access to it.
        Assert.Equal({"----- All Shops -----", "Test Shop A", "Test Shop B", "Test Shop C"}, page.Items("cboShopInfo").Where(Function(shop) shop.StartsWith("-") OrElse shop.StartsWith("Test")))
        Assert.Equal({"Activate Member", "Renew Member"}, page.Items("chklHistoryType"))
        ' Load keeps only checked boxes, so this pair shows the Renew box starting checked.
        Assert.Contains(New KeyValuePair(Of String, String)("chklHistoryType$1", "2"), page.Fields)
        Assert.Equal({"---- All Member Group ----", "Test Gold", "Test Silver"}, page.Items("cboMemberGroup").Where(Function(group) group.StartsWith("-") OrElse group.StartsWith("Test")))
        Assert.Equal({"Order by Member", "Order by Shop"}, page.Items("cboOrderingType"))
        Assert.Equal(12, page.Items("cboMonthlyMonth").Length)
        Assert.Contains("value=""View"" id=""cmdDisplayReport"" />", page.Html)
        ' The print and export block appears only after a report has been viewed.
        Assert.DoesNotContain("dvPrint", page.Html)
    End Sub

    <Fact>
    Public Sub View_MonthOfAllShops_ListsItsEntriesByMember()
        Dim rows = ViewMonth(3)

        Assert.Equal($"History Of Activate/ Renew Member(March {TestData.Year})", page.Div("HeaderResult"))
        Assert.Matches("^Report Date: \d\d \w+ \d{4} \d\d:\d\d:\d\d$", page.Div("CreateReportDate"))
        ' March holds T002 on the 5th, T001 on the 10th and 31st, and TX100 at the hidden shop.
        ' The hidden shop is not in the role's shops, and TX100's other entry is in April, so by
        ' member only T001, T001, T002 remain.
        Assert.Equal({"T001", "T001", "T002"}, Column(rows, 2))
        Assert.Equal({$"10 March {TestData.Year} 11:00:00", "Test Shop C", "T001", "Anna", "Test Gold", "Activate Member"}, rows(0))
        Assert.Equal({"Test Shop A", "Renew Member"}, {rows(1)(1), rows(1)(5)})
        Assert.Contains("Export To Excel", page.Div("dvPrint"))
    End Sub

    <Fact>
    Public Sub View_OrderByShop_ListsEntriesByShopThenTime()
        page.SetField("cboOrderingType", "2")
        Dim rows = ViewMonth(3)

        ' By shop then time: Shop A on the 5th (T002), Shop A on the 31st (T001), then Shop C.
        Assert.Equal({"Test Shop A", "Test Shop A", "Test Shop C"}, Column(rows, 1))
        Assert.Equal({"T002", "T001", "T001"}, Column(rows, 2))
    End Sub

    <Fact>
    Public Sub View_Filters_KeepOnlyTheChosenShopGroupCodeAndType()
        page.SetField("cboShopInfo", "9011")
        Assert.Equal({"Test Shop A", "Test Shop A"}, Column(ViewMonth(3), 1))
        Assert.Equal($"History Of Activate/ Renew Member : Test Shop A(March {TestData.Year})", page.Div("HeaderResult"))

        page.SetField("cboShopInfo", "0")
        page.SetField("cboMemberGroup", "9002")
        ' Group 9002 holds only Ben, whose code is T002.
        Assert.Equal({"T002"}, Column(ViewMonth(3), 2))

        page.SetField("cboMemberGroup", "0")
        page.SetField("txtSearchMemberCode", " TX1 ")
        ' The spaces around TX1 must not stop the match. April holds only TX100's entry of the 1st
        ' at 00:00.
        Assert.Equal({"TX100"}, Column(ViewMonth(4), 2))

        page.SetField("txtSearchMemberCode", "")
        page.CheckItem("Activate Member", False)
        ' With Activate unchecked, only T001's Renew entry of the 31st is left in March.
        Assert.Equal({"Renew Member"}, Column(ViewMonth(3), 5))
    End Sub

    <Fact>
    Public Sub View_Range_EndsWithItsLastDayAlsoWhenTheQueryStringGivesIt()
        page.SetField("ReportDate", "optDateRange")
        page.SetField("cboRangeStartDay", "5")
        page.SetField("cboRangeStartMonth", "3")
        page.SetField("cboRangeEndDay", "10")
        page.SetField("cboRangeEndMonth", "3")
        page.SetField("cboRangeStartYear", CStr(TestData.Year))
        page.SetField("cboRangeEndYear", CStr(TestData.Year))
        page.Post("cmdDisplayReport")
        ' The end day counts whole: the 10th at 11:00 is kept, and member order puts T001 before
        ' T002.
        Assert.Equal({"T001", "T002"}, Column(page.Rows(), 2))
        Assert.EndsWith($"(05 March {TestData.Year}-10 March {TestData.Year})", page.Div("HeaderResult"))

        page.Post("cmdDisplayReport", $"?fromDate={TestData.Year}-03-31&toDate={TestData.Year}-04-01")
        ' The query string overrides the form, and its toDate also counts as a whole day, so the
        ' 00:00 entry of the 1st is listed.
        Assert.Equal({$"31 March {TestData.Year} 23:30:00", $"01 April {TestData.Year} 00:00:00"}, Column(page.Rows(), 0))
    End Sub

    <Fact>
    Public Sub View_InvalidDate_ShowsAnErrorAndNoReport()
        page.SetField("ReportDate", "optDateRange")
        ' The 31st of February is refused, so nothing is queried.
        page.SetField("cboRangeStartDay", "31")
        page.SetField("cboRangeStartMonth", "2")
        page.Post("cmdDisplayReport")

        Assert.Equal("Invalid Select Date", page.Div("errorMsg"))
        Assert.Equal("", page.Div("ResultData"))
    End Sub

    <Fact>
    Public Sub ExportToExcel_SendsTheViewedReportAsASpreadsheetFile()
        ViewMonth(3)
        ' The export is a LinkButton post, answered with a file instead of HTML.
        Dim response = page.PostBack("cmdExportData")
        Dim content = response.Content.ReadAsStringAsync().Result

        Assert.Equal("application/vnd.ms-excel", response.Content.Headers.ContentType.MediaType)
        Assert.Matches("^attachment; filename=HistoryOfReNewActivateMember\d{8}_\d{6}\.xls$", String.Join("", response.Content.Headers.GetValues("Content-Disposition")))
        Assert.Contains($"History Of Activate/ Renew Member(March {TestData.Year})</td></tr><tr><td align=""right"">Report Date: ", content)
        Assert.Contains("<td>Test Shop C</td><td>T001</td><td>Anna</td>", content)
    End Sub

    <Fact>
    Public Sub MasterShop_ListsShopsUnderTheCheckedMasterShops()
        ' The setting is shared by every test, so the Finally block puts it back even when an
        ' assertion fails.
        TestData.Execute("UPDATE BackOfficeSetting SET SettingValue = '1' WHERE SettingName = 'DisplayShopByMasterShop'")
        Try
            ' Reopening makes the page read the setting again.
            page.Open()
            Assert.DoesNotContain("cboShopInfo", page.Html)
            Assert.Equal({"Test Master North", "Test Master South"}, page.Items("chklMasterShop").Where(Function(shop) shop.StartsWith("Test")))

            page.CheckItem("Test Master North", True)
            ' SetField appends, so the last field is the box just checked, and posting it back
            ' acts as its AutoPostBack.
            page.PostBack(page.Fields.Last().Key)
            ' Shops A and B are the ones under master 9001.
            Assert.Equal({"Test Shop A", "Test Shop B"}, page.Items("chklShopInfo"))

            page.CheckItem("Test Shop A", True)
            page.CheckItem("Test Shop B", True)
            ViewMonth(3)
            Assert.Equal($"History Of Activate/ Renew Member : Test Shop A, Test Shop B(March {TestData.Year})", page.Div("HeaderResult"))

            page.SetField("chkSelectAllShop", "on")
            ' Select-all leaves the shop names out of the header. Only Shop A shows because Shop
            ' B's one entry falls in April.
            Assert.Equal({"Test Shop A", "Test Shop A"}, Column(ViewMonth(3), 1))
            Assert.Equal($"History Of Activate/ Renew Member(March {TestData.Year})", page.Div("HeaderResult"))
        Finally
            TestData.Execute("UPDATE BackOfficeSetting SET SettingValue = '0' WHERE SettingName = 'DisplayShopByMasterShop'")
        End Try
    End Sub
End Class
