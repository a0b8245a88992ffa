Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    'variables to store found tables and views

    'Variables to store search criteria for each database object

    'variables to store search duration of each database object

    'variable that stores search time

    'Limit User Control

    'Multi-Threading related variables

#End Region

#Region "User Control Custom Subs"

    Private Sub ResetSearchRunDuration()
        Try
            'This Sub will re-set the Max Search Time from NOW
            If frmSearchDefinition.chkMaxSearch.Checked = True Then
                ' Any unit text other than these three leaves dateMaxSearchTime as it was.
                Select Case frmSearchDefinition.cmbMaxSearchUnit.SelectedItem
                    Case "minutes"
                        dateMaxSearchTime = DateAdd(DateInterval.Minute, frmSearchDefinition.numMaxSearchQuantity.Value, Now)
                    Case "hours"
                        dateMaxSearchTime = DateAdd(DateInterval.Hour, frmSearchDefinition.numMaxSearchQuantity.Value, Now)
                    Case "seconds"
                        dateMaxSearchTime = DateAdd(DateInterval.Second, frmSearchDefinition.numMaxSearchQuantity.Value, Now)
                End Select
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub ShowArchive()
        Try
            'Only made available in Search Summary screen if user is in archive mode

            'Make Get DAta button available only if we need them for archived header/results
            If gboolInArchiveMode = True Then
                ' The archive settings are compared as the text "1". Get Data also needs at least
                ' one found row.
                If (gstrShowArchivedGetData = "1" And grdFound.Rows.Count > 0) Then
                    btnGetData.Enabled = True
                Else
                    btnGetData.Enabled = False
                End If

                'Make Get Row Counts button available only if we need them for archived header/results
                If gstrShowArchivedRowCounts = "1" And grdFound.Rows.Count > 0 Then
                    btnGetRowCounts.Enabled = True
                Else
                    btnGetRowCounts.Enabled = False
                End If

                'Make Export button visible
                If grdFound.Rows.Count > 0 Or grdNotFound.Rows.Count > 0 Then
                    btnExport.Enabled = True
                End If
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")

        End Try

    End Sub


#End Region

#Region "User Control Handlers"

    Private Sub grdFound_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdFound.DoubleClick
        ' PerformClick raises Click only when the button is enabled and visible, so a double-click
        ' does nothing while Get Data is disabled.
        btnGetData.PerformClick()

    End Sub

    Private Sub grdFound_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdFound.RowsAdded
        ' The layout is recalculated whenever either grid gains or loses rows.
        ResizeControls()
    End Sub

    Private Sub grdFound_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles grdFound.RowsRemoved
        ResizeControls()
    End Sub

    Private Sub grdNotFound_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdNotFound.RowsAdded
        ResizeControls()
    End Sub

    Private Sub grdNotFound_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles grdNotFound.RowsRemoved
        ResizeControls()
    End Sub

#End Region

#Region "Timers"

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim intRetVal As Integer
        Dim strCommand As String = ""

        Try

            'This timer will run the first asynchronous query once its "Ready to Run" flag is set

            If boolScheduledRunStarted = False Then
                'Check if we need to postpone this search
                If frmSearchDefinition.chkSchedule.Checked = True Then
                    ' While waiting for the scheduled time, the tick exits here, so the max search
                    ' time check further down is not reached until the search has started.
                    If Now < dateSchedule Then
                        lblStatus.Text = "Status: Waiting until " & dateSchedule.ToString & " before searching..."
                        Exit Sub
                    Else
                        'Start the search and reset the start time
                        lngStartTime = CLng(DateAndTime.Timer)
                        boolScheduledRunStarted = True
                        ' The time limit is counted from the actual start, not from when the
                        ' search was scheduled.
                        ResetSearchRunDuration()
                    End If
                End If
            Else
                lblQueryTime.Text = "Timer: " & (CLng(DateAndTime.Timer) - lngStartTime) & " seconds. "
            End If

            'Check if there is another query running, pause until previous query is finished. 
            If boolReadyToRunAsyncQuery0 = True Then

                ProgressBar1.Visible = True
                ProgressBar1.Value = 1
                lblStatus.Text = "Status: Collecting information..."
                lblQueryTime.Text = "Timer: " & (CLng(DateAndTime.Timer) - lngStartTime) & " seconds. "

                If gstrRepositoryDatabaseName = "tempdb" Then
                    ' The project ID is spliced into the SQL text by string replacement, not
                    ' passed as a parameter.
                    strCommand = Replace(My.Resources.PopulateDBObjectsTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strCommand = Replace(My.Resources.PopulateDBObjects, "<<PROJECTID>>", gstrProjectID)
                End If

                ' The connection is reused across ticks and is opened only when it is closed.
                If connAsync0.State = ConnectionState.Closed Then
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If

                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    ' The command object is reused across runs, so parameters left from an earlier
                    ' use are cleared.
                    .Parameters.Clear()
                    .CommandText = strCommand
                    ' A timeout of 0 means no command timeout; the run is bounded only by the max
                    ' search time check in this tick.
                    .CommandTimeout = 0
                End With
                AsyncResult0 = cmdAsync0.BeginExecuteNonQuery

                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True

            End If

            If boolCheckForAsyncResults0 = True Then
                ' WaitAny blocks the UI thread for at most 10 ms, so the form stays responsive
                ' while each tick polls. It returns the index of the signalled handle, which is 0
                ' for query 0.
                intRetVal = System.Threading.WaitHandle.WaitAny(waitHandles, 10, False)  'wait for 10 milliseconds
                Select Case intRetVal
                    Case 0            'strCommand0 has returned results
                        ' EndExecuteNonQuery completes the call and rethrows any SQL error from
                        ' the query, which the Catch below then handles.
                        cmdAsync0.EndExecuteNonQuery(AsyncResult0)
                        boolCheckForAsyncResults0 = False
                    ' Nothing finished within the 10 ms, and the next tick polls again.
                    Case System.Threading.WaitHandle.WaitTimeout      'The timeout interval elapsed and no object was set to the signaled state.
                        'Do nothing really
                End Select
            End If

            'Close any connections that are supposed to be closed now
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()

                btnStop.Enabled = False
                ' Timer1 is switched off before Timer2 is switched on, so each stage runs exactly
                ' once and hands off to the next.
                Timer1.Enabled = False
                ProgressBar1.Visible = False
                lblQueryTime.Text = "Timer: " & (CLng(DateAndTime.Timer) - lngStartTime) & " seconds. "
                lblStatus.Text = "Status: Calculating workflow..."

                'Timer 2 will execute the next set of SQL statements
                Timer2.Enabled = True

            End If

            If frmSearchDefinition.chkMaxSearch.Checked = True Then
                'Check if we exceeded the original Max Search Time
                If Now > dateMaxSearchTime Then
                    'If Async queries were started, then stop them
                    If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or (boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then
                        CancelAsync()

                        'Give status to user
                        lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."
                    End If
                End If
            End If

        Catch ex As Exception
            ProgressBar1.Visible = False
            ' Async work is cancelled on any error, so a failed tick does not leave a query
            ' running.
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strCommand)

        End Try

    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim intIndex As Integer = 0
        Dim objReader As SqlClient.SqlDataReader
        Dim strCommand As String = ""

        Try

            'If this tab is opened from opening an archive then we are going to work with temporary tables 
            'Therefore, no need to create them here.
            Timer2.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            'Create column lists for tables
            If gboolInArchiveMode = False Then

                If gstrRepositoryDatabaseName = "tempdb" Then
                    strCommand = Replace(My.Resources.PopulateColumnListsTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strCommand = Replace(My.Resources.PopulateColumnLists, "<<PROJECTID>>", gstrProjectID)
                End If

                gboolError = gExecuteQueryAndReturnNothing(0, strCommand, 0)
            End If

            'Get any object that was found on the specified databases. Execute statement from resources
            If gstrRepositoryDatabaseName = "tempdb" Then
                strCommand = Replace(My.Resources.ListQueryForExistenceObjectsTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                strCommand = Replace(My.Resources.ListQueryForExistenceObjects, "<<PROJECTID>>", gstrProjectID)
            End If

            objReader = gExecuteQueryAndReturnDataReader(0, strCommand, gconnRepository, False, 0)
            If objReader.HasRows Then

                boolIncludeViews = False
                boolIncludeTables = False

                While objReader.Read

                    'If this is another DB Object to populate resize array
                    ReDim Preserve strDBObjectID(intIndex)
                    ReDim Preserve strObjectType(intIndex)
                    ReDim Preserve strDatabaseName(intIndex)
                    ReDim Preserve strOwnerName(intIndex)
                    ReDim Preserve strObjectName(intIndex)
                    ReDim Preserve strRowsCount(intIndex)
                    ReDim Preserve lngRowsCount(intIndex)
                    ReDim Preserve strSearchTextInd(intIndex)
                    ReDim Preserve strSearchNumericRangeInd(intIndex)
                    ReDim Preserve strSearchDateRangeInd(intIndex)
                    ReDim Preserve strCheckExistDuration(intIndex)
                    ReDim Preserve strGetRowCountsDuration(intIndex)
                    ReDim Preserve strGetDataDuration(intIndex)

                    'Get Values from recordset and populate arrays
                    If IsDBNull(objReader(0)) = True Or objReader(0) Is Nothing Then
                        strDBObjectID(intIndex) = ""
                    Else
                        strDBObjectID(intIndex) = objReader(0).ToString
                    End If

                    If IsDBNull(objReader(1)) = True Or objReader(1) Is Nothing Then
                        strObjectType(intIndex) = ""
                    Else
                        strObjectType(intIndex) = objReader(1).ToString
                        ' Object types other than "View" and "Table" set neither include flag.
                        If strObjectType(intIndex) = "View" Then
                            boolIncludeViews = True
                        ElseIf strObjectType(intIndex) = "Table" Then
                            boolIncludeTables = True
                        End If

                    End If

                    If IsDBNull(objReader(2)) = True Or objReader(2) Is Nothing Then
                        strDatabaseName(intIndex) = ""
                    Else
                        strDatabaseName(intIndex) = objReader(2).ToString
                    End If

                    If IsDBNull(objReader(3)) = True Or objReader(3) Is Nothing Then
                        strOwnerName(intIndex) = ""
                    Else
                        strOwnerName(intIndex) = objReader(3).ToString
                    End If

                    If IsDBNull(objReader(4)) = True Or objReader(4) Is Nothing Then
                        strObjectName(intIndex) = ""
                    Else
                        strObjectName(intIndex) = objReader(4).ToString
                    End If

                    If IsDBNull(objReader(5)) = True Or objReader(5) Is Nothing Then
                        strRowsCount(intIndex) = ""
                        ' lngRowsCount is filled only for tables. For other object types it keeps
                        ' the 0 given by ReDim Preserve, while strRowsCount keeps the text for any
                        ' type.
                        If strObjectType(intIndex) = "Table" Then
                            lngRowsCount(intIndex) = 0
                        End If
                    Else
                        strRowsCount(intIndex) = objReader(5).ToString
                        If strObjectType(intIndex) = "Table" Then
                            lngRowsCount(intIndex) = CLng(objReader(5))
                        End If
                    End If

                    If IsDBNull(objReader(6)) = True Or objReader(6) Is Nothing Then
                        strSearchTextInd(intIndex) = ""
                    Else
                        strSearchTextInd(intIndex) = objReader(6).ToString
                    End If

                    If IsDBNull(objReader(7)) = True Or objReader(7) Is Nothing Then
                        strSearchNumericRangeInd(intIndex) = ""
                    Else
                        strSearchNumericRangeInd(intIndex) = objReader(7).ToString
                    End If

                    If IsDBNull(objReader(8)) = True Or objReader(8) Is Nothing Then
                        strSearchDateRangeInd(intIndex) = ""
                    Else
                        strSearchDateRangeInd(intIndex) = objReader(8).ToString
                    End If

                    If IsDBNull(objReader(9)) = True Or objReader(9) Is Nothing Then
                        strCheckExistDuration(intIndex) = ""
                    Else
                        strCheckExistDuration(intIndex) = objReader(9).ToString
                    End If

                    If IsDBNull(objReader(10)) = True Or objReader(10) Is Nothing Then
                        strGetRowCountsDuration(intIndex) = ""
                    Else
                        strGetRowCountsDuration(intIndex) = objReader(10).ToString
                    End If

                    If IsDBNull(objReader(11)) = True Or objReader(11) Is Nothing Then
                        strGetDataDuration(intIndex) = ""
                    Else
                        strGetDataDuration(intIndex) = objReader(11).ToString
                    End If

                    intIndex = intIndex + 1

                End While

                'Redim strFoundInd to the number of objects in the other array. This variable will be set later on.
                ReDim Preserve strFoundInd(intIndex)

            End If

            ' The reader is closed here, so it is not left open once the object list has been
            ' read.
            If objReader.IsClosed = False Then objReader.Close()

            'Check if there are any database object to search for
            If strDBObjectID(0) = "" Then
                ProgressBar1.Visible = False
                lblStatus.Text = "Status: Done."
            Else

                lblStatus.Text = "Status: Building queries to check for existence of data."
                Timer3.Enabled = True
                ProgressBar1.Value = 6
                ProgressBar1.Visible = True

            End If
            lblQueryTime.Text = "Timer: " & (CLng(DateAndTime.Timer) - lngStartTime) & " seconds. "

        Catch ex As Exception
            ' Every stage timer is stopped on error, so the chain of stages ends here.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strCommand)

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Dim strCommand As String = ""

        Try
            'If this tab is opened from opening an archive then we are going to work with temporary tables 
            'Therefore, no need to create them here.
            Timer3.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            'Create Existence check statement
            If gboolInArchiveMode = False Then

                If gstrRepositoryDatabaseName = "tempdb" Then
                    strCommand = Replace(My.Resources.BuildQueryForExistenceTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strCommand = Replace(My.Resources.BuildQueryForExistence, "<<PROJECTID>>", gstrProjectID)
                End If

                intReturnCode = gExecuteQueryAndReturnNothing(0, strCommand, 0)
            End If

            'Check if there are any database object to search for
            If strDBObjectID(0) = "" Then
                Timer4.Enabled = False
                ProgressBar1.Visible = False
                Exit Sub
            End If

            'Progress Bar
            ProgressBar1.Minimum = 0
            ' The maximum is the last array index, not the count. For example, 10 objects give a
            ' maximum of 9.
            ProgressBar1.Maximum = UBound(strDBObjectID)
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            'Reset number of tables
            intTableCount = -1

            'Initialize boolReadyToRunAsyncQueryX variables to set which statement to execute
            'Initialize boolCheckForAsyncResultsX variables to read wait handle for execution
            boolReadyToRunAsyncQuery0 = False
            boolReadyToRunAsyncQuery1 = False
            boolReadyToRunAsyncQuery2 = False
            boolReadyToRunAsyncQuery3 = False
            boolReadyToRunAsyncQuery4 = False
            boolReadyToRunAsyncQuery5 = False

            ' UBound of 0 means exactly one object. That case gets a single wait handle, as does
            ' the single-thread setting.
            If UBound(strDBObjectID) = 0 Or gboolUseMultipleThreads = False Then
                'if there is only one object to check for existence or setting is set to not use multiple threads, run one statement at a time and 1 wait handle. 

                ReDim waitHandles(0)
                boolReadyToRunAsyncQuery0 = True

            ElseIf gboolInArchiveMode = True Then
                'Use single thread when running from archive
                ReDim waitHandles(0)
                boolReadyToRunAsyncQuery0 = True

            ElseIf UBound(strDBObjectID) > 0 Then
                'Use multiple threads when running from search.

                'Resize WaitHandles to allow for 6 threads
                ReDim waitHandles(5)
                boolReadyToRunAsyncQuery0 = True
                boolReadyToRunAsyncQuery1 = True
                boolReadyToRunAsyncQuery2 = True
                boolReadyToRunAsyncQuery3 = True
                boolReadyToRunAsyncQuery4 = True
                boolReadyToRunAsyncQuery5 = True
            End If

            lblStatus.Text = "Status: Running existence check queries."
            ' The estimate is cleared for each run, so a value from an earlier run is not reused.
            lngEstimateEndTime = 0
            Timer4.Enabled = True


        Catch ex As Exception
            ' Every stage timer is stopped on error, so the chain of stages ends here.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strCommand)

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub


#End Region

End Class
