' Exports the found and not-found result grids of the search summary form as XML, delimited or
' fixed-length text, or database tables, and handles the form's other buttons, its total-records
' checkbox and its resizing. The export button only checks for background queries, sets the status
' and enables TimerExport; the export itself runs on that timer's next tick, which switches the
' timer off at once, shows the options dialog and reads the choices it leaves in global variables.
' The row-count and get-data buttons and the close button share one busy check over six async
' flags and connections, offering CancelAsync before they go on. TurnOffAllTimers is called before
' row counting or data retrieval starts, so no timer-driven work overlaps.
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class frmSearchSummary
    Inherits System.Windows.Forms.Form

    Private Sub TimerExport_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerExport.Tick

        ' Shared by all three export formats; the grid loops below reuse these counters and
        ' strExportString for both grids in turn.
        Dim intRowIndex As Integer = 0
        Dim intColumnIndex As Integer
        ' Per-column widths for fixed-length output, indexed by grid column number; element 0 is
        ' never filled because exports start at column 1.
        Dim intMaxLen(0) As Integer
        Dim intPosition As Integer
        Dim intSourceDataGridView As Integer
        Dim dgThisDataGridView As DataGridView
        Dim drDataRow As DataRow
        Dim dtExportTable As DataTable
        Dim fiFileInfo As FileInfo
        Dim strStringToWriteToFile As String
        Dim swStreamWriter As StreamWriter = Nothing
        Dim strFullFileSpec As String
        Dim strExportString As String
        ' Result of the tick: 0 means failure (left at 0 by an exception or by a format matching
        ' none of the three branches), 1 success, 2 dialog cancelled; Finally reports failure only
        ' for 0.
        Dim intReturnCode As Integer = 0

        Try
            Cursor = Cursors.WaitCursor
            ' DateAndTime.Timer counts seconds since midnight; the start is kept so Finally can
            ' show elapsed whole seconds.
            lngStartTime = CLng(DateAndTime.Timer)
            ' Disabled first so the export runs once per button press rather than on every tick
            ' while the dialog is open.
            TimerExport.Enabled = False
            ' Disposing the default instance makes the next reference create a fresh dialog, so no
            ' choices from an earlier export carry over.
            frmExportResults.Dispose()
            ' The Tag of the fresh dialog starts empty.
            frmExportResults.Tag = ""
            'open form
            If frmExportResults.ShowDialog() = DialogResult.OK Then
                'global strings are filled with selections -- gstrExportFormat, gstrExportFileSpec, gboolExportOneFile, gstrExportFieldDelimiter, gstrExportRecordDelimiter
                'export
                '=============
                'XMLFile
                '=============
                If gstrExportFormat = "XMLFile" Then
                    ' Both grids are written to fixed file names in the folder of the chosen file;
                    ' the chosen file name itself is not used, only its directory.
                    Cursor = Cursors.WaitCursor
                    ' Placeholder table; it is disposed and rebuilt for each grid inside the loop.
                    dtExportTable = New DataTable("ExportTable")
                    ' Only the directory of this FileInfo is used here, so the file need not
                    ' exist.
                    fiFileInfo = My.Computer.FileSystem.GetFileInfo(gstrExportFileSpec)
                    ' Pass 1 exports grdFound, pass 2 grdNotFound, each to its own .xml and .xsd
                    ' pair.
                    For intSourceDataGridView = 1 To 2
                        If intSourceDataGridView = 1 Then
                            dgThisDataGridView = grdFound
                            strFullFileSpec = IO.Path.Combine(fiFileInfo.Directory.ToString, "FoundInTables.xml")
                            ' strExportString holds the schema path in this branch, not export
                            ' text.
                            strExportString = IO.Path.Combine(fiFileInfo.Directory.ToString, "FoundInTables.xsd")
                        Else
                            dgThisDataGridView = grdNotFound
                            strFullFileSpec = IO.Path.Combine(fiFileInfo.Directory.ToString, "NotFoundInTables.xml")
                            strExportString = IO.Path.Combine(fiFileInfo.Directory.ToString, "NotFoundInTables.xsd")
                        End If
                        dtExportTable.Dispose()
                        ' A new table per grid, so the second pass does not inherit the first
                        ' grid's columns or rows.
                        dtExportTable = New DataTable("ExportedRecord")
                        'build header
                        For intColumnIndex = 1 To dgThisDataGridView.Columns.Count - 1
                            If IsDBNull(dgThisDataGridView.Columns(intColumnIndex).HeaderText) Then
                                dtExportTable.Columns.Add("", GetType(String))
                            ElseIf dgThisDataGridView.Columns(intColumnIndex).HeaderText = vbNullString Then
                                dtExportTable.Columns.Add("", GetType(String))
                            ElseIf gboolExportIncludeColumnHeader = True Then
                                ' Header text is used as the column name only when headers are
                                ' chosen; two columns with the same header text would make Add
                                ' throw, which the Catch reports.
                                dtExportTable.Columns.Add(dgThisDataGridView.Columns(intColumnIndex).HeaderText.ToString, GetType(String))
                            Else
                                ' Without headers every column is added with an empty name and the
                                ' DataTable assigns its own.
                                dtExportTable.Columns.Add("", GetType(String))
                            End If
                        Next
                        ' Every value is stored as a string, with DBNull and empty cells both
                        ' becoming "".
                        For intRowIndex = 0 To dgThisDataGridView.Rows.Count - 1
                            'add each row
                            drDataRow = dtExportTable.NewRow
                            For intColumnIndex = 1 To dgThisDataGridView.Columns.Count - 1
                                If IsDBNull(dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value) Then
                                    ' Offset by one because grid column 1 fills table column 0.
                                    drDataRow(intColumnIndex - 1) = ""
                                ElseIf dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value = vbNullString Then
                                    drDataRow(intColumnIndex - 1) = ""
                                Else
                                    drDataRow(intColumnIndex - 1) = dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value.ToString
                                End If
                            Next
                            dtExportTable.Rows.Add(drDataRow)
                        Next
                        ' The schema is written before the data, both to the paths picked for the
                        ' current grid.
                        dtExportTable.WriteXmlSchema(strExportString)
                        dtExportTable.WriteXml(strFullFileSpec)
                    Next
                    ' Reached only if both grids were written without an exception.
                    intReturnCode = 1
                    If intReturnCode = 1 Then
                        MsgBox("Successfully exported into XML data and schema files (.XML and .XSD.) located in folder " & fiFileInfo.DirectoryName, MsgBoxStyle.Information, "Completed loading into Excel")
                    End If
                End If
                '=============
                'DelimitedFile
                '=============
                If gstrExportFormat = "DelimitedFile" Or gstrExportFormat = "FixedLengthFile" Then
                    ' Delimited and fixed-length output share one path; the format check decides
                    ' between padding and delimiters.
                    Cursor = Cursors.WaitCursor
                    ' Used for the target folder, the extension of the separate files, and the
                    ' folder named in the closing message.
                    fiFileInfo = My.Computer.FileSystem.GetFileInfo(gstrExportFileSpec)
                    For intSourceDataGridView = 1 To 2
                        If intSourceDataGridView = 1 Then
                            dgThisDataGridView = grdFound
                        Else
                            dgThisDataGridView = grdNotFound
                        End If
                        ' With separate files each grid gets its own name plus the chosen file's
                        ' extension, for example a chosen "out.csv" gives FoundInTables.csv and
                        ' NotFoundInTables.csv in the same folder.
                        If gboolExportOneFile = False Then
                            If intSourceDataGridView = 1 Then
                                strFullFileSpec = IO.Path.Combine(fiFileInfo.Directory.ToString, "FoundInTables" & fiFileInfo.Extension)
                            Else
                                strFullFileSpec = IO.Path.Combine(fiFileInfo.Directory.ToString, "NotFoundInTables" & fiFileInfo.Extension)
                            End If
                            ' False overwrites any existing file of that name.
                            swStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFullFileSpec, False)
                        Else
                            strFullFileSpec = gstrExportFileSpec
                            If intSourceDataGridView = 1 Then
                                ' In one-file mode the first grid overwrites the chosen file...
                                swStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFullFileSpec, False)
                            Else
                                ' ...and the second grid is appended after it, so both sections
                                ' land in one file.
                                swStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFullFileSpec, True)
                            End If
                        End If
                        If gstrExportFormat = "FixedLengthFile" Then
                            'get widths
                            ReDim intMaxLen(dgThisDataGridView.Columns.Count - 1)
                            ' First pass: the width of each column is the longest non-empty cell
                            ' text, measured before any delimiter replacement.
                            For intRowIndex = 0 To dgThisDataGridView.Rows.Count - 1
                                For intColumnIndex = 1 To dgThisDataGridView.Columns.Count - 1
                                    If IsDBNull(dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value) Then
                                    ElseIf dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value = vbNullString Then
                                    Else
                                        If intMaxLen(intColumnIndex) < Len(dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value.ToString) Then
                                            intMaxLen(intColumnIndex) = Len(dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value.ToString)
                                        End If
                                    End If
                                Next
                            Next
                            ' The column Name also counts toward the width so the header row fits;
                            ' for example cells of length 3 and 7 with a name of length 9 give
                            ' width 9.
                            For intColumnIndex = 1 To dgThisDataGridView.Columns.Count - 1
                                If IsDBNull(dgThisDataGridView.Columns(intColumnIndex).Name) Then
                                ElseIf dgThisDataGridView.Columns(intColumnIndex).Name = vbNullString Then
                                Else
                                    If intMaxLen(intColumnIndex) < Len(dgThisDataGridView.Columns(intColumnIndex).Name.ToString) Then
                                        intMaxLen(intColumnIndex) = Len(dgThisDataGridView.Columns(intColumnIndex).Name.ToString)
                                    End If
                                End If
                            Next
                        End If
                        ' Two header lines: column names, then an underline row beneath them.
                        If gboolExportIncludeColumnHeader = True Then
                            For intPosition = 0 To 1
                                'think of the top two rows as the column header, underneath the column header
                                strExportString = ""
                                For intColumnIndex = 1 To dgThisDataGridView.Columns.Count - 1
                                    If intPosition = 0 Then
                                        ' The header line uses each column's Name, unlike the XML
                                        ' branch, which uses HeaderText.
                                        If IsDBNull(dgThisDataGridView.Columns(intColumnIndex).Name) Then
                                            strStringToWriteToFile = ""
                                        ElseIf dgThisDataGridView.Columns(intColumnIndex).Name = vbNullString Then
                                            strStringToWriteToFile = ""
                                        Else
                                            strStringToWriteToFile = dgThisDataGridView.Columns(intColumnIndex).Name.ToString
                                        End If
                                        ' Delimiters inside a name are swapped for the replacement
                                        ' string so they cannot split the field or the record.
                                        If InStr(strStringToWriteToFile, gstrExportFieldDelimiter) > 0 Or InStr(strStringToWriteToFile, gstrExportRecordDelimiter) > 0 Then
                                            strStringToWriteToFile = Replace(strStringToWriteToFile, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                            strStringToWriteToFile = Replace(strStringToWriteToFile, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                                        End If
                                    ElseIf gstrExportFormat = "FixedLengthFile" Then
                                        ' The underline is one character shorter than the column
                                        ' width, so padding leaves one space between underlines;
                                        ' for width 9 it is eight "=" and a space.
                                        If intMaxLen(intColumnIndex) > 0 Then
                                            strStringToWriteToFile = StrDup(intMaxLen(intColumnIndex) - 1, "=")
                                        Else
                                            ' A zero width gives an empty underline instead of a
                                            ' negative count.
                                            strStringToWriteToFile = StrDup(intMaxLen(intColumnIndex), "=")
                                        End If
                                    Else
                                        ' Delimited files use a fixed four-character underline in
                                        ' each field.
                                        strStringToWriteToFile = "===="
                                    End If
                                    'write to file
                                    If intColumnIndex = 1 Then
                                        If gstrExportFormat = "FixedLengthFile" Then
                                            ' Appending spaces then taking Left pads short text
                                            ' and cuts long text to exactly the column width; for
                                            ' width 5, "ab" becomes "ab   ".
                                            strExportString = Strings.Left(strStringToWriteToFile & Space(intMaxLen(intColumnIndex)), intMaxLen(intColumnIndex))
                                        Else
                                            strExportString = strStringToWriteToFile
                                        End If
                                    Else
                                        If gstrExportFormat = "FixedLengthFile" Then
                                            strExportString = strExportString & Strings.Left(strStringToWriteToFile & Space(intMaxLen(intColumnIndex)), intMaxLen(intColumnIndex))
                                        Else
                                            ' Delimited fields are joined with the field delimiter
                                            ' only between columns, never before the first.
                                            strExportString = strExportString & gstrExportFieldDelimiter & strStringToWriteToFile
                                        End If
                                    End If
                                Next
                                ' Each header line ends with the record delimiter chosen in the
                                ' dialog.
                                swStreamWriter.Write(strExportString & gstrExportRecordDelimiter)
                            Next
                        End If
                        ' Data rows follow the same rules as the header: grid columns from 1, null
                        ' and empty cells as "", delimiters replaced, then padded or joined.
                        For intRowIndex = 0 To dgThisDataGridView.Rows.Count - 1
                            'add each row
                            strExportString = ""
                            For intColumnIndex = 1 To dgThisDataGridView.Columns.Count - 1
                                'read datagrid
                                If IsDBNull(dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value) Then
                                    strStringToWriteToFile = ""
                                ElseIf dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value = vbNullString Then
                                    strStringToWriteToFile = ""
                                Else
                                    strStringToWriteToFile = dgThisDataGridView.Rows(intRowIndex).Cells(intColumnIndex).Value.ToString
                                End If
                                ' For example with field delimiter "," and replacement ";", the
                                ' value "a,b" is written as "a;b".
                                If InStr(strStringToWriteToFile, gstrExportFieldDelimiter) > 0 Or InStr(strStringToWriteToFile, gstrExportRecordDelimiter) > 0 Then
                                    strStringToWriteToFile = Replace(strStringToWriteToFile, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                    strStringToWriteToFile = Replace(strStringToWriteToFile, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                                End If
                                'write to file
                                If intColumnIndex = 1 Then
                                    If gstrExportFormat = "FixedLengthFile" Then
                                        strExportString = Strings.Left(strStringToWriteToFile & Space(intMaxLen(intColumnIndex)), intMaxLen(intColumnIndex))
                                    Else
                                        strExportString = strStringToWriteToFile
                                    End If
                                Else
                                    If gstrExportFormat = "FixedLengthFile" Then
                                        ' In fixed-length output no delimiter is placed between
                                        ' columns; the padding alone separates them.
                                        strExportString = strExportString & Strings.Left(strStringToWriteToFile & Space(intMaxLen(intColumnIndex)), intMaxLen(intColumnIndex))
                                    Else
                                        strExportString = strExportString & gstrExportFieldDelimiter & strStringToWriteToFile
                                    End If
                                End If
                            Next
                            ' Each record ends with the chosen record delimiter.
                            swStreamWriter.Write(strExportString & gstrExportRecordDelimiter)
                        Next
                        ' Closed after each grid so the one-file append in the second pass reopens
                        ' a fully flushed file.
                        swStreamWriter.Close()
                    Next
                    ' Reached only when both grids were written without an exception.
                    intReturnCode = 1
                    If intReturnCode = 1 Then
                        MsgBox("Saved successfully. The text files are located in " & fiFileInfo.DirectoryName, MsgBoxStyle.Information, "Saved successfully")
                    End If
                End If
                '===============
                'DatabaseTables
                '===============
                If gstrExportFormat = "DatabaseTables" Then
                    ' Saving to tables runs one SQL script from the project resources instead of
                    ' reading the grids row by row.
                    Cursor = Cursors.WaitCursor
                    ' A separate script is used when the repository database is tempdb.
                    If gstrRepositoryDatabaseName = "tempdb" Then
                        ' The project ID is substituted as plain text, without quotes.
                        QueryString = Replace(My.Resources.SaveDataGridToDatabaseTempdb, "<<PROJECTID>>", gstrProjectID)
                    Else
                        QueryString = Replace(My.Resources.SaveDataGridToDatabase, "<<PROJECTID>>", gstrProjectID)
                    End If
                    ' The target database name becomes a Unicode SQL literal with embedded quotes
                    ' doubled, so "Sales'DB" becomes N'Sales''DB'.
                    QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(gstrSaveToDatabaseName, "'", "''") & "'")
                    QueryString = Replace(QueryString, "<<QUERYTYPE>>", "N'PreliminarySummary'")
                    ' The call's result goes to the form-level field, not the local code checked
                    ' below.
                    Me.intReturnCode = gExecuteQueryAndReturnNothing(0, QueryString, 0)
                    ' The local code is set to 1 once the call returns, so success is shown
                    ' whenever the call does not throw.
                    intReturnCode = 1
                    If intReturnCode = 1 Then
                        MsgBox("Saved successfully.  Tables (NOT_FOUND_IN_TABLE/VIEW and FOUND_IN_TABLE/VIEW) are now available in the " & gstrSaveToDatabaseName & " database.", MsgBoxStyle.Information, "Saved successfully")
                    End If
                End If
            Else
                ' Cancelling the dialog is not reported as a failure in Finally.
                intReturnCode = 2
            End If
        Catch ex As Exception
            'unexpected error
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' QueryString is logged with the error; it holds the export SQL only if the failure
            ' came in the database branch.
            gLogError(Me.Name, QueryString)
            ' Keeps the export from repeating after an error.
            TimerExport.Enabled = False
            ' A file export that failed part way still releases its file.
            If swStreamWriter IsNot Nothing Then swStreamWriter.Close()
        Finally
            ' Runs on success, cancel and failure alike, restoring the status, elapsed time and
            ' cursor.
            lblStatus.Text = "Status: Done."
            ' Whole seconds between start and now; for example a start of 100 and an end of 103
            ' shows "Timer: 3 seconds.".
            lblQueryTime.Text = "Timer: " & (CLng(DateAndTime.Timer) - lngStartTime) & " seconds. "
            Cursor = Cursors.Default
            ' Only the 0 case gets a failure message; 1 and 2 already had their own outcome.
            If intReturnCode = 0 Then
                MsgBox("Save was unsuccessful", MsgBoxStyle.Information, "Unsuccessful")
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Switches off all seven form timers so none of their tick handlers fire while another
    ''' operation starts.
    ''' </summary>
    Private Sub TurnOffAllTimers()
        If Timer1.Enabled Then
            Timer1.Enabled = False
        End If
        If Timer2.Enabled Then
            Timer2.Enabled = False
        End If
        If Timer3.Enabled Then
            Timer3.Enabled = False
        End If
        If Timer4.Enabled Then
            Timer4.Enabled = False
        End If
        If Timer5.Enabled Then
            Timer5.Enabled = False
        End If
        If Timer6.Enabled Then
            Timer6.Enabled = False
        End If
        If TimerExport.Enabled Then
            TimerExport.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Starts row counting for the found tables; it does nothing when grdFound is empty.
    ''' </summary>
    Private Sub btnGetRowCounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetRowCounts.Click

        Try
            ' The guard also keeps the progress bar valid: with at least one row, Maximum is at
            ' least 1, so Value = 1 stays in range.
            If grdFound.Rows.Count > 0 Then
                ' Busy if any of the six async flags is set, any of the six async connections is
                ' open, or Timer4 or Timer6 is running.
                If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Or boolCheckForAsyncResults2 = True Or connAsync2.State = ConnectionState.Open Or boolCheckForAsyncResults3 = True Or connAsync3.State = ConnectionState.Open Or boolCheckForAsyncResults4 = True Or connAsync4.State = ConnectionState.Open Or boolCheckForAsyncResults5 = True Or connAsync5.State = ConnectionState.Open Or Timer4.Enabled Or Timer6.Enabled Then
                    Select Case MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Stop Search")
                        Case MsgBoxResult.Yes
                            ' On Yes the background query is cancelled and counting goes on; any
                            ' other answer leaves everything as it is.
                            CancelAsync()
                        Case Else
                            Exit Sub
                    End Select
                End If
                ' Stops every timer, including any earlier export or count, before Timer5 is
                ' restarted below.
                TurnOffAllTimers()
                ProgressBar1.Minimum = 0
                ' One progress step per row of grdFound.
                ProgressBar1.Maximum = grdFound.Rows.Count
                ProgressBar1.Value = 1
                ProgressBar1.Visible = True
                ' The counter is reset to -1 before Timer5 is enabled.
                intTableCount = -1
                'report results of starting asynchronous processing - start the timer
                lngStartTime = CLng(DateAndTime.Timer)
                ' Shows zero seconds right away, since the start time was just taken.
                lblQueryTime.Text = "Timer: " & (CLng(DateAndTime.Timer) - lngStartTime) & " seconds. "
                lblStatus.Text = "Status: Analyzing row counts."
                ' Enabled last, after the progress bar, counter and labels are ready.
                Timer5.Enabled = True
            End If
        Catch ex As Exception

            'unexpected error
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Does not export directly; after the busy check it only sets the status and enables
    ''' TimerExport, whose tick runs the export.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            ' Same busy check as the row-count button, including Timer4 and Timer6.
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Or boolCheckForAsyncResults2 = True Or connAsync2.State = ConnectionState.Open Or boolCheckForAsyncResults3 = True Or connAsync3.State = ConnectionState.Open Or boolCheckForAsyncResults4 = True Or connAsync4.State = ConnectionState.Open Or boolCheckForAsyncResults5 = True Or connAsync5.State = ConnectionState.Open Or Timer4.Enabled Or Timer6.Enabled Then
                Select Case MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Stop Search")
                    Case MsgBoxResult.Yes
                        CancelAsync()
                    Case Else
                        ' Declining leaves the running query alone and starts no export.
                        Exit Sub
                End Select
            End If
            lblStatus.Text = "Status: Exporting..."
            ' The tick handler disables the timer again as its first action.
            TimerExport.Enabled = True
        Catch ex As Exception

            'unexpected error
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' Column 5 of both grids is shown or hidden together so the two grids keep the same layout.
    ''' </summary>
    Private Sub chkShowTotalRecords_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowTotalRecords.CheckedChanged

        If chkShowTotalRecords.Checked Then
            grdFound.Columns(5).Visible = True
            grdNotFound.Columns(5).Visible = True
        Else
            grdFound.Columns(5).Visible = False
            grdNotFound.Columns(5).Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Lays out the two grids, their count labels, the side panel and the checkbox from the current
    ''' form size, and refreshes both row counts.
    ''' </summary>
    Private Sub ResizeControls()

        ' The counts are refreshed on every resize, not only when the grids change.
        lblFoundCount.Text = grdFound.RowCount
        lblNotFoundCount.Text = grdNotFound.RowCount
        'width
        If Me.Width > 200 Then
            ' Both grids get the width left after a 30-pixel margin, the panel and a 10-pixel gap;
            ' a form 800 wide with a 150-wide panel gives 610.
            grdFound.Width = Me.Width - 30 - TableLayoutPanel1.Width - 10
            grdNotFound.Width = Me.Width - 30 - TableLayoutPanel1.Width - 10
            ' The panel sits 10 pixels to the right of the grids.
            TableLayoutPanel1.Left = grdFound.Left + grdFound.Width + 10
            ' AutoSize is set before the label width is read so each caption starts right after
            ' its count text.
            lblFoundCount.AutoSize = True
            lblFoundCount.Left = grdFound.Left
            lblAvailableFound.Left = lblFoundCount.Left + lblFoundCount.Width
            lblNotFoundCount.AutoSize = True
            lblNotFoundCount.Left = grdNotFound.Left
            lblNotFound.Left = lblNotFoundCount.Left + lblNotFoundCount.Width
            chkShowTotalRecords.Left = TableLayoutPanel1.Left + 4
        End If
        'height
        If Me.Height > 200 Then
            ' The height left after fixed margins and both count labels is split 70/30 between the
            ' grids; a 600-high form with 13-high labels leaves 424, giving about 297 and 127
            ' pixels.
            grdFound.Height = (Me.Height - 80 - lblNotFoundCount.Height - 60 - lblFoundCount.Height - 10) * 0.7
            grdNotFound.Height = (Me.Height - 80 - lblNotFoundCount.Height - 60 - lblFoundCount.Height - 10) * 0.3
            TableLayoutPanel1.Top = grdFound.Top
            ' The not-found label goes 20 pixels below the found grid, and the not-found grid 20
            ' pixels below that label.
            lblNotFoundCount.Top = grdFound.Top + grdFound.Height + 20
            lblNotFound.Top = lblNotFoundCount.Top
            grdNotFound.Top = lblNotFoundCount.Top + 20
            ' The checkbox sits 10 pixels under the panel, so it follows the panel's height.
            chkShowTotalRecords.Top = TableLayoutPanel1.Top + TableLayoutPanel1.Height + 10
        End If

    End Sub

    Private Sub frmSearchSummary_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Every size change reruns the whole layout.
        ResizeControls()
    End Sub

    ''' <summary>
    ''' Opens the table picker for fetching actual data; it does nothing when grdFound is empty.
    ''' </summary>
    Private Sub btnGetData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetData.Click

        Try
            If grdFound.Rows.Count > 0 Then
                If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Or boolCheckForAsyncResults2 = True Or connAsync2.State = ConnectionState.Open Or boolCheckForAsyncResults3 = True Or connAsync3.State = ConnectionState.Open Or boolCheckForAsyncResults4 = True Or connAsync4.State = ConnectionState.Open Or boolCheckForAsyncResults5 = True Or connAsync5.State = ConnectionState.Open Or Timer4.Enabled Or Timer6.Enabled Then
                    Select Case MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Stop Search")
                        Case MsgBoxResult.Yes
                            CancelAsync()
                        Case Else
                            Exit Sub
                    End Select
                End If
                ' Background timers are stopped before the modal picker opens.
                TurnOffAllTimers()
                ' Disposing first means the picker opens as a fresh default instance each time.
                frmSelectTablesForData.Dispose()
                frmSelectTablesForData.ShowDialog()
                ' The picker can set this global flag to close the search form once it returns.
                If gboolCloseSearchForms = True Then
                    Me.Close()
                End If
            End If
        Catch ex As Exception

            'unexpected error
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub


    ''' <summary>
    ''' Closes the form after offering to cancel a background query.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Unlike the other buttons, this check covers only the six async flags and
            ' connections, not Timer4 or Timer6.
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Or boolCheckForAsyncResults2 = True Or connAsync2.State = ConnectionState.Open Or boolCheckForAsyncResults3 = True Or connAsync3.State = ConnectionState.Open Or boolCheckForAsyncResults4 = True Or connAsync4.State = ConnectionState.Open Or boolCheckForAsyncResults5 = True Or connAsync5.State = ConnectionState.Open Then
                Select Case MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Stop Search")
                    Case MsgBoxResult.Yes
                        CancelAsync()
                    Case Else
                        Exit Sub
                End Select
            End If
            ' Reached after a Yes that cancelled the query, or when nothing was running.
            Me.Close()
        Catch ex As Exception

            'unexpected error
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

End Class
