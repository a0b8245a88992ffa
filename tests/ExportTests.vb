''' <summary>Save Summaries As writes each format.</summary>
Public Class ExportTests

    ''' <summary>
    ''' The constructor deletes and recreates this folder, so each test starts with it empty; the
    ''' Cancel test depends on that.
    ''' </summary>
    ReadOnly strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "SQLLocatorExport")
    ReadOnly frmSummary As frmSearchSummary

    Public Sub New()
        SearchTests.MakeShopDatabases()
        OpenRepository()
        If IO.Directory.Exists(strFolder) Then IO.Directory.Delete(strFolder, True)
        IO.Directory.CreateDirectory(strFolder)
        ' Every export works on this one search: three found objects (customers, orders,
        ' v_needles) and one not found (contacts).
        frmSummary = Search(Sub(d) d.txtSearchText.Text = "needle", "lt_shop", "lt_crm")
    End Sub

    ''' <summary>Clicks Save Summaries As, lets choose fill the dialog and answers it with strButton.</summary>
    Private Sub Save(ByVal choose As Action(Of frmExportResults), Optional ByVal strButton As String = "OK")
        ' When the timer finds the export dialog open, choose fills it first and then the button
        ' named strButton is clicked.
        Dim dialogs As New Dictionary(Of String, Action(Of Form)) From {{"frmExportResults", Sub(f) choose(CType(f, frmExportResults))}}
        AnswerDialogs({strButton}, dialogs)
        ' Emptied after the constructor's search, so the test sees only the captions answered
        ' during this export.
        lstAnswered.Clear()
        ClickAndWait(frmSummary, frmSummary.btnExport)
    End Sub

    Private Function ReadLines(ByVal strName As String) As String()
        Return IO.File.ReadAllLines(IO.Path.Combine(strFolder, strName))
    End Function

    <Fact>
    Public Sub XmlFilesHoldBothGridsWithTheirSchemas()
        Save(Sub(f)
                 f.rdoXMLFile.Checked = True
                 f.txtFileSpec.Text = IO.Path.Combine(strFolder, "summary.xml")
             End Sub)
        ' Reading the schema first gives the DataSet its columns from the written .xsd, so the
        ' column "Table/View" must be in that schema.
        Dim dsFound As New DataSet
        ' The files take the grids' names, FoundInTables and NotFoundInTables, not the summary.xml
        ' name typed in the dialog.
        dsFound.ReadXmlSchema(IO.Path.Combine(strFolder, "FoundInTables.xsd"))
        dsFound.ReadXml(IO.Path.Combine(strFolder, "FoundInTables.xml"))
        Assert.Equal({"customers", "orders", "v_needles"}, dsFound.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("Table/View").ToString).OrderBy(Function(s) s).ToArray)
        Assert.Contains("contacts", IO.File.ReadAllText(IO.Path.Combine(strFolder, "NotFoundInTables.xml")))
        Assert.True(IO.File.Exists(IO.Path.Combine(strFolder, "NotFoundInTables.xsd")))
        ' Apart from the Save Summaries dialog itself, the one box answered is the completion
        ' message, answered OK.
        Assert.Equal({"Completed loading into Excel: OK"}, lstAnswered.Where(Function(s) Not s.StartsWith("Save Summaries")).ToArray)
    End Sub

    <Fact>
    Public Sub DelimitedFilesOneForEachGridOrBothInOne()
        Save(Sub(f)
                 f.rdoDelimitedFile.Checked = True
                 f.txtFileSpec.Text = IO.Path.Combine(strFolder, "summary.csv")
                 f.chkOneFile.Checked = False
             End Sub)
        Dim strFound = ReadLines("FoundInTables.csv")
        Assert.Equal("Type,Database,Schema (Owner),Table/View,Total Rows In Table,Rows Found,SearchTextInd,SearchNumericRangeInd,SearchDateRangeInd,CheckExistDuration,GetRowCountsDuration,GetDataDuration", strFound(0))
        ' Two lines ahead of the data (the header is the first) plus one line for each of the
        ' three found objects.
        Assert.Equal(2 + 3, strFound.Length)
        ' For orders: Total Rows 3, an empty Rows Found because no row counts were taken, and
        ' SearchTextInd 1 for a text search.
        Assert.StartsWith("Table,lt_shop,dbo,orders,3,,1,0,0,", strFound.First(Function(s) s.Contains("orders")))
        ' The same two leading lines plus the one row for contacts.
        Assert.Equal(2 + 1, ReadLines("NotFoundInTables.csv").Length)

        Save(Sub(f)
                 f.rdoDelimitedFile.Checked = True
                 f.txtFileSpec.Text = IO.Path.Combine(strFolder, "both.txt")
                 f.chkOneFile.Checked = True
             End Sub)
        Dim strBoth = ReadLines("both.txt")
        ' One file holds both sections in order, 5 found lines then 3 not-found lines, which is
        ' why contacts is on the last line.
        Assert.Equal(2 + 3 + 2 + 1, strBoth.Length)
        Assert.Contains("contacts", strBoth.Last)

        Save(Sub(f)
                 f.rdoDelimitedFile.Checked = True
                 f.txtFileSpec.Text = IO.Path.Combine(strFolder, "records.txt")
                 f.chkOneFile.Checked = True
                 f.txtRecordDelimiter.Text = "|"
             End Sub)
        ' With | as the record delimiter the records split back into the same lines as both.txt;
        ' TrimEnd drops the final | so no empty last element appears.
        Assert.Equal(strBoth, IO.File.ReadAllText(IO.Path.Combine(strFolder, "records.txt")).TrimEnd("|"c).Split("|"c))
    End Sub

    <Fact>
    Public Sub FixedLengthFileLinesUpTheColumns()
        Save(Sub(f)
                 f.rdoFixedLengthFile.Checked = True
                 f.txtFileSpec.Text = IO.Path.Combine(strFolder, "summary.txt")
             End Sub)
        Dim strFound = ReadLines("FoundInTables.txt")
        Dim intDatabaseAt As Integer = strFound(0).IndexOf("Database")
        Assert.True(intDatabaseAt > 0)
        ' Skip(2) passes the two heading lines; each data row has its database name starting at
        ' the column where the Database heading starts.
        Assert.All(strFound.Skip(2), Sub(s) Assert.Matches("^lt_(shop|crm) ", s.Substring(intDatabaseAt)))
        ' Every line, headings included, is padded to one length.
        Assert.Equal(1, strFound.Select(Function(s) s.Length).Distinct.Count)
    End Sub

    <Fact>
    Public Sub DatabaseTablesHoldTheGridsRows()
        Save(Sub(f)
                 f.rdoDatabaseTables.Checked = True
                 f.cmbDatabase.SelectedItem = "lt_crm"
             End Sub)
        ' The brackets are needed because both table names contain a slash; the three found
        ' objects become three rows.
        Assert.Equal(3, CInt(QueryValue("SELECT COUNT(*) FROM lt_crm.[FOUND_IN_TABLE/VIEW]")))
        Assert.Equal("contacts", QueryValue("SELECT [Table/View] FROM lt_crm.[NOT_FOUND_IN_TABLE/VIEW]"))
    End Sub

    <Fact>
    Public Sub CancelWritesNothingAndReportsNoFailure()
        Save(Sub(f)
                 f.rdoDelimitedFile.Checked = True
                 f.txtFileSpec.Text = IO.Path.Combine(strFolder, "summary.csv")
             End Sub, "Cancel")
        ' Cancel leaves no file behind, and the only box answered is the dialog itself, so no
        ' failure message was shown.
        Assert.Empty(IO.Directory.GetFiles(strFolder))
        Assert.Equal({"Save Summaries As: Cancel"}, lstAnswered.ToArray)
    End Sub

End Class
