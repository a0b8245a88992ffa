''' <summary>
''' Asks where and how to save the search summaries. OK fills the export globals that the
''' summary's TimerExport reads; Cancel leaves them as they were.
''' </summary>
Public Class frmExportResults

    ''' <summary>
    ''' Any failure while filling the defaults shows the error and logs it with an empty SQL text,
    ''' since no query runs here, and the form still opens.
    ''' </summary>
    Private Sub frmExportResults_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The default path is a file in the user's documents folder, so the box is never empty
            ' when the form opens.
            txtFileSpec.Text = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "SearchSummary.txt")
            cmbDatabase.Items.AddRange(gListDatabases())
            ' Preselecting the first database gives cmbDatabase.Text a value at OK; an empty list
            ' leaves nothing selected.
            If cmbDatabase.Items.Count > 0 Then cmbDatabase.SelectedIndex = 0
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Using dlgSave As New SaveFileDialog
            dlgSave.FileName = txtFileSpec.Text
            ' Only OK in the save dialog replaces the path; cancelling it keeps the earlier text.
            If dlgSave.ShowDialog(Me) = DialogResult.OK Then txtFileSpec.Text = dlgSave.FileName
        End Using
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' XML is the fallback whenever none of the other three format buttons is checked.
        If rdoDelimitedFile.Checked Then
            gstrExportFormat = "DelimitedFile"
        ElseIf rdoFixedLengthFile.Checked Then
            gstrExportFormat = "FixedLengthFile"
        ElseIf rdoDatabaseTables.Checked Then
            gstrExportFormat = "DatabaseTables"
        Else
            gstrExportFormat = "XMLFile"
        End If
        gstrExportFileSpec = txtFileSpec.Text
        gboolExportOneFile = chkOneFile.Checked
        gstrExportFieldDelimiter = txtFieldDelimiter.Text
        'An empty record delimiter keeps the system's line break
        gstrExportRecordDelimiter = If(txtRecordDelimiter.Text = "", Environment.NewLine, txtRecordDelimiter.Text)
        gstrExportReplaceDelimiter = txtReplaceDelimiter.Text
        gboolExportIncludeColumnHeader = chkIncludeColumnHeader.Checked
        gstrSaveToDatabaseName = cmbDatabase.Text
        ' Setting DialogResult ends the dialog, so the caller sees OK only after every export
        ' global above has been filled.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
