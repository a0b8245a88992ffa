''' <summary>
''' Lists the tables and views where the open summary found the search (its selected rows chosen)
''' and shows the rows of the chosen ones that match the search, one tab each.
''' </summary>
Public Class frmSelectTablesForData

    'DBObjectID of each item of lstTables
    Dim strDBObjectID As New List(Of String)

    Private Sub frmSelectTablesForData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each rowFound As DataGridViewRow In frmSearchSummary.grdFound.Rows
            strDBObjectID.Add(rowFound.Cells(0).Value.ToString)
            lstTables.Items.Add(rowFound.Cells(2).Value & "." & rowFound.Cells(3).Value & "." & rowFound.Cells(4).Value, rowFound.Selected)
        Next
        ShowData()
    End Sub

    Private Sub btnShowData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowData.Click
        ShowData()
    End Sub

    ''' <summary>
    ''' Runs GetDataForObject for each chosen object and shows its rows in a tab of its own; a live
    ''' search then records the durations as N'GET_DATA_DURATION'.
    ''' </summary>
    Private Sub ShowData()
        Dim strSQL As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            tabData.TabPages.Clear()
            For Each intIndex As Integer In lstTables.CheckedIndices
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strSQL = Replace(My.Resources.GetDataForObjectTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strSQL = Replace(My.Resources.GetDataForObject, "<<PROJECTID>>", gstrProjectID)
                End If
                strSQL = Replace(strSQL, "<<DBOBJECTID>>", strDBObjectID(intIndex))
                Dim dtData As New DataTable
                dtData.Load(gExecuteQueryAndReturnDataReader(0, strSQL, gconnRepository, False, 0))
                Dim grdData As New DataGridView With {.DataSource = dtData, .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
                Dim tabPage As New TabPage(lstTables.Items(intIndex).ToString)
                tabPage.Controls.Add(grdData)
                tabData.TabPages.Add(tabPage)
            Next
            If Not gboolInArchiveMode And lstTables.CheckedIndices.Count > 0 Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strSQL = Replace(My.Resources.TrackExecutionEstimateTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strSQL = Replace(My.Resources.TrackExecutionEstimate, "<<PROJECTID>>", gstrProjectID)
                End If
                gExecuteQueryAndReturnNothing(0, Replace(strSQL, "<<STAGE>>", "N'GET_DATA_DURATION'"), 60)
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strSQL)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
