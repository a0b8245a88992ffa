Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form
    '
    '   File:   frmSearchSummary.vb
    '
    ' Summary:  Implements the SQL Locator Search Summary interface.
    '
    '   Classes:
    '
    '       Name                                Inherits                    Implements  Summary
    '       ════                                ════════                    ══════════  ═══════
    '       frmSearchSummary                    System.Windows.Forms.Form   None        Implements the SQL Locator Search Results Summary interface, 
    '                                                                                       called after running a search and before viewing the individual
    '                                                                                       search results.
    '
#Region "***** AppDomain Variables and Controls *****"
    ' ******************
    ' *  AppDomain variables and controls 
    ' ******************
    '   Name                                                                Summary
    '   ════                                                                ═══════
    '   intReturnCode                                                       Integer - Stores a return code.
    '   intTableCount                                                       Integer - Stores the table count.
    '   lngStartTime                                                        Long - Stores the process start time.
    '   lngEstimateEndTime                                                  Long - Stores the estimated end time of the currently executing step, based on historical data (may be inaccurate due to current activities being performed by the server, since historical averages aren't adjusted for server activities during the current execution).
    '   boolReadyToRunAsyncQuery0                                           Boolean - Determines if an async query is ready to run or not.
    '   boolReadyToRunAsyncQuery1                                           Boolean - Determines if an async query is ready to run or not.
    '   boolReadyToRunAsyncQuery2                                           Boolean - Determines if an async query is ready to run or not.
    '   boolReadyToRunAsyncQuery3                                           Boolean - Determines if an async query is ready to run or not.
    '   boolReadyToRunAsyncQuery4                                           Boolean - Determines if an async query is ready to run or not.
    '   boolReadyToRunAsyncQuery5                                           Boolean - Determines if an async query is ready to run or not.
    '   boolCheckForAsyncResults0                                           Boolean - Determines if we check for results from an async operation or not.
    '   boolCheckForAsyncResults1                                           Boolean - Determines if we check for results from an async operation or not.
    '   boolCheckForAsyncResults2                                           Boolean - Determines if we check for results from an async operation or not.
    '   boolCheckForAsyncResults3                                           Boolean - Determines if we check for results from an async operation or not.
    '   boolCheckForAsyncResults4                                           Boolean - Determines if we check for results from an async operation or not.
    '   boolCheckForAsyncResults5                                           Boolean - Determines if we check for results from an async operation or not.
    '   waitHandles                                                         System.Threading.WaitHandle - Waits for a signal that reports when the waited task is completed.
    '   AsyncResult0                                                        System.Threading.IAsyncResult - Represents the status of an asynchronous operation.
    '   AsyncResult1                                                        System.Threading.IAsyncResult - Represents the status of an asynchronous operation.
    '   AsyncResult2                                                        System.Threading.IAsyncResult - Represents the status of an asynchronous operation.
    '   AsyncResult3                                                        System.Threading.IAsyncResult - Represents the status of an asynchronous operation.
    '   AsyncResult4                                                        System.Threading.IAsyncResult - Represents the status of an asynchronous operation.
    '   AsyncResult5                                                        System.Threading.IAsyncResult - Represents the status of an asynchronous operation.
    '   connAsync0                                                          SqlConnection - Asynchronous SQL database connection.
    '   connAsync1                                                          SqlConnection - Asynchronous SQL database connection.
    '   connAsync2                                                          SqlConnection - Asynchronous SQL database connection.
    '   connAsync3                                                          SqlConnection - Asynchronous SQL database connection.
    '   connAsync4                                                          SqlConnection - Asynchronous SQL database connection.
    '   connAsync5                                                          SqlConnection - Asynchronous SQL database connection.
    '   cmdAsync0                                                           SqlCommand - Asynchronous SQL command.
    '   cmdAsync1                                                           SqlCommand - Asynchronous SQL command.
    '   cmdAsync2                                                           SqlCommand - Asynchronous SQL command.
    '   cmdAsync3                                                           SqlCommand - Asynchronous SQL command.
    '   cmdAsync4                                                           SqlCommand - Asynchronous SQL command.
    '   cmdAsync5                                                           SqlCommand - Asynchronous SQL command.

#End Region

    Private Sub TimerTrackExists_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerTrackExists.Tick
        Dim strSQL As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Disabled first so the tick acts only once, even when the query below fails.
            TimerTrackExists.Enabled = False
            ' In archive mode nothing is recorded, but the Finally block still sets the status to
            ' Done.
            If Not gboolInArchiveMode Then
                ' The tempdb repository uses its own script variant; both take the same
                ' placeholders.
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strSQL = Replace(My.Resources.TrackExecutionEstimateTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strSQL = Replace(My.Resources.TrackExecutionEstimate, "<<PROJECTID>>", gstrProjectID)
                End If
                strSQL = Replace(strSQL, "<<STAGE>>", "N'CHECK_EXIST_DURATION'")
                ' Unlike the count queries, this call is limited to 60 seconds.
                gExecuteQueryAndReturnNothing(0, strSQL, 60)
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strSQL)
        Finally
            lblStatus.Text = "Status: Done."
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub Timer5_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        Dim strSQL As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Disabled first so this setup runs once per start, whether it succeeds or fails.
            Timer5.Enabled = False
            ' DateAndTime.Timer counts seconds since midnight; CLng rounds it to whole seconds.
            lngStartTime = CLng(DateAndTime.Timer)
            ResetSearchRunDuration()
            ' The buttons stay disabled while the counts run; nothing in this method enables them
            ' again.
            btnGetRowCounts.Enabled = False
            btnGetData.Enabled = False
            btnExport.Enabled = False
            If Not grdFound.Columns(6).Visible Then
                grdFound.Columns(6).Visible = True
            End If
            If Not gboolInArchiveMode Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strSQL = Replace(My.Resources.BuildQueryForCountTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strSQL = Replace(My.Resources.BuildQueryForCount, "<<PROJECTID>>", gstrProjectID)
                End If
                ' A timeout of 0 lets the build query run without limit. The build is skipped in
                ' archive mode.
                intReturnCode = gExecuteQueryAndReturnNothing(0, strSQL, 0)
            End If
            ' This check comes after the count-query build, so that build still runs when the grid
            ' is empty. The Finally block still restores the cursor on this early exit.
            If grdFound.Rows.Count = 0 Then
                Timer6.Enabled = False
                ProgressBar1.Visible = False
                Exit Sub
            End If
            ProgressBar1.Minimum = 0
            ' Maximum is Rows.Count - 1 because the bar's value is the zero-based row index. For
            ' example, 10 rows give a range of 0 to 9.
            ProgressBar1.Maximum = grdFound.Rows.Count - 1
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            ' -1 marks that no row has been dispatched yet; it sits one below the first grid row
            ' index, 0.
            intTableCount = -1
            ' Every slot is cleared first so that slots left over from an earlier run with more
            ' rows do not stay ready.
            boolReadyToRunAsyncQuery0 = False
            boolReadyToRunAsyncQuery1 = False
            boolReadyToRunAsyncQuery2 = False
            boolReadyToRunAsyncQuery3 = False
            boolReadyToRunAsyncQuery4 = False
            boolReadyToRunAsyncQuery5 = False
            ' When multiple threads are off, only slot 0 runs, whatever the row count. Otherwise
            ' the slot count is the row count capped at six: 9 rows still give six slots.
            If grdFound.Rows.Count = 1 Or Not gboolUseMultipleThreads Then
                ' New WaitHandle(n) makes n+1 elements, so the array length equals the number of
                ' slots flagged ready. For example, 3 rows gives WaitHandle(2), which has three
                ' elements for slots 0 to 2. Each slot writes its handle at its own index, so a
                ' slot flagged ready beyond the array would throw.
                waitHandles = New WaitHandle(0) {}
                boolReadyToRunAsyncQuery0 = True
            ElseIf grdFound.Rows.Count = 2 Then
                waitHandles = New WaitHandle(1) {}
                boolReadyToRunAsyncQuery0 = True
                boolReadyToRunAsyncQuery1 = True
            ElseIf grdFound.Rows.Count = 3 Then
                waitHandles = New WaitHandle(2) {}
                boolReadyToRunAsyncQuery0 = True
                boolReadyToRunAsyncQuery1 = True
                boolReadyToRunAsyncQuery2 = True
            ElseIf grdFound.Rows.Count = 4 Then
                waitHandles = New WaitHandle(3) {}
                boolReadyToRunAsyncQuery0 = True
                boolReadyToRunAsyncQuery1 = True
                boolReadyToRunAsyncQuery2 = True
                boolReadyToRunAsyncQuery3 = True
            ElseIf grdFound.Rows.Count = 5 Then
                waitHandles = New WaitHandle(4) {}
                boolReadyToRunAsyncQuery0 = True
                boolReadyToRunAsyncQuery1 = True
                boolReadyToRunAsyncQuery2 = True
                boolReadyToRunAsyncQuery3 = True
                boolReadyToRunAsyncQuery4 = True
            ElseIf grdFound.Rows.Count > 5 Then
                waitHandles = New WaitHandle(5) {}
                boolReadyToRunAsyncQuery0 = True
                boolReadyToRunAsyncQuery1 = True
                boolReadyToRunAsyncQuery2 = True
                boolReadyToRunAsyncQuery3 = True
                boolReadyToRunAsyncQuery4 = True
                boolReadyToRunAsyncQuery5 = True
            End If
            ' Zero means there is no estimate yet for this run.
            lngEstimateEndTime = 0
            ' Timer6 is enabled last, only after the handle array and every slot flag are set.
            Timer6.Enabled = True
        Catch ex As Exception
            ' Both timers are stopped so that a failed start does not go on to dispatch queries.
            Timer5.Enabled = False
            Timer6.Enabled = False
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strSQL)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Starts the count query for grid row intTableCount on slot intAsync (0 to 5). The caller must
    ''' set intTableCount to a valid row index and pass a slot that fits waitHandles. Any other
    ''' intAsync value builds the SQL but starts nothing.
    ''' </summary>
    Private Sub Timer6LoadAsyncQueries(ByVal intAsync As Integer)
        Dim strSQL As String = ""
        Try
            ' The value must lie between 0 and the Maximum set in Timer5_Tick, otherwise the
            ' assignment throws and the catch below cancels the run.
            ProgressBar1.Value = intTableCount
            ProgressBar1.Visible = True
            ' The estimate label is cleared and hidden each time a row is dispatched; this method
            ' never shows it.
            lblEstimate.Text = ""
            lblEstimate.Visible = False
            ' The estimate is set only when the row's flag cells match the chosen search type and
            ' date filter. Rows that do not match leave lngEstimateEndTime at its previous value.
            If My.Forms.frmSearchDefinition.rdoSearchText.Checked Then
                If My.Forms.frmSearchDefinition.chkDateFilter.Checked Then
                    If grdFound.Rows(intTableCount).Cells(7).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "1" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            ' Cell 11 is added as seconds to the current time of day. For example,
                            ' a Timer of 3600 plus a cell value of "45" gives 3645. An empty cell
                            ' leaves the estimate unchanged.
                            lngEstimateEndTime = CLng(DateAndTime.Timer) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If
                    End If
                Else
                    If grdFound.Rows(intTableCount).Cells(7).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "0" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            lngEstimateEndTime = CLng(DateAndTime.Timer) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If
                    End If
                End If
            ElseIf My.Forms.frmSearchDefinition.rdoSearchNumbers.Checked Then
                If My.Forms.frmSearchDefinition.chkDateFilter.Checked Then
                    If grdFound.Rows(intTableCount).Cells(8).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "1" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            lngEstimateEndTime = CLng(DateAndTime.Timer) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If
                    End If
                Else
                    If grdFound.Rows(intTableCount).Cells(8).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "0" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            lngEstimateEndTime = CLng(DateAndTime.Timer) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If
                    End If
                End If
            ElseIf My.Forms.frmSearchDefinition.rdoSearchDates.Checked Then
                ' A date search takes the estimate only from rows with cell 9 = "1" and both cells
                ' 7 and 8 = "0". The date filter checkbox is not consulted here.
                If grdFound.Rows(intTableCount).Cells(9).Value = "1" And grdFound.Rows(intTableCount).Cells(7).Value = "0" And grdFound.Rows(intTableCount).Cells(8).Value = "0" Then
                    If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                        lngEstimateEndTime = CLng(DateAndTime.Timer) + grdFound.Rows(intTableCount).Cells(11).Value
                    End If
                End If
            End If
            If gstrRepositoryDatabaseName = "tempdb" Then
                strSQL = Replace(My.Resources.RunQueryForCountTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                strSQL = Replace(My.Resources.RunQueryForCount, "<<PROJECTID>>", gstrProjectID)
            End If
            ' The row's object identifier is taken from cell 0.
            strSQL = Replace(strSQL, "<<DBOBJECTID>>", CStr(grdFound.Rows(intTableCount).Cells(0).Value))
            If gboolInArchiveMode Then
                ' The RERUN placeholder becomes "0" in archive mode and "1" otherwise.
                strSQL = Replace(strSQL, "<<RERUN>>", "0")
            Else
                strSQL = Replace(strSQL, "<<RERUN>>", "1")
            End If
            If intAsync = 0 Then
                ' The slot's connection is opened only when it is closed, so one connection stays
                ' open across all the rows this slot runs.
                If connAsync0.State = ConnectionState.Closed Then
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    ' Cleared because the same command object is reused for every row on this
                    ' slot.
                    .Parameters.Clear()
                    .CommandText = strSQL
                    ' 0 removes the command timeout, so a long count on a large table is not cut
                    ' off.
                    .CommandTimeout = 0
                End With
                AsyncResult0 = cmdAsync0.BeginExecuteReader()
                ' Stored at the slot's own index so that waitHandles(n) always belongs to slot n.
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                ' Set only after BeginExecuteReader returns, so a failed start never leaves the
                ' slot marked for result checking.
                boolCheckForAsyncResults0 = True
            ElseIf intAsync = 1 Then
                If connAsync1.State = ConnectionState.Closed Then
                    connAsync1.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync1.Open()
                End If
                With cmdAsync1
                    .Connection = connAsync1
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQL
                    .CommandTimeout = 0
                End With
                AsyncResult1 = cmdAsync1.BeginExecuteReader()
                waitHandles(1) = AsyncResult1.AsyncWaitHandle
                boolCheckForAsyncResults1 = True
            ElseIf intAsync = 2 Then
                If connAsync2.State = ConnectionState.Closed Then
                    connAsync2.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync2.Open()
                End If
                With cmdAsync2
                    .Connection = connAsync2
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQL
                    .CommandTimeout = 0
                End With
                AsyncResult2 = cmdAsync2.BeginExecuteReader()
                waitHandles(2) = AsyncResult2.AsyncWaitHandle
                boolCheckForAsyncResults2 = True
            ElseIf intAsync = 3 Then
                If connAsync3.State = ConnectionState.Closed Then
                    connAsync3.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync3.Open()
                End If
                With cmdAsync3
                    .Connection = connAsync3
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQL
                    .CommandTimeout = 0
                End With
                AsyncResult3 = cmdAsync3.BeginExecuteReader()
                waitHandles(3) = AsyncResult3.AsyncWaitHandle
                boolCheckForAsyncResults3 = True
            ElseIf intAsync = 4 Then
                If connAsync4.State = ConnectionState.Closed Then
                    connAsync4.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync4.Open()
                End If
                With cmdAsync4
                    .Connection = connAsync4
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQL
                    .CommandTimeout = 0
                End With
                AsyncResult4 = cmdAsync4.BeginExecuteReader()
                waitHandles(4) = AsyncResult4.AsyncWaitHandle
                boolCheckForAsyncResults4 = True
            ElseIf intAsync = 5 Then
                If connAsync5.State = ConnectionState.Closed Then
                    connAsync5.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync5.Open()
                End If
                With cmdAsync5
                    .Connection = connAsync5
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQL
                    .CommandTimeout = 0
                End With
                AsyncResult5 = cmdAsync5.BeginExecuteReader()
                waitHandles(5) = AsyncResult5.AsyncWaitHandle
                boolCheckForAsyncResults5 = True
            End If
            ' intTableCount is zero-based, so row 0 is shown as "1 out of N".
            lblXofY.Text = "Scanning table/view: " & (intTableCount + 1) & " out of " & grdFound.Rows.Count
            lblXofY.Visible = True
        Catch ex As Exception
            ' CancelAsync runs before the modal message box, so it does not wait for the user to
            ' dismiss it.
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strSQL)
        End Try
    End Sub

End Class
