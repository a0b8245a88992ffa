''' <summary>Get Data shows the rows of the chosen found objects that match the search.</summary>
Public Class GetDataTests

    ''' <summary>
    ''' Fresh lt_shop and lt_crm databases and a reopened repository, whose answering timer closes
    ''' the Get Data dialog for ShownData.
    ''' </summary>
    Public Sub New()
        SearchTests.MakeShopDatabases()
        OpenRepository()
    End Sub

    ''' <summary>Opens Get Data with open; returns each tab's title with its rows' first cells.</summary>
    Private Shared Function ShownData(ByVal open As Action) As String()
        Dim strShown As New List(Of String)
        ' The action runs when the timer finds the dialog open, before Close is clicked, so every
        ' tab's grid is read while it is still shown.
        Dim dialogs As New Dictionary(Of String, Action(Of Form)) From {{"frmSelectTablesForData", Sub(f)
                                                                                                     For Each tabPage As TabPage In CType(f, frmSelectTablesForData).tabData.TabPages
                                                                                                         Dim dtData As DataTable = tabPage.Controls.OfType(Of DataGridView).Single.DataSource
                                                                                                         ' Gives for example "lt_shop.dbo.orders: 2,3", the
                                                                                                         ' ids of the two orders whose note holds needle.
                                                                                                         strShown.Add(tabPage.Text & ": " & Join(dtData.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray, ","))
                                                                                                     Next
                                                                                                 End Sub}}
        AnswerDialogs({"Close"}, dialogs)
        open()
        Return strShown.ToArray
    End Function

    <Fact>
    Public Sub DoubleClickOnAFoundRowShowsItsMatchingRows()
        Dim frmSummary = Search(Sub(d) d.txtSearchText.Text = "needle", "lt_shop", "lt_crm")
        frmSummary.grdFound.ClearSelection()
        ' Cells(4) holds the object name, so only the orders row is selected.
        frmSummary.grdFound.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(4).Value = "orders").Selected = True
        ' OnDoubleClick is protected, so reflection raises the grid's DoubleClick event as a mouse
        ' double-click would.
        Dim strShown = ShownData(Sub() GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSummary.grdFound, {EventArgs.Empty}))
        Assert.Equal({"lt_shop.dbo.orders: 2,3"}, strShown)
        Assert.Empty(lstAnswered.Where(Function(s) Not s.StartsWith("Get Data")))
    End Sub

    <Fact>
    Public Sub TwoChosenObjectsShowBoth()
        Dim frmSummary = Search(Sub(d) d.txtSearchText.Text = "needle", "lt_shop", "lt_crm")
        frmSummary.grdFound.ClearSelection()
        ' Cells(2) holds the database, so the customers and orders rows are selected.
        For Each rowFound In frmSummary.grdFound.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(2).Value = "lt_shop")
            rowFound.Selected = True
        Next
        Dim strShown = ShownData(Sub() frmSummary.btnGetData.PerformClick())
        ' Sorted so the tab order does not matter; customers shows its first column, the name.
        Assert.Equal({"lt_shop.dbo.customers: Alice Needle", "lt_shop.dbo.orders: 2,3"}, strShown.OrderBy(Function(s) s).ToArray)
    End Sub

End Class
