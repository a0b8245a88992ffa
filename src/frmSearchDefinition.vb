''' <summary>
''' Defines a search: a text, a number range or a date range, an optional date filter, the
''' databases to search, a schedule and a time limit. Its search button saves the definition and
''' opens the summary.
''' </summary>
Public Class frmSearchDefinition

    ''' <summary>A short text of the definition, shown in the summary's title.</summary>
    Public strShortenedSearchDefinition As String = ""

    Private Sub frmSearchDefinition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cmbMaxSearchUnit.SelectedItem = "minutes"
            lstDatabases.Items.AddRange(gListDatabases())
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' The new ProjectID is computed inside the INSERT as MAX plus one, with COALESCE giving 1
        ' on an empty table; for example, a highest id of 7 gives 8. The INSERT returns no result
        ' set, so the trailing SELECT is the first one and ExecuteScalar reads the new id from it.
        Dim strSQL As String = "INSERT INTO SearchProject (ProjectID, SearchType, SearchText, NumberFrom, NumberTo, DateFrom, DateTo, DateFilter, ShortDefinition, CreatedDate) " & _
            "SELECT COALESCE(MAX(ProjectID), 0) + 1, @SearchType, @SearchText, @NumberFrom, @NumberTo, @DateFrom, @DateTo, @DateFilter, @ShortDefinition, CURRENT_TIMESTAMP FROM SearchProject; " & _
            "SELECT MAX(ProjectID) FROM SearchProject;"
        Dim strSearchType As String
        Try
            If rdoSearchNumbers.Checked Then
                strSearchType = "Number"
                ' The decimal values are converted to text by concatenation, giving for example
                ' "Numbers 1 to 100".
                strShortenedSearchDefinition = "Numbers " & numNumberFrom.Value & " to " & numNumberTo.Value
            ElseIf rdoSearchDates.Checked Then
                strSearchType = "Date"
                strShortenedSearchDefinition = "Dates " & pickerDateFrom.Text & " to " & pickerDateTo.Text
            Else
                strSearchType = "Text"
                ' The doubled quotes put literal quote marks around the search text, for example
                ' Text "abc".
                strShortenedSearchDefinition = "Text """ & txtSearchText.Text & """"
            End If
            ' A date search already shows its own range, so the date filter suffix is added only
            ' for text and number searches.
            If chkDateFilter.Checked And strSearchType <> "Date" Then
                strShortenedSearchDefinition = strShortenedSearchDefinition & ", dated " & pickerDateFrom.Text & " to " & pickerDateTo.Text
            End If
            ' The checked databases are joined with commas and the whole text is cut to its first
            ' 200 characters, for example 'Text "abc" in Sales, HR'; with nothing checked, it ends
            ' in " in ".
            strShortenedSearchDefinition = Strings.Left(strShortenedSearchDefinition & " in " & Join(lstDatabases.CheckedItems.Cast(Of String).ToArray, ", "), 200)

            Dim cmd As New SqlCommand(strSQL, gconnRepository)
            ' Every parameter is sent whatever the search type, so the fields that type does not
            ' use store the controls' current values.
            cmd.Parameters.AddWithValue("@SearchType", strSearchType)
            cmd.Parameters.AddWithValue("@SearchText", txtSearchText.Text)
            cmd.Parameters.AddWithValue("@NumberFrom", numNumberFrom.Value)
            cmd.Parameters.AddWithValue("@NumberTo", numNumberTo.Value)
            cmd.Parameters.AddWithValue("@DateFrom", pickerDateFrom.Value)
            cmd.Parameters.AddWithValue("@DateTo", pickerDateTo.Value)
            ' Stored as 1 or 0, which is what btnOpenSearch_Click compares against "1".
            cmd.Parameters.AddWithValue("@DateFilter", If(chkDateFilter.Checked, 1, 0))
            cmd.Parameters.AddWithValue("@ShortDefinition", strShortenedSearchDefinition)
            gstrProjectID = cmd.ExecuteScalar().ToString

            strSQL = "INSERT INTO SearchProjectDatabase (ProjectID, DatabaseName) VALUES (@ProjectID, @DatabaseName);"
            ' Each checked database gets one row under the new ProjectID; with none checked, no
            ' rows are written.
            For Each strDatabaseName As String In lstDatabases.CheckedItems
                ' A new command for each row, because adding the same parameter names to a reused
                ' command would give it duplicates.
                cmd = New SqlCommand(strSQL, gconnRepository)
                cmd.Parameters.AddWithValue("@ProjectID", CInt(gstrProjectID))
                cmd.Parameters.AddWithValue("@DatabaseName", strDatabaseName)
                cmd.ExecuteNonQuery()
            Next

            ' Leaving archive mode lets the summary build and run the count queries with RERUN set
            ' to "1".
            gboolInArchiveMode = False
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
