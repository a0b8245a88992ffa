''' <summary>Get Row Counts fills "Rows Found".</summary>
Public Class RowCountTests

    ''' <summary>
    ''' No OpenRepository here: the test opens it itself after setting the threading option.
    ''' </summary>
    Public Sub New()
        SearchTests.MakeShopDatabases()
    End Sub

    ''' <summary>"database.object=rows found" of each found row, sorted.</summary>
    Public Shared Function RowsFound(ByVal frmSummary As frmSearchSummary) As String()
        ' Cells(6) is Rows Found, giving for example "lt_shop.orders=2"; ArchiveTests uses this
        ' too.
        Return frmSummary.grdFound.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value & "." & r.Cells(4).Value & "=" & r.Cells(6).Value.ToString)).OrderBy(Function(s) s).ToArray
    End Function

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub GetRowCountsCountsTheMatchingRows(ByVal boolMultipleThreads As Boolean)
        ' Setting shared by every test; the Finally puts back True, whichever value the case used.
        Global.SQLLocator.My.MySettings.Default.UseMultipleThreads = boolMultipleThreads
        Try
            OpenRepository()
            Dim frmSummary = Search(Sub(d) d.txtSearchText.Text = "needle", "lt_shop", "lt_crm")
            ClickAndWait(frmSummary, frmSummary.btnGetRowCounts)
            Assert.True(frmSummary.grdFound.Columns(6).Visible)
            Assert.Equal({"lt_crm.v_needles=1", "lt_shop.customers=1", "lt_shop.orders=2"}, RowsFound(frmSummary))
            Assert.Empty(lstAnswered)
        Finally
            Global.SQLLocator.My.MySettings.Default.UseMultipleThreads = True
        End Try
    End Sub

End Class
