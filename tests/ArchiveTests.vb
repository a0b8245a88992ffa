''' <summary>frmMain lists the saved searches and opens one from its stored results.</summary>
Public Class ArchiveTests

    ''' <summary>
    ''' Each test gets fresh lt_shop and lt_crm databases and a reopened repository, which also
    ''' empties lstAnswered and resets the dialog answers to OK or No.
    ''' </summary>
    Public Sub New()
        SearchTests.MakeShopDatabases()
        OpenRepository()
    End Sub

    ''' <summary>Shows frmMain as the program starts it and opens the saved search gstrProjectID.</summary>
    Private Shared Function OpenSaved() As frmSearchSummary
        Dim strProjectID As String = gstrProjectID
        ' Disposing the default instance makes the next read of Forms.frmMain build a new form, so
        ' its Load runs again as at program start.
        Forms.frmMain.Dispose()
        Dim frmStart As frmMain = Forms.frmMain
        frmStart.Show()
        frmStart.Activate()
        ' Waits up to 10 seconds for the saved search to be listed, matching the first cell of
        ' each row against the copied project ID.
        Assert.True(WaitFor(Function() frmStart.grdSearches.Rows.Cast(Of DataGridViewRow).Any(Function(r) r.Cells(0).Value.ToString = strProjectID), 10))
        ' Making a cell of that row current selects the row, so Open Search acts on the saved
        ' search and not on the first one listed.
        frmStart.grdSearches.CurrentCell = frmStart.grdSearches.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value.ToString = strProjectID).Cells(1)
        frmStart.btnOpenSearch.PerformClick()
        Dim frmSummary As frmSearchSummary = Forms.frmSearchSummary
        Assert.True(WaitFor(Function() frmSummary.lblStatus.Text = "Status: Done."), frmSummary.lblStatus.Text)
        Return frmSummary
    End Function

    <Fact>
    Public Sub SavedSearchOpensWithItsStoredResultsAndCounts()
        Dim frmSummary = Search(Sub(d) d.txtSearchText.Text = "needle", "lt_shop", "lt_crm")
        ClickAndWait(frmSummary, frmSummary.btnGetRowCounts)
        'Stored results, not a new search: the data no longer holds the text
        RunSql("DELETE FROM lt_shop.orders")
        frmSummary = OpenSaved()
        Assert.True(gboolInArchiveMode)
        Assert.Contains("needle", frmSummary.Text)
        Assert.Equal({"lt_crm.v_needles", "lt_shop.customers", "lt_shop.orders"}, Names(frmSummary.grdFound))
        Assert.Equal({"lt_crm.contacts"}, Names(frmSummary.grdNotFound))
        Assert.Equal("Get Archived &Counts", frmSummary.btnGetRowCounts.Text)
        Assert.True(frmSummary.btnGetRowCounts.Enabled And frmSummary.btnGetData.Enabled)
        ClickAndWait(frmSummary, frmSummary.btnGetRowCounts)
        ' These equal the counts taken before the DELETE (orders=2, not 0), so the archived counts
        ' come from what was stored.
        Assert.Equal({"lt_crm.v_needles=1", "lt_shop.customers=1", "lt_shop.orders=2"}, RowCountTests.RowsFound(frmSummary))
    End Sub

    <Fact>
    Public Sub SettingOfZeroLeavesTheArchivedButtonsDisabled()
        Search(Sub(d) d.txtSearchText.Text = "needle", "lt_shop")
        ' Both settings are shared by every test, so the Finally puts them back to "1" even when
        ' an assertion fails.
        Global.SQLLocator.My.MySettings.Default.ShowArchivedRowCounts = "0"
        Global.SQLLocator.My.MySettings.Default.ShowArchivedGetData = "0"
        Try
            Dim frmSummary = OpenSaved()
            ' Two rows: lt_shop.customers and lt_shop.orders, the two lt_shop objects holding the
            ' text.
            Assert.Equal(2, frmSummary.grdFound.Rows.Count)
            Assert.False(frmSummary.btnGetRowCounts.Enabled Or frmSummary.btnGetData.Enabled)
            Assert.True(frmSummary.btnExport.Enabled)
        Finally
            Global.SQLLocator.My.MySettings.Default.ShowArchivedRowCounts = "1"
            Global.SQLLocator.My.MySettings.Default.ShowArchivedGetData = "1"
        End Try
    End Sub

End Class
