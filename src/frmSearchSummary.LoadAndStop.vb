' Sets up the search summary form, starts the asynchronous search through timers, and stops or
' tears it down when the user asks or the form closes. Load resets the labels, grids and slot 0 of
' the per-object arrays, then runs the project's setup query. It then either marks async slot 0
' ready and enables Timer1, or, in archive mode, enables Timer2. The six numbered
' command/connection pairs and their boolCheckForAsyncResults flags are shared state:
' btnStop_Click and FormClosing test them to decide whether a query is still running, and
' CancelAsync cancels each one. FormClosing saves the window size to globals, and Load restores
' it.
Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form

    ''''The following code is the specific code that runs on UI thread and deals with
    ''''forms controls.

    Private Sub CancelAsync()
        ' Timers are turned off first so they do not fire again after the search is cancelled. The
        ' display is then reset and the six slots are cancelled in order 0 to 5; any exception is
        ' shown and logged, not rethrown.
        Try
            TurnOffAllTimers()

            btnStop.Enabled = False
            ProgressBar1.Visible = False

            ' lngStartTime holds whole seconds since midnight from DateAndTime.Timer, so the
            ' difference is elapsed seconds; for example a start of 3600 and a current 3725 shows
            ' "Timer: 125 seconds. ". The label changes only when the difference is positive, so a
            ' sub-second run, or one crossing midnight where Timer wraps back toward 0, keeps the
            ' old text.
            If CLng(DateAndTime.Timer) - lngStartTime > 0 Then
                lblQueryTime.Text = "Timer: " & CLng(DateAndTime.Timer) - lngStartTime & " seconds. "
            End If

            ' Every status, count and estimate label is blanked so no progress text from the
            ' cancelled run stays on screen.
            lblStatus.Text = "Status: Search Cancelled."
            lblStatus2.Text = ""
            lblStatus3.Text = ""
            lblStatus4.Text = ""
            lblStatus5.Text = ""
            lblStatus6.Text = ""
            lblXofY.Text = ""
            lblXofY.Visible = False
            lblEstimate.Text = ""
            lblEstimate.Visible = False

            ' A slot counts as live if it is still flagged as awaiting results or its connection
            ' is in any state other than Closed. Its command is cancelled, its flag cleared, and
            ' its connection closed only if it is not already Closed.
            If boolCheckForAsyncResults0 = True Or connAsync0.State <> ConnectionState.Closed Then
                cmdAsync0.Cancel()
                boolCheckForAsyncResults0 = False
                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If
            End If

            ' The cancel and flag reset also run outside the test, so slot 0's command is
            ' cancelled and its flag cleared even when the slot was not judged live.
            cmdAsync0.Cancel()
            boolCheckForAsyncResults0 = False

            ' Slots 1 to 5 repeat slot 0's exact pattern, each with its own command, connection
            ' and flag.
            If boolCheckForAsyncResults1 = True Or connAsync1.State <> ConnectionState.Closed Then
                cmdAsync1.Cancel()
                boolCheckForAsyncResults1 = False
                If connAsync1.State <> ConnectionState.Closed Then
                    connAsync1.Close()
                End If
            End If

            cmdAsync1.Cancel()
            boolCheckForAsyncResults1 = False

            If boolCheckForAsyncResults2 = True Or connAsync2.State <> ConnectionState.Closed Then
                cmdAsync2.Cancel()
                boolCheckForAsyncResults2 = False
                If connAsync2.State <> ConnectionState.Closed Then
                    connAsync2.Close()
                End If
            End If

            cmdAsync2.Cancel()
            boolCheckForAsyncResults2 = False

            If boolCheckForAsyncResults3 = True Or connAsync3.State <> ConnectionState.Closed Then
                cmdAsync3.Cancel()
                boolCheckForAsyncResults3 = False
                If connAsync3.State <> ConnectionState.Closed Then
                    connAsync3.Close()
                End If
            End If

            cmdAsync3.Cancel()
            boolCheckForAsyncResults3 = False

            If boolCheckForAsyncResults4 = True Or connAsync4.State <> ConnectionState.Closed Then
                cmdAsync4.Cancel()
                boolCheckForAsyncResults4 = False
                If connAsync4.State <> ConnectionState.Closed Then
                    connAsync4.Close()
                End If
            End If

            cmdAsync4.Cancel()
            boolCheckForAsyncResults4 = False

            If boolCheckForAsyncResults5 = True Or connAsync5.State <> ConnectionState.Closed Then
                cmdAsync5.Cancel()
                boolCheckForAsyncResults5 = False
                If connAsync5.State <> ConnectionState.Closed Then
                    connAsync5.Close()
                End If
            End If

            cmdAsync5.Cancel()
            boolCheckForAsyncResults5 = False

        Catch ex As Exception
            ' Err.Description reports the caught exception through the VB Err object; gLogError
            ' receives the form name and an empty query string.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

#Region "Buttons"

    ''' <summary>
    ''' Prompts only when some slot is flagged or has an Open connection; when nothing qualifies the
    ''' click does nothing. This test uses State = Open, narrower than CancelAsync's "not Closed".
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnStop.Click
        Try
            ' Or, unlike OrElse, evaluates every operand, so all six connAsync objects must exist
            ' when this runs.
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or _
                  boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Or _
                  boolCheckForAsyncResults2 = True Or connAsync2.State = ConnectionState.Open Or _
                  boolCheckForAsyncResults3 = True Or connAsync3.State = ConnectionState.Open Or _
                  boolCheckForAsyncResults4 = True Or connAsync4.State = ConnectionState.Open Or _
                  boolCheckForAsyncResults5 = True Or connAsync5.State = ConnectionState.Open Then

                If MsgBox("A query is still running in the background.  Stopping it is harmless.  " & _
                       "Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Stop Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                End If
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

#End Region

#Region "Form"
    ''' <summary>
    ''' Closing is treated as a stop request: if any slot is live, or Timer4 or Timer6 is still
    ''' enabled, the user must confirm before the form closes.
    ''' </summary>
    Private Sub frmSearchSummary_FormClosing(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles Me.FormClosing
        Try

            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or _
                    boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Or _
                    boolCheckForAsyncResults2 = True Or connAsync2.State = ConnectionState.Open Or _
                    boolCheckForAsyncResults3 = True Or connAsync3.State = ConnectionState.Open Or _
                    boolCheckForAsyncResults4 = True Or connAsync4.State = ConnectionState.Open Or _
                    boolCheckForAsyncResults5 = True Or connAsync5.State = ConnectionState.Open Or _
                    Timer4.Enabled = True Or Timer6.Enabled Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless." & _
                       "  Would you like to stop the query?", MsgBoxStyle.Question + _
                       MsgBoxStyle.YesNo, "Stop Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    ' Answering No keeps the form open. Exit Sub also skips TurnOffAllTimers and
                    ' the size saving, so the search carries on untouched.
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' Nothing counts as running here, yet a connection can still be in a state other
                ' than Open or Closed, so each one is closed unless already Closed.
                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If
                If connAsync1.State <> ConnectionState.Closed Then
                    connAsync1.Close()
                End If
                If connAsync2.State <> ConnectionState.Closed Then
                    connAsync2.Close()
                End If
                If connAsync3.State <> ConnectionState.Closed Then
                    connAsync3.Close()
                End If
                If connAsync4.State <> ConnectionState.Closed Then
                    connAsync4.Close()
                End If
                If connAsync5.State <> ConnectionState.Closed Then
                    connAsync5.Close()
                End If
            End If

            ' Reached on every path that lets the form close, so no timer keeps ticking after the
            ' form is gone.
            TurnOffAllTimers()

            ' When maximized only the flag is saved, and the height and width globals keep their
            ' earlier values; Load reads them only when the flag is False.
            If Me.WindowState = FormWindowState.Maximized Then
                gboolPreviousWindowMaximized = True
            Else
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub frmSearchSummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' The shortened search definition is read from the default instance of
            ' frmSearchDefinition and appended to the caption.
            Me.Text = Me.Text & " (" & frmSearchDefinition.strShortenedSearchDefinition & ")"

            'Initialize async timers
            Timer1.Interval = 10
            ' Every timer gets a 10 ms interval here, but none ticks until enabled; this method
            ' enables only Timer1 or Timer2, at its end.
            Timer2.Interval = 10
            Timer3.Interval = 10
            Timer4.Interval = 10
            Timer5.Interval = 10
            Timer6.Interval = 10
            TimerExport.Interval = 10

            'set prior form size
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' A zero width or height means no size has been saved yet, so the designer size is
                ' kept.
                If glngPreviousWindowWidth > 0 Then
                    Me.Width = glngPreviousWindowWidth
                End If
                If glngPreviousWindowHeight > 0 Then
                    Me.Height = glngPreviousWindowHeight
                End If
            End If

            ' Rows are cleared before the columns are rebuilt and cleared again after both grids
            ' are configured.
            grdFound.Rows.Clear()
            grdNotFound.Rows.Clear()

            lblStatus.Text = "Status: Cataloging..."
            lblStatus2.Text = ""
            lblStatus3.Text = ""
            lblStatus4.Text = ""
            lblStatus5.Text = ""
            lblStatus6.Text = ""
            lblEstimate.Text = ""
            lblXofY.Text = ""
            lblXofY.Visible = False
            lblEstimate.Visible = False

            ' The bar starts at 1 of 10 so it shows some progress as soon as it appears.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 1

            ProgressBar1.Visible = True

            ' Element 0 of each per-object array is emptied so no values from an earlier run
            ' remain in slot 0.
            strDBObjectID(0) = ""
            strObjectType(0) = ""
            strDatabaseName(0) = ""
            strOwnerName(0) = ""
            strDBObjectType(0) = ""
            strObjectName(0) = ""
            strRowsCount(0) = ""
            lngRowsCount(0) = 0
            strFoundInd(0) = ""
            strSearchTextInd(0) = ""
            strSearchNumericRangeInd(0) = ""
            strSearchDateRangeInd(0) = ""
            strCheckExistDuration(0) = ""
            strGetRowCountsDuration(0) = ""
            strGetDataDuration(0) = ""

            ' Thirteen columns are created; columns 1 to 4 (Type, Database, Schema, Table/View)
            ' are visible. The hidden ones carry the object ID, row counts, search indicators and
            ' durations for later use.
            With grdFound
                .ColumnCount = 13
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True

                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Database"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table/View"
                .Columns(5).Name = "Total Rows In Table"
                .Sort(.Columns(5), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(6).Name = "Rows Found"

                .Columns(7).Name = "SearchTextInd"
                .Columns(8).Name = "SearchNumericRangeInd"
                .Columns(9).Name = "SearchDateRangeInd"
                .Columns(10).Name = "CheckExistDuration"
                .Columns(11).Name = "GetRowCountsDuration"
                .Columns(12).Name = "GetDataDuration"

                .Columns(0).Visible = False
                .Columns(1).Visible = True
                .Columns(5).Visible = False 'let this be used for sorting only
                .Columns(6).Visible = False
                .Columns(7).Visible = False
                .Columns(8).Visible = False
                .Columns(9).Visible = False
                .Columns(10).Visible = False
                .Columns(11).Visible = False
                .Columns(12).Visible = False

                .Columns(0).Width = .Columns(0).MinimumWidth
                ' Each width is a fraction of the grid's own width minus 3 pixels, and the
                ' fractions for columns 1 to 6 add up to 1.0; at a grid width of 800, column 1
                ' gets 0.075*800-3 = 57 and column 4 gets 0.3*800-3 = 237.
                .Columns(1).Width = 0.075 * .Width - 3
                .Columns(2).Width = 0.175 * .Width - 3
                .Columns(3).Width = 0.1 * .Width - 3
                .Columns(4).Width = 0.3 * .Width - 3
                .Columns(5).Width = 0.15 * .Width - 3
                .Columns(6).Width = 0.2 * .Width - 3
                .Columns(7).Width = .Columns(7).MinimumWidth
                .Columns(8).Width = .Columns(8).MinimumWidth
                .Columns(9).Width = .Columns(9).MinimumWidth
                .Columns(10).Width = .Columns(10).MinimumWidth
                .Columns(11).Width = .Columns(11).MinimumWidth
                .Columns(12).Width = .Columns(12).MinimumWidth
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
            End With

            ' grdNotFound copies grdFound's layout; column 6 is named Placeholder here instead of
            ' Rows Found.
            With grdNotFound
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                .ColumnCount = 13

                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Database"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table/View"
                .Columns(5).Name = "Total Rows In Table"
                .Sort(.Columns(5), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(6).Name = "Placeholder"
                .Columns(7).Name = "SearchTextInd"
                .Columns(8).Name = "SearchNumericRangeInd"
                .Columns(9).Name = "SearchDateRangeInd"
                .Columns(10).Name = "CheckExistDuration"
                .Columns(11).Name = "GetRowCountsDuration"
                .Columns(12).Name = "GetDataDuration"

                .Columns(0).Visible = False
                .Columns(1).Visible = True
                .Columns(5).Visible = False
                .Columns(6).Visible = False
                .Columns(7).Visible = False
                .Columns(8).Visible = False
                .Columns(9).Visible = False
                .Columns(10).Visible = False
                .Columns(11).Visible = False
                .Columns(12).Visible = False

                .Columns(0).Width = .Columns(0).MinimumWidth
                .Columns(1).Width = 0.075 * .Width - 3
                .Columns(2).Width = 0.175 * .Width - 3
                .Columns(3).Width = 0.1 * .Width - 3
                .Columns(4).Width = 0.3 * .Width - 3
                .Columns(5).Width = 0.15 * .Width - 3
                .Columns(6).Width = 0.2 * .Width - 3
                .Columns(7).Width = .Columns(7).MinimumWidth
                .Columns(8).Width = .Columns(8).MinimumWidth
                .Columns(9).Width = .Columns(9).MinimumWidth
                .Columns(10).Width = .Columns(10).MinimumWidth
                .Columns(11).Width = .Columns(11).MinimumWidth
                .Columns(12).Width = .Columns(12).MinimumWidth
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True

            End With

            grdFound.Rows.Clear()
            grdNotFound.Rows.Clear()

            ' In archive mode only the captions change; the & marks the Alt-key mnemonic letter.
            If gboolInArchiveMode = True Then
                btnGetData.Text = "Get Archived &Data..."
                btnGetRowCounts.Text = "Get Archived &Counts"
            End If

            ' All three action buttons start disabled.
            If btnGetRowCounts.Enabled = True Then btnGetRowCounts.Enabled = False
            btnGetData.Enabled = False
            btnExport.Enabled = False

            ' The start time is recorded in whole seconds, so the label first reads "Timer: 0
            ' seconds. ".
            lngStartTime = CLng(DateAndTime.Timer)
            lblQueryTime.Text = "Timer: " & CLng(DateAndTime.Timer) - lngStartTime & " seconds. "

            ' The setup query template depends on whether the repository database is tempdb; in
            ' either case every <<PROJECTID>> marker is replaced with gstrProjectID.
            If gstrRepositoryDatabaseName = "tempdb" Then
                'For search setup for search query on temp databases
                QueryString = Replace(My.Resources.ProjectSearchClauseSetupTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                QueryString = Replace(My.Resources.ProjectSearchClauseSetup, "<<PROJECTID>>", gstrProjectID)
            End If

            ' The setup query must run before any timer starts the search; its result is stored in
            ' gboolError and is not checked in this method.
            gboolError = CBool(gExecuteQueryAndReturnNothing(0, QueryString, 60))

            'ensure any scheduled searches are run at the correct day/time
            If frmSearchDefinition.chkSchedule.Checked = True Then
                ' The schedule is built by joining the date and time picker texts with a space.
                dateSchedule = frmSearchDefinition.pickerScheduleDate.Text & " " & _
                    frmSearchDefinition.pickerScheduleTime.Text
            End If

            ResetSearchRunDuration()

            '********************************************************
            'database is now setup for search, so execute search process
            boolScheduledRunStarted = False

            ' Outside archive mode the search is handed to Timer1: waitHandles is resized to a
            ' single element, and slot 0 is marked ready but not yet awaiting results.
            If gboolInArchiveMode = False Then
                ReDim waitHandles(0)

                boolReadyToRunAsyncQuery0 = True

                boolCheckForAsyncResults0 = False
                Timer1.Enabled = True

                Exit Sub

            Else
                ' In archive mode Timer2 takes over instead, beginning with the permutation step.
                lblStatus.Text = "Status: Calculating permutations..."
                Timer2.Enabled = True
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' The setup query text is passed to the error log so a failed setup can be traced.
            gLogError(Me.Name, QueryString)
        End Try

    End Sub

#End Region

End Class
