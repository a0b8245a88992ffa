''' <summary>
''' The start: connects to the repository, lists the saved searches, starts a new search or opens
''' a saved one in archive mode.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The repository must be opened before ListSearches, which reads gconnRepository.
            gOpenRepository(My.Settings.RepositoryConnectionString)
            ListSearches()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Activated fires each time this form regains focus, for example after the definition form
    ''' saves a search, so the list picks up new rows.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ListSearches()
    End Sub

    ''' <summary>Fills the list of saved searches, newest first.</summary>
    Private Sub ListSearches()
        Dim strSQL As String = "SELECT ProjectID, ShortDefinition AS Search, CreatedDate AS Created FROM SearchProject ORDER BY ProjectID DESC;"
        Try
            ' If opening the repository failed in Load, this returns quietly, so later activations
            ' do not raise another error box.
            If gconnRepository Is Nothing OrElse gconnRepository.State <> ConnectionState.Open Then Exit Sub
            Dim dtSearches As New DataTable
            dtSearches.Load(gExecuteQueryAndReturnDataReader(0, strSQL, gconnRepository, False, 60))
            grdSearches.DataSource = dtSearches
            ' Column 0 holds ProjectID; it stays hidden but btnOpenSearch_Click still reads it
            ' from the current row.
            grdSearches.Columns(0).Visible = False
            grdSearches.Columns(1).Width = 330
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strSQL)
        End Try
    End Sub

    Private Sub btnNewSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSearch.Click
        frmSearchDefinition.Show()
        frmSearchDefinition.Activate()
    End Sub

    ''' <summary>Opens the chosen saved search's summary from its stored results.</summary>
    Private Sub btnOpenSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenSearch.Click, grdSearches.CellDoubleClick
        Dim strSQL As String = "SELECT ShortDefinition, SearchType, DateFilter FROM SearchProject WHERE ProjectID = @ProjectID;"
        Try
            ' With no current row, for example when the list is empty, there is nothing to open.
            If grdSearches.CurrentRow Is Nothing Then Exit Sub
            ' The id is kept as a string and converted back with CInt for the query parameter.
            gstrProjectID = grdSearches.CurrentRow.Cells(0).Value.ToString
            ' Archive mode tells the summary's count code to skip the build and tracking steps and
            ' to pass "0" for RERUN.
            gboolInArchiveMode = True
            gstrShowArchivedGetData = My.Settings.ShowArchivedGetData
            gstrShowArchivedRowCounts = My.Settings.ShowArchivedRowCounts

            Dim cmd As New SqlCommand(strSQL, gconnRepository)
            cmd.Parameters.AddWithValue("@ProjectID", CInt(gstrProjectID))
            Dim objReader As SqlDataReader = cmd.ExecuteReader()
            ' One row is expected for the ProjectID key; its columns are read below before the
            ' reader closes.
            objReader.Read()
            'A fresh definition form: no schedule and no time limit for an archived search
            frmSearchDefinition.Dispose()
            ' After Dispose, the next reference to the default instance creates a new form, and
            ' its controls are set without showing it. The summary's count code reads these radio
            ' buttons and chkDateFilter to decide which rows give a time estimate.
            frmSearchDefinition.strShortenedSearchDefinition = objReader("ShortDefinition").ToString
            ' The type strings "Text", "Number" and "Date" match those btnSearch_Click writes, so
            ' exactly one button ends up checked for a stored search.
            frmSearchDefinition.rdoSearchText.Checked = (objReader("SearchType").ToString = "Text")
            frmSearchDefinition.rdoSearchNumbers.Checked = (objReader("SearchType").ToString = "Number")
            frmSearchDefinition.rdoSearchDates.Checked = (objReader("SearchType").ToString = "Date")
            ' btnSearch_Click stores DateFilter as 1 or 0, so only "1" checks the box.
            frmSearchDefinition.chkDateFilter.Checked = (objReader("DateFilter").ToString = "1")
            ' Closed before going on, because a SqlConnection without multiple active result sets
            ' allows only one open reader, and gconnRepository is shared.
            objReader.Close()

            ' Disposing first makes Show open a new summary instance instead of reusing one from
            ' an earlier search.
            frmSearchSummary.Dispose()
            frmSearchSummary.Show()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strSQL)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
