''' <summary>Start, search, schedule, time limit, Stop, total rows, size.</summary>
Public Class SearchTests

    ''' <summary>
    ''' Fresh test databases and the default repository; RepositoryInTempdbSearchesTheSame reopens
    ''' on tempdb afterwards.
    ''' </summary>
    Public Sub New()
        MakeShopDatabases()
        OpenRepository()
    End Sub

    ''' <summary>lt_shop and lt_crm: the text "needle" stands in customers, orders and the view v_needles.</summary>
    Public Shared Sub MakeShopDatabases()
        ' The rows decide the other tests: credit 500 is the only number in 400 to 600, born 1985
        ' the only date in 1984 to 1986, and orders 2 and 3 hold needle in either case.
        MakeDatabase("lt_shop",
            "CREATE TABLE lt_shop.customers (name VARCHAR(50), born DATETIME, credit DECIMAL(10, 2))",
            "INSERT INTO lt_shop.customers VALUES ('Alice Needle', '1985-05-01', 10.50), ('Bob', '1990-01-01', 500)",
            "CREATE TABLE lt_shop.orders (id INT, note VARCHAR(100), placed DATE)",
            "INSERT INTO lt_shop.orders VALUES (1, 'hay', '2020-02-01'), (2, 'a needle here', '2020-06-01'), (3, 'more NEEDLE', '2021-06-01')",
            "CREATE TABLE lt_shop.codes (code INT)",
            "INSERT INTO lt_shop.codes VALUES (7)")
        ' Made after lt_shop because the view reads lt_shop.customers; it finds one row, Alice
        ' Needle, so lt_crm has one found object.
        MakeDatabase("lt_crm",
            "CREATE TABLE lt_crm.contacts (email VARCHAR(80))",
            "INSERT INTO lt_crm.contacts VALUES ('x@example.com')",
            "CREATE VIEW lt_crm.v_needles AS SELECT name FROM lt_shop.customers WHERE name LIKE '%Needle%'")
    End Sub

    Private Shared Sub SearchText(ByVal frmDefinition As frmSearchDefinition)
        frmDefinition.rdoSearchText.Checked = True
        frmDefinition.txtSearchText.Text = "needle"
    End Sub

    <Fact>
    Public Sub TextSearchSplitsObjectsIntoFoundAndNotFound()
        Dim frmSummary = Search(AddressOf SearchText, "lt_shop", "lt_crm")
        Assert.Equal({"lt_crm.v_needles", "lt_shop.customers", "lt_shop.orders"}, Names(frmSummary.grdFound))
        Assert.Equal({"lt_crm.contacts"}, Names(frmSummary.grdNotFound))
        ' The found count is the number of found objects: customers, orders and v_needles.
        Assert.Equal("3", frmSummary.lblFoundCount.Text)
        Assert.Empty(lstAnswered)
    End Sub

    <Fact>
    Public Sub NumberSearchTestsNumberColumnsOnly()
        Dim frmSummary = Search(Sub(d)
                                    d.rdoSearchNumbers.Checked = True
                                    d.numNumberFrom.Value = 400
                                    d.numNumberTo.Value = 600
                                End Sub, "lt_shop", "lt_crm")
        ' customers is found through credit 500; codes (7) and orders (ids 1 to 3) hold only
        ' numbers outside 400 to 600, and lt_crm, with no number column, is in neither grid.
        Assert.Equal({"lt_shop.customers"}, Names(frmSummary.grdFound))
        Assert.Equal({"lt_shop.codes", "lt_shop.orders"}, Names(frmSummary.grdNotFound))
    End Sub

    <Fact>
    Public Sub DateSearchTestsDateColumnsOnly()
        Dim frmSummary = Search(Sub(d)
                                    d.rdoSearchDates.Checked = True
                                    d.pickerDateFrom.Value = #1/1/1984#
                                    d.pickerDateTo.Value = #1/1/1986#
                                End Sub, "lt_shop", "lt_crm")
        Assert.Equal({"lt_shop.customers"}, Names(frmSummary.grdFound))
        ' Only objects with a date column are tested: orders, dated 2020 and 2021, lands in
        ' NotFound, while codes and lt_crm appear in neither grid.
        Assert.Equal({"lt_shop.orders"}, Names(frmSummary.grdNotFound))
    End Sub

    <Fact>
    Public Sub DateFilterKeepsOnlyRowsDatedInTheRange()
        Dim frmSummary = Search(Sub(d)
                                    SearchText(d)
                                    d.chkDateFilter.Checked = True
                                    d.pickerDateFrom.Value = #1/1/2020#
                                    d.pickerDateTo.Value = #12/31/2020#
                                End Sub, "lt_shop", "lt_crm")
        ' Only order 2 (2020-06-01) holds needle inside 2020; order 3 is dated 2021, customers has
        ' no date in range, and the lt_crm objects have no date column, so they land in NotFound.
        Assert.Equal({"lt_shop.orders"}, Names(frmSummary.grdFound))
        Assert.Equal({"lt_crm.contacts", "lt_crm.v_needles", "lt_shop.customers"}, Names(frmSummary.grdNotFound))
    End Sub

    <Fact>
    Public Sub RepositoryInTempdbSearchesTheSame()
        ' Puts the repository in tempdb for this test only; the next test's constructor reopens
        ' the default one.
        OpenRepository("tempdb")
        Dim frmSummary = Search(AddressOf SearchText, "lt_shop", "lt_crm")
        Assert.Equal({"lt_crm.v_needles", "lt_shop.customers", "lt_shop.orders"}, Names(frmSummary.grdFound))
        ' The search project row must have been written once into tempdb.
        Assert.Equal(1, CInt(QueryValue("SELECT COUNT(*) FROM tempdb.SearchProject WHERE ProjectID = " & gstrProjectID)))
    End Sub

    <Theory>
    <InlineData(1, True)>
    <InlineData(3, True)>
    <InlineData(8, True)>
    <InlineData(8, False)>
    Public Sub EveryObjectIsSearchedOnceWithOneSlotOrSix(ByVal intTables As Integer, ByVal boolMultipleThreads As Boolean)
        ' Odd-numbered tables hold needle and even ones hay; with 8 tables that gives 4 found and
        ' 4 not found, with 3 tables 2 and 1.
        Dim strStatements As New List(Of String)
        For intTable As Integer = 1 To intTables
            strStatements.Add("CREATE TABLE lt_many.t" & intTable & " (note VARCHAR(20))")
            strStatements.Add("INSERT INTO lt_many.t" & intTable & " VALUES ('" & If(intTable Mod 2 = 1, "needle", "hay") & "')")
        Next
        MakeDatabase("lt_many", strStatements.ToArray)
        Global.SQLLocator.My.MySettings.Default.UseMultipleThreads = boolMultipleThreads
        Try
            OpenRepository()
            Dim frmSummary = Search(AddressOf SearchText, "lt_many")
            ' (n + 1) \ 2 counts the odd numbers from 1 to n, for example 2 when n is 3.
            Assert.Equal((intTables + 1) \ 2, frmSummary.grdFound.Rows.Count)
            Assert.Equal(intTables \ 2, frmSummary.grdNotFound.Rows.Count)
            Assert.Empty(lstAnswered)
        Finally
            Global.SQLLocator.My.MySettings.Default.UseMultipleThreads = True
        End Try
    End Sub

    <Fact>
    Public Sub LaterSearchGetsTheRecordedDurationsOfEachStage()
        ' Without earlier estimates for lt_shop, the durations shown in the second search can only
        ' come from the stages run below.
        RunSql("DELETE FROM SQLLocatorRepository.ExecutionEstimate WHERE DatabaseName = 'lt_shop'")
        Dim frmSummary = Search(AddressOf SearchText, "lt_shop")
        ClickAndWait(frmSummary, frmSummary.btnGetRowCounts)
        frmSummary.grdFound.SelectAll()
        ' The Get Data dialog is only closed; running it is enough to record that stage.
        AnswerDialogs({"Close"}, New Dictionary(Of String, Action(Of Form)) From {{"frmSelectTablesForData", Sub(f) Return}})
        frmSummary.btnGetData.PerformClick()
        frmSummary = Search(AddressOf SearchText, "lt_shop")
        ' On the second search, each of these three cells of every found row must hold a whole
        ' number.
        For Each intCell As Integer In {10, 11, 12}
            Assert.All(frmSummary.grdFound.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Matches("^\d+$", r.Cells(intCell).Value.ToString))
        Next
    End Sub

    <Fact>
    Public Sub ScheduledSearchWaitsForItsTime()
        ' The scheduled start lies 4 seconds ahead, so the waiting status is checked within 5
        ' seconds.
        Dim dateStart As Date = Now.AddSeconds(4)
        Dim frmSummary = StartSearch(Sub(d)
                                         SearchText(d)
                                         d.chkSchedule.Checked = True
                                         d.pickerScheduleDate.Value = dateStart
                                         d.pickerScheduleTime.Value = dateStart
                                     End Sub, "lt_shop")
        Assert.True(WaitFor(Function() frmSummary.lblStatus.Text.StartsWith("Status: Waiting until "), 5))
        Assert.True(WaitFor(Function() frmSummary.lblStatus.Text = "Status: Done."))
        ' One second of slack on the scheduled time.
        Assert.True(Now >= dateStart.AddSeconds(-1))
        ' The lt_shop objects holding the text: customers and orders.
        Assert.Equal(2, frmSummary.grdFound.Rows.Count)
    End Sub

    ''' <summary>lt_slow.slow_v takes 20 seconds to read.</summary>
    Private Shared Function StartSlowSearch(ByVal setup As Action(Of frmSearchDefinition)) As frmSearchSummary
        ' SLEEP(20) returns 0 once it has waited, so the view yields its single needle row only
        ' after 20 seconds.
        MakeDatabase("lt_slow", "CREATE VIEW lt_slow.slow_v AS SELECT 'needle' AS t FROM DUAL WHERE SLEEP(20) = 0")
        Return StartSearch(Sub(d)
                               SearchText(d)
                               setup(d)
                           End Sub, "lt_slow")
    End Function

    <Fact>
    Public Sub TimeLimitStopsASlowSearch()
        Dim frmSummary = StartSlowSearch(Sub(d)
                                             d.chkMaxSearch.Checked = True
                                             ' A 2 second limit; the 10 second wait below is far
                                             ' under the view's 20 seconds, so the status must
                                             ' come from the limit.
                                             d.numMaxSearchQuantity.Value = 2
                                             d.cmbMaxSearchUnit.SelectedItem = "seconds"
                                         End Sub)
        Assert.True(WaitFor(Function() frmSummary.lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit.", 10), frmSummary.lblStatus.Text)
        Assert.False(frmSummary.btnStop.Enabled)
    End Sub

    <Fact>
    Public Sub StopSearchAnsweredYesCancelsTheQuery()
        Dim frmSummary = StartSlowSearch(Sub(d) d.chkMaxSearch.Checked = False)
        ' Waiting for Stop to be enabled and the status to read Scanning means the slow query is
        ' already running.
        Assert.True(WaitFor(Function() frmSummary.btnStop.Enabled And frmSummary.lblStatus.Text.StartsWith("Scanning"), 10))
        Dim dateClicked As Date = Now
        ' Answers the confirmation box that Stop shows.
        AnswerDialogs({"Yes"})
        frmSummary.btnStop.PerformClick()
        Assert.True(WaitFor(Function() frmSummary.lblStatus.Text = "Status: Search Cancelled.", 5))
        ' Well under the 20 seconds the view takes, so the running query was cancelled and not
        ' waited out.
        Assert.True((Now - dateClicked).TotalSeconds < 5)
        Assert.Equal({"Stop Search: Yes"}, lstAnswered.ToArray)
    End Sub

    <Fact>
    Public Sub DisplayTotalRowsShowsTheRowCountColumn()
        Dim frmSummary = Search(AddressOf SearchText, "lt_shop")
        frmSummary.chkShowTotalRecords.Checked = True
        Assert.True(frmSummary.grdFound.Columns(5).Visible And frmSummary.grdNotFound.Columns(5).Visible)
        ' Total rows in the table: 2 for customers, 3 for orders.
        Assert.Equal({"2", "3"}, frmSummary.grdFound.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(5).Value.ToString).OrderBy(Function(s) s).ToArray)
        frmSummary.chkShowTotalRecords.Checked = False
        Assert.False(frmSummary.grdFound.Columns(5).Visible)
    End Sub

    <Fact>
    Public Sub SummaryReopensAtTheSizeItClosedAt()
        Dim frmSummary = Search(AddressOf SearchText, "lt_shop")
        ' The size is kept on Close and used by the next summary; OpenRepository zeroes the stored
        ' size, so this holds only within one test.
        frmSummary.Size = New Drawing.Size(900, 640)
        frmSummary.btnClose.PerformClick()
        frmSummary = Search(AddressOf SearchText, "lt_shop")
        Assert.Equal(New Drawing.Size(900, 640), frmSummary.Size)
    End Sub

End Class
