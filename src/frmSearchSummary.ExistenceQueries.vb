Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form

    'set up the main variable holders

    'Main Boolean to Watch for Async results comming in

    'Waithandle Array to hold multiple threads

    'Async Result Arrays to fire them

    'Async Connections and Commands


    ''' <summary>
    ''' Starts the existence query for the table at intTableCount on async slot intAsync, which is 0
    ''' to 5. Any other slot starts no query, yet the progress bar and label are still updated. The
    ''' method sets control properties, so it must run on the thread that owns the form.
    ''' </summary>
    Private Sub Timer4LoadAsyncQueries(ByVal intAsync As Integer)
        'This is the heart of the program.  This sub is treated as a callback thread and is used to initialize all the
        'elements listed in the loops above.  This has to be a separate sub call because it is used in all if the 
        'queues and if we put the array dimension call inside this routine, it restarts the queue loop and makes
        'this into an infinite loop

        'Expect lots of if else statements because my code is specific to each of the async results
        Dim strSQLCode As String = ""

        Try

            ' The value must lie between the progress bar's Minimum and Maximum. Otherwise the bar
            ' raises ArgumentOutOfRangeException and the Catch cancels everything.
            ProgressBar1.Value = intTableCount
            ProgressBar1.Visible = True

            'These changes to the code prevent the Check for existence from running when the date filter is turned off.
            If frmSearchDefinition.rdoSearchText.Checked = True Then
                If frmSearchDefinition.chkDateFilter.Checked = True Then
                    ' The flags are compared as the strings "1" and "0", so any other value, such
                    ' as an empty string, matches no branch. When no branch matches,
                    ' lngEstimateEndTime keeps the value set for an earlier table.
                    If strSearchTextInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "1" Then
                        If Not strCheckExistDuration(intTableCount) = "" Then
                            ' This is seconds since midnight plus the stored duration, rounded by
                            ' CLng. For example, Timer 3600.7 gives 3601, and adding "12.5" gives
                            ' 3613.5, which rounds to 3614. A duration that CDbl cannot parse
                            ' under the current culture throws and lands in the Catch.
                            lngEstimateEndTime = CLng(CLng(Microsoft.VisualBasic.Timer) + CDbl(strCheckExistDuration(intTableCount)))
                        End If
                    End If
                ElseIf strSearchTextInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "0" Then
                    If Not strCheckExistDuration(intTableCount) = "" Then
                        lngEstimateEndTime = CLng(CLng(Microsoft.VisualBasic.Timer) + CDbl(strCheckExistDuration(intTableCount)))
                    End If
                End If
            ElseIf frmSearchDefinition.rdoSearchNumbers.Checked = True Then
                If frmSearchDefinition.chkDateFilter.Checked = True Then
                    If strSearchNumericRangeInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "1" Then '1 - 0 - 1
                        If Not strCheckExistDuration(intTableCount) = "" Then
                            lngEstimateEndTime = CLng(CLng(Microsoft.VisualBasic.Timer) + CDbl(strCheckExistDuration(intTableCount)))
                        End If
                    End If
                ElseIf strSearchNumericRangeInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "0" Then '1-0-0
                    If Not strCheckExistDuration(intTableCount) = "" Then
                        lngEstimateEndTime = CLng(CLng(Microsoft.VisualBasic.Timer) + CDbl(strCheckExistDuration(intTableCount)))
                    End If
                End If
            ElseIf frmSearchDefinition.rdoSearchDates.Checked = True Then
                ' A date search needs the date flag set and both the text and numeric flags
                ' cleared for the table.
                If strSearchDateRangeInd(intTableCount) = "1" And strSearchTextInd(intTableCount) = "0" And strSearchNumericRangeInd(intTableCount) = "0" Then '0-0-1
                    If Not strCheckExistDuration(intTableCount) = "" Then
                        lngEstimateEndTime = CLng(CLng(Microsoft.VisualBasic.Timer) + CDbl(strCheckExistDuration(intTableCount)))
                    End If
                End If
            End If
            'End Check for Existence Updates

            If gstrRepositoryDatabaseName = "tempdb" Then
                'This uses a different search table to verify existence of the data
                strSQLCode = Replace(My.Resources.RunQueryForExistenceTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                strSQLCode = Replace(My.Resources.RunQueryForExistence, "<<PROJECTID>>", gstrProjectID)
            End If
            ' The placeholders are replaced as plain text. A token missing from the resource is
            ' left as it is, without an error.
            strSQLCode = Replace(strSQLCode, "<<DBOBJECTID>>", strDBObjectID(intTableCount))

            If gboolInArchiveMode Then
                strSQLCode = Replace(strSQLCode, "<<RERUN>>", "0") 'For the A-sync stuff, RIF value won't matter
            Else
                strSQLCode = Replace(strSQLCode, "<<RERUN>>", "1")
            End If

            If intAsync = 0 Then
                'Run the stored procedure
                If connAsync0.State = ConnectionState.Closed Then
                    ' The connection string is applied only while the connection is closed. An
                    ' open connection is reused with whatever string it already has.
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQLCode
                    ' A timeout of 0 lets the query run with no time limit.
                    .CommandTimeout = 0
                End With
                ' A command cannot begin a second reader while its previous one is still pending.
                ' The slot must have finished with EndExecuteReader before it is reused.
                AsyncResult0 = cmdAsync0.BeginExecuteReader()
                ' waitHandles must already be dimensioned to hold at least six elements, or this
                ' assignment throws.
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                ' This flag marks the slot as having a pending result for the watcher to collect.
                boolCheckForAsyncResults0 = True
            ElseIf intAsync = 1 Then
                'Run the stored procedure
                If connAsync1.State = ConnectionState.Closed Then
                    connAsync1.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync1.Open()
                End If
                With cmdAsync1
                    .Connection = connAsync1
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQLCode
                    .CommandTimeout = 0
                End With
                AsyncResult1 = cmdAsync1.BeginExecuteReader()
                waitHandles(1) = AsyncResult1.AsyncWaitHandle
                boolCheckForAsyncResults1 = True
            ElseIf intAsync = 2 Then
                'Run the stored procedure
                If connAsync2.State = ConnectionState.Closed Then
                    connAsync2.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync2.Open()
                End If
                With cmdAsync2
                    .Connection = connAsync2
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQLCode
                    .CommandTimeout = 0
                End With
                AsyncResult2 = cmdAsync2.BeginExecuteReader()
                waitHandles(2) = AsyncResult2.AsyncWaitHandle
                boolCheckForAsyncResults2 = True
            ElseIf intAsync = 3 Then
                'Run the stored procedure
                If connAsync3.State = ConnectionState.Closed Then
                    connAsync3.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync3.Open()
                End If
                With cmdAsync3
                    .Connection = connAsync3
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQLCode
                    .CommandTimeout = 0
                End With
                AsyncResult3 = cmdAsync3.BeginExecuteReader()
                waitHandles(3) = AsyncResult3.AsyncWaitHandle
                boolCheckForAsyncResults3 = True
            ElseIf intAsync = 4 Then
                'Run the stored procedure
                If connAsync4.State = ConnectionState.Closed Then
                    connAsync4.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync4.Open()
                End If
                With cmdAsync4
                    .Connection = connAsync4
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQLCode
                    .CommandTimeout = 0
                End With
                AsyncResult4 = cmdAsync4.BeginExecuteReader()
                waitHandles(4) = AsyncResult4.AsyncWaitHandle
                boolCheckForAsyncResults4 = True
            ElseIf intAsync = 5 Then
                'Run the stored procedure
                If connAsync5.State = ConnectionState.Closed Then
                    connAsync5.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync5.Open()
                End If
                With cmdAsync5
                    .Connection = connAsync5
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strSQLCode
                    .CommandTimeout = 0
                End With
                AsyncResult5 = cmdAsync5.BeginExecuteReader()
                waitHandles(5) = AsyncResult5.AsyncWaitHandle
                boolCheckForAsyncResults5 = True
            End If

            ' UBound returns the highest index, not the count. With 10 objects the label runs from
            ' "0 out of 9" to "9 out of 9" as intTableCount moves through 0 to 9.
            lblXofY.Text = "Scanning table/view: " & intTableCount & " out of " & UBound(strDBObjectID)
            lblXofY.Visible = True

        Catch ex As System.Exception

            ' This runs before the modal message box, so its work finishes before the dialog waits
            ' for the user.
            CancelAsync()

            ' Inside a Catch, Err.Description holds the caught exception's message.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            'bug this SQL
            gLogError(Me.Name, strSQLCode)
        End Try
    End Sub

    ''' <summary>
    ''' One handle for each slot that nothing ever signals, made once and kept apart because WaitAny
    ''' may refuse a handle given twice.
    ''' </summary>
    Private ReadOnly waitHandlesNeverSignalled() As System.Threading.WaitHandle = {New System.Threading.ManualResetEvent(False), New System.Threading.ManualResetEvent(False), New System.Threading.ManualResetEvent(False), New System.Threading.ManualResetEvent(False), New System.Threading.ManualResetEvent(False), New System.Threading.ManualResetEvent(False)}

    ''' <summary>
    ''' waitHandles with the slot's never-signalled handle in each slot that has no query out, so
    ''' WaitAny returns only a slot whose result is still to be read.
    ''' </summary>
    Private Function PendingWaitHandles() As System.Threading.WaitHandle()
        Dim boolPending() As Boolean = {boolCheckForAsyncResults0, boolCheckForAsyncResults1, boolCheckForAsyncResults2, boolCheckForAsyncResults3, boolCheckForAsyncResults4, boolCheckForAsyncResults5}
        Dim waitHandlesPending(UBound(waitHandles)) As System.Threading.WaitHandle
        For intSlot As Integer = 0 To UBound(waitHandles)
            waitHandlesPending(intSlot) = If(boolPending(intSlot), waitHandles(intSlot), waitHandlesNeverSignalled(intSlot))
        Next
        Return waitHandlesPending
    End Function
End Class
