Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form

    'Declare a variable to track how long a query has run

    'Create a variable to hold the predicated query completion time

    'Create a variable to hold the date/time to cancel a long running query

#Region "Threading stuff for executing SQL related work in a separate thread so the UI thread remains responsive"

    'Handles to track async results as async sql commands are running

    'Dedicated connections for async sql commands

    'Variables to keep track of multiple threads checking list of search tables
#End Region

    'Function to run when searching of supported tables/columns has completed
    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick
        Dim strPrevSQL As String = ""

        ' Polled by Timer6. Each tick refreshes the elapsed and estimated times, lets each idle
        ' slot claim the next table in grdFound and reads at most one finished result. It then
        ' wraps up when all six slots are idle, and enforces the time limit.
        Try
            Dim strRowsToScan As String

            'Update the caption with the query time in seconds at the start of the query
            lblQueryTime.Text = "Timer: " & CLng(DateAndTime.Timer) - lngStartTime & " seconds. "

            'Update the caption with the predicated query completion time
            If lngEstimateEndTime > CLng(DateAndTime.Timer) Then
                ' The & operator binds looser than -, so the subtraction is done before the text
                ' is joined. With an end time of 36300 and Timer at 36125 this shows "Estimated
                ' Time Left: 175 seconds". Once the end time is reached the label is hidden rather
                ' than showing zero or a negative number.
                lblEstimate.Text = "Estimated Time Left: " & lngEstimateEndTime - CLng(DateAndTime.Timer) & " seconds"

                'Force the control to be visible before sending updates
                lblEstimate.Visible = True
            Else
                lblEstimate.Text = ""

                'Force the control to be hidden before sending updates
                lblEstimate.Visible = False
            End If

            'Check if expected results from an async subqueries are available
            If boolReadyToRunAsyncQuery0 Then

                'Increment the counter
                intTableCount += 1

                'Set the table count used by thread 0 to track which table its currently searching
                intTableCountQuery0 = intTableCount

                'Check this count against the total number of tables that need to be scanned
                If intTableCount < grdFound.Rows.Count Then
                    ' Slots claim tables in order 0 to 5 within one tick, each taking the next
                    ' row. Past the last row nothing is queued, but the ready flag below is still
                    ' cleared. Once its check flag is clear too, the slot counts as idle in the
                    ' finish test.
                    strRowsToScan = "?"

                    'Show the number of rows that will be searched in the current table
                    If IsNumeric(grdFound.Rows(intTableCountQuery0).Cells(5).Value.ToString) Then
                        ' Column 5 must hold a value; IsNumeric only chooses between the formatted
                        ' count and "?". FormatNumber with 0 decimals turns "1234567" into
                        ' "1,234,567" under a comma-grouping culture.
                        strRowsToScan = FormatNumber(grdFound.Rows(intTableCountQuery0).Cells(5).Value.ToString, 0)
                    End If

                    'Show the table being scanned
                    lblStatus.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus.Visible = True

                    'Queue up the query
                    Timer6LoadAsyncQueries(0)
                End If

                'Reset the synchronization flag so the next thread can execute
                boolReadyToRunAsyncQuery0 = False

                'Enable the stop processing button
                btnStop.Enabled = True
            End If

            'Check if expected results from an async subqueries are available
            If boolReadyToRunAsyncQuery1 Then

                'Increment the counter
                intTableCount += 1

                'Set the table count used by thread 1 to track which table its currently searching
                intTableCountQuery1 = intTableCount

                'Check this count against the total number of tables that need to be scanned
                If intTableCount < grdFound.Rows.Count Then
                    strRowsToScan = "?"

                    'Show the number of rows that will be searched in the current table
                    If IsNumeric(grdFound.Rows(intTableCountQuery1).Cells(5).Value.ToString) Then
                        strRowsToScan = FormatNumber(grdFound.Rows(intTableCountQuery1).Cells(5).Value.ToString, 0)
                    End If

                    'Show the table being scanned
                    lblStatus2.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus2.Visible = True

                    'Queue up the query
                    Timer6LoadAsyncQueries(1)
                End If

                'Reset the synchronization flag so the next thread can execute
                boolReadyToRunAsyncQuery1 = False

                'Enable the stop processing button
                btnStop.Enabled = True
            End If

            'Check if expected results from an async subqueries are available
            If boolReadyToRunAsyncQuery2 Then

                'Increment the counter
                intTableCount += 1

                'Set the table count used by thread 2 to track which table its currently searching
                intTableCountQuery2 = intTableCount

                'Check this count against the total number of tables that need to be scanned
                If intTableCount < grdFound.Rows.Count Then
                    strRowsToScan = "?"

                    'Show the number of rows that will be searched in the current table
                    If IsNumeric(grdFound.Rows(intTableCountQuery2).Cells(5).Value.ToString) Then
                        strRowsToScan = FormatNumber(grdFound.Rows(intTableCountQuery2).Cells(5).Value.ToString, 0)
                    End If

                    'Show the table being scanned
                    lblStatus3.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus3.Visible = True

                    'Queue up the query
                    Timer6LoadAsyncQueries(2)
                End If

                'Reset the synchronization flag so the next thread can execute
                boolReadyToRunAsyncQuery2 = False

                'Enable the stop processing button
                btnStop.Enabled = True
            End If

            'Check if expected results from an async subqueries are available
            If boolReadyToRunAsyncQuery3 Then

                'Increment the counter
                intTableCount += 1

                'Set the table count used by thread 3 to track which table its currently searching
                intTableCountQuery3 = intTableCount

                'Check this count against the total number of tables that need to be scanned
                If intTableCount < grdFound.Rows.Count Then
                    strRowsToScan = "?"

                    'Show the number of rows that will be searched in the current table
                    If IsNumeric(grdFound.Rows(intTableCountQuery3).Cells(5).Value.ToString) Then
                        strRowsToScan = FormatNumber(grdFound.Rows(intTableCountQuery3).Cells(5).Value.ToString, 0)
                    End If

                    'Show the table being scanned
                    lblStatus4.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus4.Visible = True

                    'Queue up the query
                    Timer6LoadAsyncQueries(3)
                End If

                'Reset the synchronization flag so the next thread can execute
                boolReadyToRunAsyncQuery3 = False

                'Enable the stop processing button
                btnStop.Enabled = True
            End If

            'Check if expected results from an async subqueries are available
            If boolReadyToRunAsyncQuery4 Then

                'Increment the counter
                intTableCount += 1

                'Set the table count used by thread 4 to track which table its currently searching
                intTableCountQuery4 = intTableCount

                'Check this count against the total number of tables that need to be scanned
                If intTableCount < grdFound.Rows.Count Then
                    strRowsToScan = "?"

                    'Show the number of rows that will be searched in the current table
                    If IsNumeric(grdFound.Rows(intTableCountQuery4).Cells(5).Value.ToString) Then
                        strRowsToScan = FormatNumber(grdFound.Rows(intTableCountQuery4).Cells(5).Value.ToString, 0)
                    End If

                    'Show the table being scanned
                    lblStatus5.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus5.Visible = True

                    'Queue up the query
                    Timer6LoadAsyncQueries(4)
                End If

                'Reset the synchronization flag so the next thread can execute
                boolReadyToRunAsyncQuery4 = False

                'Enable the stop processing button
                btnStop.Enabled = True
            End If

            'Check if expected results from an async subqueries are available
            If boolReadyToRunAsyncQuery5 Then

                'Increment the counter
                intTableCount += 1

                'Set the table count used by thread 5 to track which table its currently searching
                intTableCountQuery5 = intTableCount

                'Check this count against the total number of tables that need to be scanned
                If intTableCount < grdFound.Rows.Count Then
                    strRowsToScan = "?"

                    'Show the number of rows that will be searched in the current table
                    If IsNumeric(grdFound.Rows(intTableCountQuery5).Cells(5).Value.ToString) Then
                        strRowsToScan = FormatNumber(grdFound.Rows(intTableCountQuery5).Cells(5).Value.ToString, 0)
                    End If

                    'Show the table being scanned
                    lblStatus6.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus6.Visible = True

                    'Queue up the query
                    Timer6LoadAsyncQueries(5)
                End If

                'Reset the synchronization flag so the next thread can execute
                boolReadyToRunAsyncQuery5 = False

                'Enable the stop processing button
                btnStop.Enabled = True
            End If

            ' The tick waits on the handles and refreshes the buttons only while at least one slot
            ' has a command outstanding.
            If boolCheckForAsyncResults0 Or boolCheckForAsyncResults1 Or boolCheckForAsyncResults2 Or boolCheckForAsyncResults3 Or boolCheckForAsyncResults4 Or boolCheckForAsyncResults5 Then

                Dim drMulti0 As SqlClient.SqlDataReader
                Dim drMulti1 As SqlClient.SqlDataReader
                Dim drMulti2 As SqlClient.SqlDataReader
                Dim drMulti3 As SqlClient.SqlDataReader
                Dim drMulti4 As SqlClient.SqlDataReader
                Dim drMulti5 As SqlClient.SqlDataReader

                'Declare a variable to walk the rows of the datagridview
                Dim intRow As Integer

                'Declare a variable to hold the index of an event
                Dim intEventIndex As Integer

                'Wait for an event, at most 10 milliseconds
                intEventIndex = System.Threading.WaitHandle.WaitAny(PendingWaitHandles(), 10, False)

                'Branch based on the event
                Select Case intEventIndex
                    ' WaitAny returns the index of a signalled handle, and each Case ends the
                    ' command of the slot with that number. So waitHandles(i) has to be the handle
                    ' of AsyncResult i, for i = 0 to 5. When several are signalled the lowest
                    ' index is returned, so only one slot is read per tick and the rest wait for
                    ' later ticks.
                    Case 0
                        ' AsyncResult0 completed.
                        drMulti0 = cmdAsync0.EndExecuteReader(AsyncResult0)

                        ' In archive mode the reader carries pairs of key and count. In live mode
                        ' it carries the count alone in column 0.
                        If gboolInArchiveMode Then
                            If drMulti0.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti0.Read() = True
                                    For intRow = 0 To Me.grdFound.Rows.Count - 1
                                        ' Archive rows are matched to the grid by the text of
                                        ' column 0. Only the first grid row with that text gets
                                        ' the count, and reader rows with no matching grid row are
                                        ' dropped.
                                        If Me.grdFound.Rows(intRow).Cells(0).Value.ToString = drMulti0.Item(0).ToString Then

                                            'Export the cell value to the datagridview
                                            Me.grdFound.Rows(intRow).Cells(6).Value = drMulti0(1)

                                            'Exit the For-Next
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If

                            ' One archive result fills every row, so the shared cursor jumps to
                            ' the last row. With 10 rows it becomes 9. The next slot that claims a
                            ' table takes it to 10, fails the bound check and queues nothing,
                            ' which winds the search down.
                            intTableCount = grdFound.Rows.Count - 1
                        Else
                            ' The count goes to the row this slot claimed, not to the shared
                            ' cursor, which other slots may have moved on since. If the reader
                            ' returns several rows the last one wins. If it returns none the cell
                            ' keeps its old value.
                            If drMulti0.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti0.Read() = True
                                    'Export the cell value to the datagridview
                                    Me.grdFound.Rows(intTableCountQuery0).Cells(6).Value = drMulti0(0)
                                End While
                            End If
                        End If

                        ' The reader must be closed before this slot's dedicated connection can
                        ' run its next command.
                        If Not drMulti0.IsClosed Then drMulti0.Close()

                        'allow the next async query to be run
                        boolCheckForAsyncResults0 = False
                        ' Setting the ready flag hands the slot back to the top of the next tick,
                        ' where it claims the next table.
                        boolReadyToRunAsyncQuery0 = True

                    Case 1
                        ' AsyncResult1 completed.
                        drMulti1 = cmdAsync1.EndExecuteReader(AsyncResult1)

                        If gboolInArchiveMode Then
                            If drMulti1.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti1.Read() = True
                                    For intRow = 0 To Me.grdFound.Rows.Count - 1
                                        If Me.grdFound.Rows(intRow).Cells(0).Value.ToString = drMulti1.Item(0).ToString Then

                                            'Export the cell value to the datagridview
                                            Me.grdFound.Rows(intRow).Cells(6).Value = drMulti1(1)

                                            'Exit the For-Next
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If

                            intTableCount = grdFound.Rows.Count - 1
                        Else
                            If drMulti1.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti1.Read() = True
                                    'Export the cell value to the datagridview
                                    Me.grdFound.Rows(intTableCountQuery1).Cells(6).Value = drMulti1(0)
                                End While
                            End If
                        End If

                        If Not drMulti1.IsClosed Then drMulti1.Close()

                        'allow the next async query to be run
                        boolCheckForAsyncResults1 = False
                        boolReadyToRunAsyncQuery1 = True

                    Case 2
                        ' AsyncResult2 completed.
                        drMulti2 = cmdAsync2.EndExecuteReader(AsyncResult2)

                        If gboolInArchiveMode Then
                            If drMulti2.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti2.Read() = True
                                    For intRow = 0 To Me.grdFound.Rows.Count - 1
                                        If Me.grdFound.Rows(intRow).Cells(0).Value.ToString = drMulti2.Item(0).ToString Then

                                            'Export the cell value to the datagridview
                                            Me.grdFound.Rows(intRow).Cells(6).Value = drMulti2(1)

                                            'Exit the For-Next
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If

                            intTableCount = grdFound.Rows.Count - 1
                        Else
                            If drMulti2.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti2.Read() = True
                                    'Export the cell value to the datagridview
                                    Me.grdFound.Rows(intTableCountQuery2).Cells(6).Value = drMulti2(0)
                                End While
                            End If
                        End If


                        If Not drMulti2.IsClosed Then drMulti2.Close()

                        'allow the next async query to be run
                        boolCheckForAsyncResults2 = False
                        boolReadyToRunAsyncQuery2 = True

                    Case 3
                        ' AsyncResult3 completed.
                        drMulti3 = cmdAsync3.EndExecuteReader(AsyncResult3)

                        If gboolInArchiveMode Then
                            If drMulti3.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti3.Read() = True
                                    For intRow = 0 To Me.grdFound.Rows.Count - 1
                                        If Me.grdFound.Rows(intRow).Cells(0).Value.ToString = drMulti3.Item(0).ToString Then

                                            'Export the cell value to the datagridview
                                            Me.grdFound.Rows(intRow).Cells(6).Value = drMulti3(1)

                                            'Exit the For-Next
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If

                            intTableCount = grdFound.Rows.Count - 1
                        Else
                            If drMulti3.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti3.Read() = True
                                    'Export the cell value to the datagridview
                                    Me.grdFound.Rows(intTableCountQuery3).Cells(6).Value = drMulti3(0)
                                End While
                            End If
                        End If

                        If Not drMulti3.IsClosed Then drMulti3.Close()

                        'allow the next async query to be run
                        boolCheckForAsyncResults3 = False
                        boolReadyToRunAsyncQuery3 = True

                    Case 4
                        ' AsyncResult4 completed.
                        drMulti4 = cmdAsync4.EndExecuteReader(AsyncResult4)

                        If gboolInArchiveMode Then
                            If drMulti4.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti4.Read() = True
                                    For intRow = 0 To Me.grdFound.Rows.Count - 1
                                        If Me.grdFound.Rows(intRow).Cells(0).Value.ToString = drMulti4.Item(0).ToString Then

                                            'Export the cell value to the datagridview
                                            Me.grdFound.Rows(intRow).Cells(6).Value = drMulti4(1)

                                            'Exit the For-Next
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If

                            intTableCount = grdFound.Rows.Count - 1
                        Else
                            If drMulti4.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti4.Read() = True
                                    'Export the cell value to the datagridview
                                    Me.grdFound.Rows(intTableCountQuery4).Cells(6).Value = drMulti4(0)
                                End While
                            End If
                        End If

                        If Not drMulti4.IsClosed Then drMulti4.Close()

                        'allow the next async query to be run
                        boolCheckForAsyncResults4 = False
                        boolReadyToRunAsyncQuery4 = True

                    Case 5
                        ' AsyncResult5 completed.
                        drMulti5 = cmdAsync5.EndExecuteReader(AsyncResult5)

                        If gboolInArchiveMode Then
                            If drMulti5.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti5.Read() = True
                                    For intRow = 0 To Me.grdFound.Rows.Count - 1
                                        If Me.grdFound.Rows(intRow).Cells(0).Value.ToString = drMulti5.Item(0).ToString Then

                                            'Export the cell value to the datagridview
                                            Me.grdFound.Rows(intRow).Cells(6).Value = drMulti5(1)

                                            'Exit the For-Next
                                            Exit For
                                        End If
                                    Next
                                End While
                            End If

                            intTableCount = grdFound.Rows.Count - 1
                        Else
                            If drMulti5.HasRows Then
                                'Populate the row count column for each table/column in the datagridview
                                While drMulti5.Read() = True
                                    'Export the cell value to the datagridview
                                    Me.grdFound.Rows(intTableCountQuery5).Cells(6).Value = drMulti5(0)
                                End While
                            End If
                        End If

                        If Not drMulti5.IsClosed Then drMulti5.Close()

                        'allow the next async query to be run
                        boolCheckForAsyncResults5 = False
                        boolReadyToRunAsyncQuery5 = True

                    ' If no handle is signalled within 10 milliseconds, nothing is read this tick
                    ' and the check flags stay set for the next one.
                    Case WaitHandle.WaitTimeout
                End Select

                'Enable the Data Export button if possible
                If grdFound.Rows.Count > 0 Or grdNotFound.Rows.Count > 0 Then
                    Me.btnExport.Enabled = True
                End If

                'Enable buttons for viewing data if possible
                If grdFound.Rows.Count > 0 Then
                    Me.btnGetData.Enabled = True
                    If gboolInArchiveMode Then
                        ' In archive mode this reruns on every tick while a result is still
                        ' outstanding, not only once.
                        ShowArchive()
                    End If
                End If
            End If

            ' The search is finished only when no slot is waiting on a result and none is about to
            ' claim a table. A slot whose result was read on this tick is still marked ready. The
            ' finish is therefore seen one tick later, after that slot has found no table left to
            ' claim.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False And _
                boolCheckForAsyncResults1 = False And boolReadyToRunAsyncQuery1 = False And _
                boolCheckForAsyncResults2 = False And boolReadyToRunAsyncQuery2 = False And _
                boolCheckForAsyncResults3 = False And boolReadyToRunAsyncQuery3 = False And _
                boolCheckForAsyncResults4 = False And boolReadyToRunAsyncQuery4 = False And _
                boolCheckForAsyncResults5 = False And boolReadyToRunAsyncQuery5 = False Then

                ' All six connection objects must exist by the time this runs, even for slots that
                ' never got a table. State on Nothing throws and lands in the Catch.
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()
                If connAsync1.State = ConnectionState.Open Then connAsync1.Close()
                If connAsync2.State = ConnectionState.Open Then connAsync2.Close()
                If connAsync3.State = ConnectionState.Open Then connAsync3.Close()
                If connAsync4.State = ConnectionState.Open Then connAsync4.Close()
                If connAsync5.State = ConnectionState.Open Then connAsync5.Close()

                btnStop.Enabled = False
                ' Normal completion stops the polling here; the other place it stops is the Catch.
                Timer6.Enabled = False
                ProgressBar1.Visible = False

                'Update the caption with the query time in seconds at the end of the query
                lblQueryTime.Text = "Timer: " & CLng(DateAndTime.Timer) - lngStartTime & " seconds. "

                'Update the caption with the predicated query completion time
                lblEstimate.Text = ""
                lblEstimate.Visible = False

                lblXofY.Text = ""
                lblXofY.Visible = False

                lblStatus.Text = "Status: Done."
                lblStatus2.Text = ""
                lblStatus3.Text = ""
                lblStatus4.Text = ""
                lblStatus5.Text = ""
                lblStatus6.Text = ""

                lblStatus2.Visible = False
                lblStatus3.Visible = False
                lblStatus4.Visible = False
                lblStatus5.Visible = False
                lblStatus6.Visible = False

                'Enable the get row count button if at least one table had matches
                If grdFound.Rows.Count > 0 Then btnGetRowCounts.Enabled = True

                'Track the search execution in the repository if live execution
                TimerTrackCounts.Enabled = True
            End If

            'Terminate this form if the user has limited the number of minutes to run the query/scan
            'Once the scan interval expires, the while loop is delayed until all queries are canceled
            If frmSearchDefinition.chkMaxSearch.Checked Then

                ' This runs after the finish block. A search that has just completed has its
                ' connections closed and its check flags clear, so it is not reported as stopped.
                ' While anything is still open after the limit, the cancel and the message repeat
                ' on every tick.
                If Now > dateMaxSearchTime Then
                    If boolCheckForAsyncResults0 Or connAsync0.State = ConnectionState.Open Or _
                        boolCheckForAsyncResults1 Or connAsync1.State = ConnectionState.Open Or _
                        boolCheckForAsyncResults2 Or connAsync2.State = ConnectionState.Open Or _
                        boolCheckForAsyncResults3 Or connAsync3.State = ConnectionState.Open Or _
                        boolCheckForAsyncResults4 Or connAsync4.State = ConnectionState.Open Or _
                        boolCheckForAsyncResults5 Or connAsync5.State = ConnectionState.Open Then

                        CancelAsync()
                        lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."
                    End If
                End If
            End If
        Catch ex As Exception
            ' The timer is turned off before the modal message box, because Windows Forms timers
            ' keep ticking while it is shown and each tick could raise the same error again.
            Timer6.Enabled = False

            'Terminate queries
            CancelAsync()

            Me.ProgressBar1.Visible = False

            'Update the caption with the query time in seconds at the end of the query
            lblQueryTime.Text = "Timer: " & CLng(DateAndTime.Timer) - lngStartTime & " seconds. "
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strPrevSQL)
        Finally
            ' This runs on every tick, so the form cursor goes back to the default on the first
            ' tick whatever set it before.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' One-shot handler. It is enabled when the count stage finishes and records that stage's
    ''' duration in the repository, for live searches only.
    ''' </summary>
    Private Sub TimerTrackCounts_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTrackCounts.Tick
        Dim strSQL As String = ""

        ' The timer is turned off first so the insert runs once per enabling, even if it is slow
        ' or fails.
        Try
            'Disable the timer until the insert statement completes OR the timer is turned back on (when necessary)
            TimerTrackCounts.Enabled = False

            ' Archive searches record nothing, but they still reach Finally.
            If gboolInArchiveMode = False Then
                ' A repository in tempdb has its own form of the statement in resources.
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strSQL = Replace(My.Resources.TrackExecutionEstimateTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strSQL = Replace(My.Resources.TrackExecutionEstimate, "<<PROJECTID>>", gstrProjectID)
                End If

                ' The stage goes into the SQL text as a Unicode string literal, quotes and N
                ' prefix included.
                strSQL = Replace(strSQL, "<<STAGE>>", "N'GET_ROW_COUNTS_DURATION'")

                'Execute the SQL
                gExecuteQueryAndReturnNothing(0, strSQL, 60)
                ' A Return inside Try still runs Finally. The status therefore reads "Done." on
                ' every path, including archive mode and after an error.
                Return
            End If
        Catch ex As Exception
            TimerTrackCounts.Enabled = False

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strSQL)
        Finally
            'Update the caption with the query completed message
            lblStatus.Text = "Status: Done."

            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
