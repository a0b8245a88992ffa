' Drives a batch of existence checks across up to six parallel SQL Server queries, polled from a
' form timer. Six slots, numbered 0 to 5, each pair a ready flag with a check flag. A ready slot
' takes the next object index from the shared intTableCount and hands its slot number to
' Timer4LoadAsyncQueries. While any slot awaits a result, the tick waits briefly on the handles
' from PendingWaitHandles, reads one finished reader through EndExecuteReader and files objects
' into grdFound or grdNotFound. In archive mode one result carries an ID and indicator per row and
' is matched against the whole strDBObjectID list. When every flag is false the connections close,
' the timer stops and TimerTrackExists is enabled, and an optional time limit cancels the search
' through CancelAsync.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on each tick of Timer4 in a fixed order: refresh the elapsed and estimate labels,
    ''' launch work for any ready slot, read at most one finished result, then test for completion
    ''' and for the time limit. Launching comes before reading, so a slot freed by a result in this
    ''' tick gets its next object on the following tick, not this one. Each tick reads only one
    ''' result, so when several queries finish together they are drained over successive ticks.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        ' Handed to gLogError in the Catch block together with the form's name.
        Dim strErrorInfo As String = ""
        ' Row count shown in a slot's status label: the formatted count, or "?" when the stored
        ' count is not numeric.
        Dim strRowsToScan As String
        ' Index into the parallel object arrays, used only by the archive-mode lookup that
        ' searches strDBObjectID for a returned ID.
        Dim intRowNumber As Integer
        ' Records which slot's result is being read, so the Catch block knows which slot to free.
        ' Each Case sets it before EndExecuteReader, so a failure there is traced to the right
        ' slot. It stays -1 until then, so a failure before any Case frees no slot.
        Dim intSlotBeingRead As Integer = -1
        ' One reader per slot. Each is obtained, read to the end and closed inside the same Case,
        ' so none is held open from one tick to the next.
        Dim datareader0 As SqlDataReader
        Dim datareader1 As SqlDataReader
        Dim datareader2 As SqlDataReader
        Dim datareader3 As SqlDataReader
        Dim datareader4 As SqlDataReader
        Dim datareader5 As SqlDataReader
        ' Result of WaitHandle.WaitAny: the array index of a signalled handle, or
        ' WaitHandle.WaitTimeout when none is signalled within 10 ms.
        Dim intEventIndex As Integer

        ' Any exception raised in the tick goes to the Catch block, including a query error
        ' rethrown by EndExecuteReader. That block asks the user whether to keep searching.
        Try
            'Update the timer label.
            lblQueryTime.Text = "Timer: " & (CLng(Microsoft.VisualBasic.Timer) - lngStartTime) & " seconds. "

            ' Microsoft.VisualBasic.Timer gives seconds since midnight as a Double, and CLng
            ' rounds it to a whole number; the elapsed label above subtracts lngStartTime from
            ' that same rounded value. With lngEstimateEndTime at 4000 and Timer reading 3725.6,
            ' CLng gives 3726 and the label reads 274 seconds left. Once the estimate has passed,
            ' or equals the current second, the label is emptied and hidden instead of showing
            ' zero or a negative figure.
            If lngEstimateEndTime > CLng(Microsoft.VisualBasic.Timer) Then
                lblEstimate.Text = "Estimated Time Left: " & lngEstimateEndTime - CLng(Microsoft.VisualBasic.Timer) & " seconds"
                lblEstimate.Visible = True
            Else
                lblEstimate.Text = ""
                lblEstimate.Visible = False
            End If

            ' Slot 0 launch. A set ready flag means the slot has no query in flight and may take
            ' the next object. Slots 1 to 5 below repeat this block with their own flag, index
            ' holder and status label, lblStatus2 to lblStatus6.
            If boolReadyToRunAsyncQuery0 Then
                ' intTableCount is shared by all six slots, so each launch claims the next
                ' consecutive object index. With intTableCount at 7 and slots 0 and 1 both ready,
                ' slot 0 takes index 8 and slot 1 takes index 9 in the same tick.
                intTableCount = intTableCount + 1
                ' Saved so the result reader below knows which object this slot's answer belongs
                ' to, since intTableCount will have moved on by the time the result arrives.
                intTableCountQuery0 = intTableCount
                ' UBound gives the last valid index, so an index past it means the list is used up
                ' and nothing is launched. With ten objects (upper bound 9), a slot that claims
                ' index 10 launches nothing.
                If intTableCount <= UBound(strDBObjectID) Then
                    ' A non-numeric stored count shows as "?". A numeric one is formatted by
                    ' FormatNumber with no decimals and the culture's digit grouping, so "1234567"
                    ' shows as 1,234,567 under en-US settings.
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        strRowsToScan = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        strRowsToScan = "?"
                    End If
                    ' Strings.Left keeps at most the first 80 characters, so long database, owner
                    ' and object names are cut off instead of stretching the label; shorter text
                    ' is left whole.
                    lblStatus.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus.Visible = True

                    ' Hands the slot number to Timer4LoadAsyncQueries; the answer for this slot is
                    ' collected under Case 0 of the Select Case below.
                    Timer4LoadAsyncQueries(0)

                End If

                ' Cleared whether or not a query was launched. When the list is used up the slot
                ' is left with its ready flag false, and once its check flag is also false it
                ' counts as finished in the completion test further down.
                boolReadyToRunAsyncQuery0 = False
                ' Enabled on every launch attempt so the user can stop the search while queries
                ' run; the completion block disables it again.
                btnStop.Enabled = True
            End If

            ' Slot 1 launch, identical to slot 0 but reporting in lblStatus2 and recording its
            ' index in intTableCountQuery1. Slots are visited in order 0 to 5 within a tick, so
            ' when several are ready together the lower slot numbers get the lower object indexes.
            If boolReadyToRunAsyncQuery1 Then
                intTableCount = intTableCount + 1
                ' Read back by Case 1 to place the result under the right object.
                intTableCountQuery1 = intTableCount
                ' If slot 0 already claimed the last index this tick, the increment above takes
                ' slot 1 past the end and only its ready flag is cleared.
                If intTableCount <= UBound(strDBObjectID) Then
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        strRowsToScan = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        strRowsToScan = "?"
                    End If
                    lblStatus2.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus2.Visible = True

                    Timer4LoadAsyncQueries(1)
                End If

                ' Nothing in this tick re-arms a slot that launched nothing, since the re-arming
                ' lines below run only after a result is read.
                boolReadyToRunAsyncQuery1 = False
                btnStop.Enabled = True
            End If


            ' Slot 2 launch, reporting in lblStatus3 and recording its index in
            ' intTableCountQuery2.
            If boolReadyToRunAsyncQuery2 Then
                intTableCount = intTableCount + 1
                intTableCountQuery2 = intTableCount
                If intTableCount <= UBound(strDBObjectID) Then
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        strRowsToScan = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        strRowsToScan = "?"
                    End If
                    ' The status text is rebuilt on each launch, so the label names the object the
                    ' slot is currently scanning; Case 2 empties it once the result has been read.
                    lblStatus3.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus3.Visible = True

                    Timer4LoadAsyncQueries(2)
                End If

                boolReadyToRunAsyncQuery2 = False
                btnStop.Enabled = True
            End If


            ' Slot 3 launch, reporting in lblStatus4 and recording its index in
            ' intTableCountQuery3.
            If boolReadyToRunAsyncQuery3 Then
                intTableCount = intTableCount + 1
                intTableCountQuery3 = intTableCount
                ' With ten objects and intTableCount at 9 on entry, slot 3 claims index 10 and
                ' launches nothing. Slots 4 and 5, if ready, claim 11 and 12 and likewise launch
                ' nothing, though the counter still advances each time.
                If intTableCount <= UBound(strDBObjectID) Then
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        strRowsToScan = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        strRowsToScan = "?"
                    End If
                    lblStatus4.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus4.Visible = True

                    Timer4LoadAsyncQueries(3)
                End If

                boolReadyToRunAsyncQuery3 = False
                btnStop.Enabled = True
            End If


            ' Slot 4 launch, reporting in lblStatus5 and recording its index in
            ' intTableCountQuery4.
            If boolReadyToRunAsyncQuery4 Then
                intTableCount = intTableCount + 1
                intTableCountQuery4 = intTableCount
                If intTableCount <= UBound(strDBObjectID) Then
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        strRowsToScan = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        strRowsToScan = "?"
                    End If
                    lblStatus5.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus5.Visible = True

                    Timer4LoadAsyncQueries(4)
                End If

                boolReadyToRunAsyncQuery4 = False
                btnStop.Enabled = True
            End If


            ' Slot 5 launch, the last of the six, reporting in lblStatus6 and recording its index
            ' in intTableCountQuery5.
            If boolReadyToRunAsyncQuery5 Then
                intTableCount = intTableCount + 1
                intTableCountQuery5 = intTableCount
                If intTableCount <= UBound(strDBObjectID) Then
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        strRowsToScan = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        strRowsToScan = "?"
                    End If
                    lblStatus6.Text = Strings.Left("Scanning " & strRowsToScan & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus6.Visible = True

                    Timer4LoadAsyncQueries(5)
                End If

                boolReadyToRunAsyncQuery5 = False
                ' As with the other slots, btnStop is enabled even when the list was already used
                ' up and no query was started.
                btnStop.Enabled = True
            End If


            ' Result reading runs only while some slot is flagged as awaiting a result; a tick
            ' with no check flag set skips straight to the completion test. WaitAny then waits at
            ' most 10 ms, so the UI thread is held only briefly, and when several handles are
            ' signalled it returns the lowest index, so a finished lower slot is read before a
            ' higher one.
            If boolCheckForAsyncResults0 = True Or boolCheckForAsyncResults1 = True Or boolCheckForAsyncResults2 = True Or boolCheckForAsyncResults3 = True Or boolCheckForAsyncResults4 = True Or boolCheckForAsyncResults5 = True Then
                'Checks for all running queries that are currently done processing and grab their results.

                intEventIndex = WaitHandle.WaitAny(PendingWaitHandles(), 10, False)


                ' The Case labels treat the returned array index as the slot number.
                ' PendingWaitHandles must therefore put slot N's handle at index N, so that a
                ' result is read through the matching command, reader and flags.
                Select Case intEventIndex
                    ' Slot 0 result. Each Case below follows the same steps with its own command,
                    ' AsyncResult, reader, index holder and status label.
                    Case 0
                        intSlotBeingRead = 0
                        ' EndExecuteReader completes the command started for this slot and returns
                        ' its reader. If the query failed on the server, the error is raised here
                        ' and handled in the Catch block.
                        datareader0 = cmdAsync0.EndExecuteReader(AsyncResult0)
                        ' In archive mode the result holds many rows, each with an object ID in
                        ' column 0 and a found indicator in column 1, instead of one indicator for
                        ' a single object.
                        If gboolInArchiveMode Then
                            ' An empty result adds nothing to either grid.
                            If datareader0.HasRows Then
                                ' Each reader row is matched against the whole object list, so a
                                ' result of r rows over n objects costs up to r times n
                                ' comparisons.
                                Do While datareader0.Read()
                                    For intRowNumber = 0 To UBound(strDBObjectID)
                                        ' A row whose ID or indicator is DBNull or Nothing is
                                        ' ignored: no object matches it and no grid row is added
                                        ' for it.
                                        If IsDBNull(datareader0(0)) Or datareader0(0) Is Nothing Then
                                            'Don't do anything
                                        ElseIf IsDBNull(datareader0(1)) Or datareader0(1) Is Nothing Then
                                            'Don't do anything
                                        Else
                                            ' IDs are compared as strings, so the stored ID must
                                            ' have the same text form as the column value; an ID
                                            ' stored as "42" matches a column value of 42 but not
                                            ' "042".
                                            If strDBObjectID(intRowNumber) = datareader0(0).ToString Then
                                                ' Only the exact text "1" counts as found. Any other
                                                ' indicator, such as "0", sends the object to
                                                ' grdNotFound.
                                                If datareader0(1).ToString = "1" Then
                                                    'It was found.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables found gridview
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the found gridview.
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                Else
                                                    ' For a table when views are excluded, the grid's
                                                    ' row-count column gets the numeric lngRowsCount; in
                                                    ' every other case it gets the text in strRowsCount.
                                                    ' The column after it is filled with an empty
                                                    ' string, and the remaining columns copy the
                                                    ' object's search indicators and timing values.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables not found gridview
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the not found gridview.
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                End If
                                                ' Stops at the first object with a matching ID, so
                                                ' if the same ID appears twice in strDBObjectID only
                                                ' the first entry receives a grid row. Each reader
                                                ' row can therefore add at most one grid row.
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Loop
                            End If
                            ' Moving the shared counter to the last index means the next launch in
                            ' any slot claims an index past the end and starts nothing, so the
                            ' archive search ends once its results are read. For a list with upper
                            ' bound 9, the next claim is 10.
                            intTableCount = UBound(strDBObjectID)
                        Else
                            ' Outside archive mode the result belongs to the single object whose
                            ' index this slot saved when it launched, intTableCountQuery0.
                            If datareader0.HasRows Then
                                ' Every row of the result writes the same strFoundInd entry and
                                ' adds a grid row, so a result with two rows lists the object
                                ' twice, and a result with no rows lists it in neither grid.
                                Do While datareader0.Read()
                                    ' A DBNull or missing indicator is stored as an empty string,
                                    ' which then fails the "1" test and files the object as not
                                    ' found.
                                    If IsDBNull(datareader0(0)) Or datareader0(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery0) = ""
                                    Else
                                        strFoundInd(intTableCountQuery0) = datareader0(0).ToString
                                    End If
                                    ' The decision is made on the stored strFoundInd text, so the
                                    ' value kept in the array matches the grid the object went to.
                                    If strFoundInd(intTableCountQuery0) = "1" Then
                                        ' Same row layout as the archive branch, indexed by
                                        ' intTableCountQuery0 instead of by a searched position.
                                        If (strObjectType(intTableCountQuery0) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables found gridview
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), lngRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        Else
                                            'Add to the found gridview.
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), strRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        End If
                                    Else
                                        ' Any indicator other than "1", including the empty string
                                        ' stored for a null, lands here.
                                        If (strObjectType(intTableCountQuery0) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables not found gridview
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), lngRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        Else
                                            'Add to the not found gridview.
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), strRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        End If
                                    End If
                                Loop
                            End If
                        End If

                        ' The reader is closed before the slot is re-armed, because a
                        ' SqlConnection allows only one open reader unless multiple active result
                        ' sets are enabled; a reader already closed is left alone.
                        If datareader0.IsClosed = False Then
                            datareader0.Close()
                        End If
                        ' Clearing the check flag and setting the ready flag hands the slot back
                        ' to the launch block, which gives it the next object on the next tick. If
                        ' the check flag stayed set, the completion test below could never pass.
                        boolCheckForAsyncResults0 = False
                        boolReadyToRunAsyncQuery0 = True
                        ' Empties the slot's status text; the label itself is not hidden here.
                        lblStatus.Text = ""

                    ' Slot 1 result: the same steps as slot 0, using cmdAsync1, AsyncResult1,
                    ' datareader1, intTableCountQuery1 and lblStatus2.
                    Case 1
                        intSlotBeingRead = 1
                        datareader1 = cmdAsync1.EndExecuteReader(AsyncResult1)
                        ' Archive results are handled in whichever slot receives them, so each
                        ' Case carries the full ID lookup.
                        If gboolInArchiveMode Then
                            If datareader1.HasRows Then
                                Do While datareader1.Read()
                                    For intRowNumber = 0 To UBound(strDBObjectID)
                                        If IsDBNull(datareader1(0)) Or datareader1(0) Is Nothing Then
                                            'Don't do anything
                                        ElseIf IsDBNull(datareader1(1)) Or datareader1(1) Is Nothing Then
                                            'Don't do anything
                                        Else
                                            ' Grid rows are added in the order the reader returns
                                            ' them, not in list order, so grid order follows the
                                            ' query's row order.
                                            If strDBObjectID(intRowNumber) = datareader1(0).ToString Then
                                                If datareader1(1).ToString = "1" Then
                                                    'It was found.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables found gridview
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the found gridview.
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                Else
                                                    ' Objects not found still carry the full set of
                                                    ' details, so grdNotFound receives the same columns
                                                    ' as grdFound.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables not found gridview
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the not found gridview.
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Loop
                            End If
                            intTableCount = UBound(strDBObjectID)
                        Else
                            ' Non-archive path for slot 1, keyed by intTableCountQuery1.
                            If datareader1.HasRows Then
                                Do While datareader1.Read()
                                    If IsDBNull(datareader1(0)) Or datareader1(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery1) = ""
                                    Else
                                        strFoundInd(intTableCountQuery1) = datareader1(0).ToString
                                    End If
                                    If strFoundInd(intTableCountQuery1) = "1" Then
                                        If (strObjectType(intTableCountQuery1) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables found gridview
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), lngRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        Else
                                            'Add to the found gridview.
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), strRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        End If
                                    Else
                                        If (strObjectType(intTableCountQuery1) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables not found gridview
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), lngRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        Else
                                            'Add to the not found gridview.
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), strRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        End If
                                    End If
                                Loop
                            End If
                        End If
                        ' Slot 1's reader is closed before its flags are reset, whichever branch
                        ' read it.
                        If datareader1.IsClosed = False Then
                            datareader1.Close()
                        End If
                        ' Slot 1 leaves the awaiting state and becomes ready, so the completion
                        ' test can pass once the list is used up.
                        boolCheckForAsyncResults1 = False
                        boolReadyToRunAsyncQuery1 = True
                        ' Empties lblStatus2; unlike lblStatus3 to lblStatus6, this label is also
                        ' hidden by the completion block.
                        lblStatus2.Text = ""



                    ' Slot 2 result, reading cmdAsync2 through datareader2 and reporting in
                    ' lblStatus3.
                    Case 2
                        intSlotBeingRead = 2
                        ' A failure here leaves intSlotBeingRead at 2, so answering Yes in the
                        ' Catch block frees slot 2 and lets it take a new object.
                        datareader2 = cmdAsync2.EndExecuteReader(AsyncResult2)
                        If gboolInArchiveMode Then
                            If datareader2.HasRows Then
                                Do While datareader2.Read()
                                    For intRowNumber = 0 To UBound(strDBObjectID)
                                        If IsDBNull(datareader2(0)) Or datareader2(0) Is Nothing Then
                                            'Don't do anything
                                        ElseIf IsDBNull(datareader2(1)) Or datareader2(1) Is Nothing Then
                                            'Don't do anything
                                        Else
                                            If strDBObjectID(intRowNumber) = datareader2(0).ToString Then
                                                ' The indicator is compared through ToString, so
                                                ' only a value whose text is exactly "1" counts as
                                                ' found.
                                                If datareader2(1).ToString = "1" Then
                                                    'It was found.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables found gridview
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the found gridview.
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                Else
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables not found gridview
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the not found gridview.
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Loop
                            End If
                            ' Reading an archive result in slot 2 also parks the shared counter,
                            ' so slots that finish later are not given new objects.
                            intTableCount = UBound(strDBObjectID)
                        Else
                            If datareader2.HasRows Then
                                Do While datareader2.Read()
                                    ' Only column 0 is read on this path; any further columns in
                                    ' the result are ignored.
                                    If IsDBNull(datareader2(0)) Or datareader2(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery2) = ""
                                    Else
                                        strFoundInd(intTableCountQuery2) = datareader2(0).ToString
                                    End If
                                    If strFoundInd(intTableCountQuery2) = "1" Then
                                        If (strObjectType(intTableCountQuery2) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables found gridview
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery2), strObjectType(intTableCountQuery2), strDatabaseName(intTableCountQuery2), strOwnerName(intTableCountQuery2), strObjectName(intTableCountQuery2), lngRowsCount(intTableCountQuery2), "", strSearchTextInd(intTableCountQuery2), strSearchNumericRangeInd(intTableCountQuery2), strSearchDateRangeInd(intTableCountQuery2), strCheckExistDuration(intTableCountQuery2), strGetRowCountsDuration(intTableCountQuery2), strGetDataDuration(intTableCountQuery2))
                                        Else
                                            'Add to the found gridview.
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery2), strObjectType(intTableCountQuery2), strDatabaseName(intTableCountQuery2), strOwnerName(intTableCountQuery2), strObjectName(intTableCountQuery2), strRowsCount(intTableCountQuery2), "", strSearchTextInd(intTableCountQuery2), strSearchNumericRangeInd(intTableCountQuery2), strSearchDateRangeInd(intTableCountQuery2), strCheckExistDuration(intTableCountQuery2), strGetRowCountsDuration(intTableCountQuery2), strGetDataDuration(intTableCountQuery2))
                                        End If
                                    Else
                                        If (strObjectType(intTableCountQuery2) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables not found gridview
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery2), strObjectType(intTableCountQuery2), strDatabaseName(intTableCountQuery2), strOwnerName(intTableCountQuery2), strObjectName(intTableCountQuery2), lngRowsCount(intTableCountQuery2), "", strSearchTextInd(intTableCountQuery2), strSearchNumericRangeInd(intTableCountQuery2), strSearchDateRangeInd(intTableCountQuery2), strCheckExistDuration(intTableCountQuery2), strGetRowCountsDuration(intTableCountQuery2), strGetDataDuration(intTableCountQuery2))
                                        Else
                                            'Add to the not found gridview.
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery2), strObjectType(intTableCountQuery2), strDatabaseName(intTableCountQuery2), strOwnerName(intTableCountQuery2), strObjectName(intTableCountQuery2), strRowsCount(intTableCountQuery2), "", strSearchTextInd(intTableCountQuery2), strSearchNumericRangeInd(intTableCountQuery2), strSearchDateRangeInd(intTableCountQuery2), strCheckExistDuration(intTableCountQuery2), strGetRowCountsDuration(intTableCountQuery2), strGetDataDuration(intTableCountQuery2))
                                        End If
                                    End If
                                Loop
                            End If
                        End If
                        If datareader2.IsClosed = False Then
                            datareader2.Close()
                        End If
                        ' Slot 2 is handed back to the launch block.
                        boolCheckForAsyncResults2 = False
                        boolReadyToRunAsyncQuery2 = True
                        ' Clears lblStatus3 so the label does not keep naming an object whose
                        ' result is already in the grids.
                        lblStatus3.Text = ""


                    ' Slot 3 result, reading cmdAsync3 through datareader3 and reporting in
                    ' lblStatus4.
                    Case 3
                        intSlotBeingRead = 3
                        datareader3 = cmdAsync3.EndExecuteReader(AsyncResult3)
                        If gboolInArchiveMode Then
                            ' HasRows only decides whether the read loop starts; on an empty
                            ' result Read would return False at once anyway.
                            If datareader3.HasRows Then
                                Do While datareader3.Read()
                                    For intRowNumber = 0 To UBound(strDBObjectID)
                                        If IsDBNull(datareader3(0)) Or datareader3(0) Is Nothing Then
                                            'Don't do anything
                                        ElseIf IsDBNull(datareader3(1)) Or datareader3(1) Is Nothing Then
                                            'Don't do anything
                                        Else
                                            If strDBObjectID(intRowNumber) = datareader3(0).ToString Then
                                                If datareader3(1).ToString = "1" Then
                                                    'It was found.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables found gridview
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the found gridview.
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                Else
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables not found gridview
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the not found gridview.
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Loop
                            End If
                            intTableCount = UBound(strDBObjectID)
                        Else
                            If datareader3.HasRows Then
                                Do While datareader3.Read()
                                    If IsDBNull(datareader3(0)) Or datareader3(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery3) = ""
                                    Else
                                        strFoundInd(intTableCountQuery3) = datareader3(0).ToString
                                    End If
                                    ' A row whose column 0 reads 1 stores "1" and files the object
                                    ' in grdFound; a row reading 0 stores "0" and files it in
                                    ' grdNotFound.
                                    If strFoundInd(intTableCountQuery3) = "1" Then
                                        If (strObjectType(intTableCountQuery3) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables found gridview
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery3), strObjectType(intTableCountQuery3), strDatabaseName(intTableCountQuery3), strOwnerName(intTableCountQuery3), strObjectName(intTableCountQuery3), lngRowsCount(intTableCountQuery3), "", strSearchTextInd(intTableCountQuery3), strSearchNumericRangeInd(intTableCountQuery3), strSearchDateRangeInd(intTableCountQuery3), strCheckExistDuration(intTableCountQuery3), strGetRowCountsDuration(intTableCountQuery3), strGetDataDuration(intTableCountQuery3))
                                        Else
                                            'Add to the found gridview.
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery3), strObjectType(intTableCountQuery3), strDatabaseName(intTableCountQuery3), strOwnerName(intTableCountQuery3), strObjectName(intTableCountQuery3), strRowsCount(intTableCountQuery3), "", strSearchTextInd(intTableCountQuery3), strSearchNumericRangeInd(intTableCountQuery3), strSearchDateRangeInd(intTableCountQuery3), strCheckExistDuration(intTableCountQuery3), strGetRowCountsDuration(intTableCountQuery3), strGetDataDuration(intTableCountQuery3))
                                        End If
                                    Else
                                        If (strObjectType(intTableCountQuery3) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables not found gridview
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery3), strObjectType(intTableCountQuery3), strDatabaseName(intTableCountQuery3), strOwnerName(intTableCountQuery3), strObjectName(intTableCountQuery3), lngRowsCount(intTableCountQuery3), "", strSearchTextInd(intTableCountQuery3), strSearchNumericRangeInd(intTableCountQuery3), strSearchDateRangeInd(intTableCountQuery3), strCheckExistDuration(intTableCountQuery3), strGetRowCountsDuration(intTableCountQuery3), strGetDataDuration(intTableCountQuery3))
                                        Else
                                            'Add to the not found gridview.
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery3), strObjectType(intTableCountQuery3), strDatabaseName(intTableCountQuery3), strOwnerName(intTableCountQuery3), strObjectName(intTableCountQuery3), strRowsCount(intTableCountQuery3), "", strSearchTextInd(intTableCountQuery3), strSearchNumericRangeInd(intTableCountQuery3), strSearchDateRangeInd(intTableCountQuery3), strCheckExistDuration(intTableCountQuery3), strGetRowCountsDuration(intTableCountQuery3), strGetDataDuration(intTableCountQuery3))
                                        End If
                                    End If
                                Loop
                            End If
                        End If
                        If datareader3.IsClosed = False Then
                            datareader3.Close()
                        End If
                        ' Freed like the other slots; the order in which slots finish decides
                        ' which object each one takes next.
                        boolCheckForAsyncResults3 = False
                        boolReadyToRunAsyncQuery3 = True
                        ' Clears lblStatus4.
                        lblStatus4.Text = ""


                    ' Slot 4 result, reading cmdAsync4 through datareader4, with non-archive
                    ' results indexed by intTableCountQuery4 and status in lblStatus5.
                    Case 4
                        intSlotBeingRead = 4
                        datareader4 = cmdAsync4.EndExecuteReader(AsyncResult4)
                        If gboolInArchiveMode Then
                            If datareader4.HasRows Then
                                Do While datareader4.Read()
                                    ' The upper bound is read again for each reader row; the
                                    ' object list is not changed inside the loop.
                                    For intRowNumber = 0 To UBound(strDBObjectID)
                                        If IsDBNull(datareader4(0)) Or datareader4(0) Is Nothing Then
                                            'Don't do anything
                                        ElseIf IsDBNull(datareader4(1)) Or datareader4(1) Is Nothing Then
                                            'Don't do anything
                                        Else
                                            If strDBObjectID(intRowNumber) = datareader4(0).ToString Then
                                                ' When one object ID appears in several result rows,
                                                ' each such row adds another grid row for that
                                                ' object, one in each grid if the indicators differ.
                                                If datareader4(1).ToString = "1" Then
                                                    'It was found.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables found gridview
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the found gridview.
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                Else
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables not found gridview
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the not found gridview.
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Loop
                            End If
                            intTableCount = UBound(strDBObjectID)
                        Else
                            ' intTableCountQuery4 stays fixed while slot 4's query runs, even as
                            ' other slots advance intTableCount, so the result lands on the object
                            ' this slot launched.
                            If datareader4.HasRows Then
                                Do While datareader4.Read()
                                    If IsDBNull(datareader4(0)) Or datareader4(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery4) = ""
                                    Else
                                        strFoundInd(intTableCountQuery4) = datareader4(0).ToString
                                    End If
                                    If strFoundInd(intTableCountQuery4) = "1" Then
                                        If (strObjectType(intTableCountQuery4) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables found gridview
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery4), strObjectType(intTableCountQuery4), strDatabaseName(intTableCountQuery4), strOwnerName(intTableCountQuery4), strObjectName(intTableCountQuery4), lngRowsCount(intTableCountQuery4), "", strSearchTextInd(intTableCountQuery4), strSearchNumericRangeInd(intTableCountQuery4), strSearchDateRangeInd(intTableCountQuery4), strCheckExistDuration(intTableCountQuery4), strGetRowCountsDuration(intTableCountQuery4), strGetDataDuration(intTableCountQuery4))
                                        Else
                                            'Add to the found gridview.
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery4), strObjectType(intTableCountQuery4), strDatabaseName(intTableCountQuery4), strOwnerName(intTableCountQuery4), strObjectName(intTableCountQuery4), strRowsCount(intTableCountQuery4), "", strSearchTextInd(intTableCountQuery4), strSearchNumericRangeInd(intTableCountQuery4), strSearchDateRangeInd(intTableCountQuery4), strCheckExistDuration(intTableCountQuery4), strGetRowCountsDuration(intTableCountQuery4), strGetDataDuration(intTableCountQuery4))
                                        End If
                                    Else
                                        If (strObjectType(intTableCountQuery4) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables not found gridview
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery4), strObjectType(intTableCountQuery4), strDatabaseName(intTableCountQuery4), strOwnerName(intTableCountQuery4), strObjectName(intTableCountQuery4), lngRowsCount(intTableCountQuery4), "", strSearchTextInd(intTableCountQuery4), strSearchNumericRangeInd(intTableCountQuery4), strSearchDateRangeInd(intTableCountQuery4), strCheckExistDuration(intTableCountQuery4), strGetRowCountsDuration(intTableCountQuery4), strGetDataDuration(intTableCountQuery4))
                                        Else
                                            'Add to the not found gridview.
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery4), strObjectType(intTableCountQuery4), strDatabaseName(intTableCountQuery4), strOwnerName(intTableCountQuery4), strObjectName(intTableCountQuery4), strRowsCount(intTableCountQuery4), "", strSearchTextInd(intTableCountQuery4), strSearchNumericRangeInd(intTableCountQuery4), strSearchDateRangeInd(intTableCountQuery4), strCheckExistDuration(intTableCountQuery4), strGetRowCountsDuration(intTableCountQuery4), strGetDataDuration(intTableCountQuery4))
                                        End If
                                    End If
                                Loop
                            End If
                        End If
                        If datareader4.IsClosed = False Then
                            datareader4.Close()
                        End If
                        ' Slot 4 becomes ready again for the next launch pass.
                        boolCheckForAsyncResults4 = False
                        boolReadyToRunAsyncQuery4 = True
                        ' Clears lblStatus5.
                        lblStatus5.Text = ""


                    ' Slot 5 result, reading cmdAsync5 through datareader5 and reporting in
                    ' lblStatus6.
                    Case 5
                        intSlotBeingRead = 5
                        ' This Case is reached only when index 5 is the lowest signalled handle,
                        ' so slot 5 is read after any finished lower slot.
                        datareader5 = cmdAsync5.EndExecuteReader(AsyncResult5)
                        If gboolInArchiveMode Then
                            If datareader5.HasRows Then
                                Do While datareader5.Read()
                                    For intRowNumber = 0 To UBound(strDBObjectID)
                                        If IsDBNull(datareader5(0)) Or datareader5(0) Is Nothing Then
                                            'Don't do anything
                                        ElseIf IsDBNull(datareader5(1)) Or datareader5(1) Is Nothing Then
                                            'Don't do anything
                                        Else
                                            If strDBObjectID(intRowNumber) = datareader5(0).ToString Then
                                                If datareader5(1).ToString = "1" Then
                                                    'It was found.
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables found gridview
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the found gridview.
                                                        grdFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                Else
                                                    If (strObjectType(intRowNumber) = "Table") And (boolIncludeViews = False) Then
                                                        'Add to the Tables not found gridview
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), lngRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    Else
                                                        'Add to the not found gridview.
                                                        grdNotFound.Rows.Add(strDBObjectID(intRowNumber), strObjectType(intRowNumber), strDatabaseName(intRowNumber), strOwnerName(intRowNumber), strObjectName(intRowNumber), strRowsCount(intRowNumber), "", strSearchTextInd(intRowNumber), strSearchNumericRangeInd(intRowNumber), strSearchDateRangeInd(intRowNumber), strCheckExistDuration(intRowNumber), strGetRowCountsDuration(intRowNumber), strGetDataDuration(intRowNumber))
                                                    End If
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Loop
                            End If
                            intTableCount = UBound(strDBObjectID)
                        Else
                            If datareader5.HasRows Then
                                Do While datareader5.Read()
                                    If IsDBNull(datareader5(0)) Or datareader5(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery5) = ""
                                    Else
                                        strFoundInd(intTableCountQuery5) = datareader5(0).ToString
                                    End If
                                    ' The indicator decides the grid; whether the object is a
                                    ' table with views excluded decides only which row-count value
                                    ' is shown.
                                    If strFoundInd(intTableCountQuery5) = "1" Then
                                        If (strObjectType(intTableCountQuery5) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables found gridview
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery5), strObjectType(intTableCountQuery5), strDatabaseName(intTableCountQuery5), strOwnerName(intTableCountQuery5), strObjectName(intTableCountQuery5), lngRowsCount(intTableCountQuery5), "", strSearchTextInd(intTableCountQuery5), strSearchNumericRangeInd(intTableCountQuery5), strSearchDateRangeInd(intTableCountQuery5), strCheckExistDuration(intTableCountQuery5), strGetRowCountsDuration(intTableCountQuery5), strGetDataDuration(intTableCountQuery5))
                                        Else
                                            'Add to the found gridview.
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery5), strObjectType(intTableCountQuery5), strDatabaseName(intTableCountQuery5), strOwnerName(intTableCountQuery5), strObjectName(intTableCountQuery5), strRowsCount(intTableCountQuery5), "", strSearchTextInd(intTableCountQuery5), strSearchNumericRangeInd(intTableCountQuery5), strSearchDateRangeInd(intTableCountQuery5), strCheckExistDuration(intTableCountQuery5), strGetRowCountsDuration(intTableCountQuery5), strGetDataDuration(intTableCountQuery5))
                                        End If
                                    Else
                                        If (strObjectType(intTableCountQuery5) = "Table") And (boolIncludeViews = False) Then
                                            'Add to the Tables not found gridview
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery5), strObjectType(intTableCountQuery5), strDatabaseName(intTableCountQuery5), strOwnerName(intTableCountQuery5), strObjectName(intTableCountQuery5), lngRowsCount(intTableCountQuery5), "", strSearchTextInd(intTableCountQuery5), strSearchNumericRangeInd(intTableCountQuery5), strSearchDateRangeInd(intTableCountQuery5), strCheckExistDuration(intTableCountQuery5), strGetRowCountsDuration(intTableCountQuery5), strGetDataDuration(intTableCountQuery5))
                                        Else
                                            'Add to the not found gridview.
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery5), strObjectType(intTableCountQuery5), strDatabaseName(intTableCountQuery5), strOwnerName(intTableCountQuery5), strObjectName(intTableCountQuery5), strRowsCount(intTableCountQuery5), "", strSearchTextInd(intTableCountQuery5), strSearchNumericRangeInd(intTableCountQuery5), strSearchDateRangeInd(intTableCountQuery5), strCheckExistDuration(intTableCountQuery5), strGetRowCountsDuration(intTableCountQuery5), strGetDataDuration(intTableCountQuery5))
                                        End If
                                    End If
                                Loop
                            End If
                        End If
                        ' Closes datareader5 before slot 5 is re-armed.
                        If datareader5.IsClosed = False Then
                            datareader5.Close()
                        End If
                        ' Slot 5 returns to the ready state like the others.
                        boolCheckForAsyncResults5 = False
                        boolReadyToRunAsyncQuery5 = True
                        ' Clears lblStatus6.
                        lblStatus6.Text = ""


                    ' No handle was signalled within 10 ms, so nothing is read and every slot
                    ' keeps its flags; the same handles are waited on again next tick.
                    Case WaitHandle.WaitTimeout
                        'No results were found.

                End Select
                ' Checked after every wait, including a timeout, so the export button turns on as
                ' soon as either grid holds a row and is not turned off here.
                If grdFound.Rows.Count > 0 Or grdNotFound.Rows.Count > 0 Then
                    btnExport.Enabled = True
                End If
                ' Row counts and data retrieval apply only to found objects, so they wait for
                ' grdFound to hold a row.
                If grdFound.Rows.Count > 0 Then
                    btnGetRowCounts.Enabled = True
                    btnGetData.Enabled = True
                    ' In archive mode ShowArchive is called on every tick that waits for results
                    ' while grdFound has rows, not only when a new row arrived.
                    If gboolInArchiveMode = True Then
                        ShowArchive()
                    End If
                End If
            End If

            ' The search is finished only when all twelve flags are false: no slot awaiting a
            ' result and none ready to launch. A slot stays ready after its result is read until
            ' the next tick's launch block clears it, so completion is detected at the earliest on
            ' the tick after the last result is read.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False And boolCheckForAsyncResults1 = False And boolReadyToRunAsyncQuery1 = False And boolCheckForAsyncResults2 = False And boolReadyToRunAsyncQuery2 = False And boolCheckForAsyncResults3 = False And boolReadyToRunAsyncQuery3 = False And boolCheckForAsyncResults4 = False And boolReadyToRunAsyncQuery4 = False And boolCheckForAsyncResults5 = False And boolReadyToRunAsyncQuery5 = False Then
                'Close all connections.
                If connAsync0.State = ConnectionState.Open Then
                    ' Each connection is closed only if its state is Open, so a connection in any
                    ' other state is left as it is.
                    connAsync0.Close()
                End If
                If connAsync1.State = ConnectionState.Open Then
                    connAsync1.Close()
                End If
                If connAsync2.State = ConnectionState.Open Then
                    connAsync2.Close()
                End If
                If connAsync3.State = ConnectionState.Open Then
                    connAsync3.Close()
                End If
                If connAsync4.State = ConnectionState.Open Then
                    connAsync4.Close()
                End If
                If connAsync5.State = ConnectionState.Open Then
                    connAsync5.Close()
                End If

                ' Stopping Timer4 ends the polling; within this handler only the error prompt
                ' turns it back on.
                btnStop.Enabled = False
                Timer4.Enabled = False
                ProgressBar1.Visible = False
                ' Final elapsed time, computed the same way as at the top of the tick.
                lblQueryTime.Text = "Timer: " & (CLng(Microsoft.VisualBasic.Timer) - lngStartTime) & " seconds. "
                lblEstimate.Text = ""
                lblEstimate.Visible = False
                lblXofY.Text = ""
                lblXofY.Visible = False
                ' Appends the current time of day to the completion message.
                lblStatus.Text = "Status: Completed at " & TimeOfDay
                ' Only the first two status labels are reset here; lblStatus3 to lblStatus6 were
                ' emptied when their slots' results were read.
                lblStatus2.Text = ""
                lblStatus2.Visible = False

                'Update Search Summary Table with end time.
                TimerTrackExists.Enabled = True
            End If


            ' The time limit applies only when the box on frmSearchDefinition is ticked, and
            ' dateMaxSearchTime is compared against Now on each tick.
            If frmSearchDefinition.chkMaxSearch.Checked = True Then
                If Now > dateMaxSearchTime Then
                    ' Cancellation happens only while a slot still awaits a result or a connection
                    ' is open. After the completion block above has closed every connection and no
                    ' slot awaits a result, this test fails, so a finished search is not
                    ' cancelled.
                    If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Or boolCheckForAsyncResults2 = True Or connAsync2.State = ConnectionState.Open Or boolCheckForAsyncResults3 = True Or connAsync3.State = ConnectionState.Open Or boolCheckForAsyncResults4 = True Or connAsync4.State = ConnectionState.Open Or boolCheckForAsyncResults5 = True Or connAsync5.State = ConnectionState.Open Then
                        'Need to cancel the currently running search.
                        CancelAsync()
                        ' Set after CancelAsync returns, so this message replaces any status text
                        ' set before it.
                        lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."
                    End If
                End If
            End If

        Catch ex As Exception
            ' Stopping the timer first keeps new ticks from running while the modal message box
            ' waits, since a form timer keeps firing while a modal dialog pumps messages.
            Timer4.Enabled = False
            ' Err.Description carries the exception's message. Answering Yes frees the slot that
            ' failed and restarts polling; answering No cancels the whole search.
            If MsgBox("Unexpected Error - " & Err.Description & vbCrLf & vbCrLf & vbCrLf & "Continue Searching?", vbQuestion + vbYesNo) = vbYes Then
                ' Freeing a slot marks its result as consumed and makes it ready, so the failing
                ' object is skipped and the slot takes the next one. If a launch threw,
                ' intSlotBeingRead is still -1 and no slot is freed, but that slot's ready flag
                ' was never cleared, so after Yes it claims the following object on the next tick.
                If intSlotBeingRead = 1 Then
                    boolCheckForAsyncResults1 = False
                    boolReadyToRunAsyncQuery1 = True
                ElseIf intSlotBeingRead = 2 Then
                    boolCheckForAsyncResults2 = False
                    boolReadyToRunAsyncQuery2 = True
                ElseIf intSlotBeingRead = 3 Then
                    boolCheckForAsyncResults3 = False
                    boolReadyToRunAsyncQuery3 = True
                ElseIf intSlotBeingRead = 4 Then
                    boolCheckForAsyncResults4 = False
                    boolReadyToRunAsyncQuery4 = True
                ElseIf intSlotBeingRead = 5 Then
                    boolCheckForAsyncResults5 = False
                    boolReadyToRunAsyncQuery5 = True
                ElseIf intSlotBeingRead = 0 Then
                    boolCheckForAsyncResults0 = False
                    boolReadyToRunAsyncQuery0 = True
                End If
                ' Polling resumes, and the other slots keep whatever flags they had.
                Timer4.Enabled = True
            Else
                ' Answering No hands cleanup to CancelAsync, and Timer4 stays stopped.
                CancelAsync()
            End If
            ' Runs for both answers, after the search has been resumed or cancelled.
            gLogError(Me.Name, strErrorInfo)
        End Try

    End Sub

End Class
