''' <summary>
''' Drives the program's forms as a user would: makes test databases through the SQL Server
''' stand-in, fills the search definition, clicks, pumps the message loop until the status says a
''' stage is done, and answers message boxes and dialogs.
''' </summary>
Module TestHelpers

    Public Const strServer As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=test;Initial Catalog="
    'Captions of the message boxes answered while a test ran
    Public lstAnswered As New List(Of String)

    ReadOnly Property Forms As Global.SQLLocator.My.MyProject.MyForms
        Get
            Return Global.SQLLocator.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>Runs each statement on a scratch connection.</summary>
    Sub RunSql(ParamArray strStatements() As String)
        Using conn As New SqlConnection(strServer & "SQLLocatorTests")
            conn.Open()
            For Each strSQL As String In strStatements
                Call New SqlCommand(strSQL, conn).ExecuteNonQuery()
            Next
        End Using
    End Sub

    Function QueryValue(ByVal strSQL As String) As Object
        Using conn As New SqlConnection(strServer & "SQLLocatorTests")
            conn.Open()
            Return New SqlCommand(strSQL, conn).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Drops and makes a database, then runs the statements that fill it.</summary>
    Sub MakeDatabase(ByVal strName As String, ParamArray strStatements() As String)
        RunSql("DROP DATABASE IF EXISTS " & strName, "CREATE DATABASE " & strName)
        RunSql(strStatements)
    End Sub

    ''' <summary>What frmMain's Load does, on the named repository database.</summary>
    Sub OpenRepository(Optional ByVal strDatabase As String = "SQLLocatorRepository")
        gOpenRepository(strServer & strDatabase)
        glngPreviousWindowWidth = 0
        glngPreviousWindowHeight = 0
        gboolPreviousWindowMaximized = False
        lstAnswered.Clear()
        AnswerDialogs({"OK", "No"})
        If tmrAnswer IsNot Nothing Then tmrAnswer.Dispose()
        tmrAnswer = New Timer With {.Interval = 300}
        AddHandler tmrAnswer.Tick, AddressOf tmrAnswer_Tick
        tmrAnswer.Start()
    End Sub

    ''' <summary>Pumps the message loop until the condition holds or the seconds run out.</summary>
    Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal intSeconds As Integer = 60) As Boolean
        Dim dateEnd As Date = Now.AddSeconds(intSeconds)
        Do Until condition()
            If Now > dateEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return True
    End Function

    'How the answering timer answers; OpenRepository sets them back for each test
    Public strAnswerButtons() As String
    Public dialogActions As Dictionary(Of String, Action(Of Form))
    Private tmrAnswer As Timer

    ''' <summary>
    ''' From now on in this test, answers each message box, and each dialog named in dialogs, with
    ''' the first button whose text is in strButtons (a message box with none of them gets OK or No),
    ''' from a timer that ticks inside their modal loops. The dialog's action runs first.
    ''' </summary>
    Sub AnswerDialogs(ByVal strButtons() As String, Optional ByVal dialogs As Dictionary(Of String, Action(Of Form)) = Nothing)
        strAnswerButtons = strButtons
        dialogActions = If(dialogs, New Dictionary(Of String, Action(Of Form)))
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList
            Dim boolMessageBox As Boolean = frmOpen.GetType.Name = "MessageBoxForm"
            If Not boolMessageBox And Not dialogActions.ContainsKey(frmOpen.Name) Then Continue For
            If Not boolMessageBox Then dialogActions(frmOpen.Name)(frmOpen)
            Dim buttons = frmOpen.Controls.OfType(Of Button).ToList
            Dim btnAnswer = buttons.FirstOrDefault(Function(b) strAnswerButtons.Contains(b.Text.Replace("&", "")))
            If btnAnswer Is Nothing And boolMessageBox Then btnAnswer = buttons.FirstOrDefault(Function(b) {"OK", "No"}.Contains(b.Text.Replace("&", "")))
            If btnAnswer Is Nothing Then Continue For
            lstAnswered.Add(frmOpen.Text & ": " & btnAnswer.Text.Replace("&", ""))
            btnAnswer.PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' Opens a new search definition, chooses the databases, lets setup fill the rest and clicks
    ''' Search.
    ''' </summary>
    Function StartSearch(ByVal setup As Action(Of frmSearchDefinition), ParamArray strDatabases() As String) As frmSearchSummary
        Forms.frmSearchDefinition.Dispose()
        Dim frmDefinition As frmSearchDefinition = Forms.frmSearchDefinition
        frmDefinition.Show()
        For intIndex As Integer = 0 To frmDefinition.lstDatabases.Items.Count - 1
            frmDefinition.lstDatabases.SetItemChecked(intIndex, strDatabases.Contains(frmDefinition.lstDatabases.Items(intIndex).ToString))
        Next
        setup(frmDefinition)
        frmDefinition.btnSearch.PerformClick()
        Return Forms.frmSearchSummary
    End Function

    ''' <summary>StartSearch, then waits until the summary says "Status: Done.".</summary>
    Function Search(ByVal setup As Action(Of frmSearchDefinition), ParamArray strDatabases() As String) As frmSearchSummary
        Dim frmSummary As frmSearchSummary = StartSearch(setup, strDatabases)
        Assert.True(WaitFor(Function() frmSummary.lblStatus.Text = "Status: Done."), frmSummary.lblStatus.Text)
        Return frmSummary
    End Function

    ''' <summary>"database.object" of each grid row, sorted.</summary>
    Function Names(ByVal grdSummary As DataGridView) As String()
        Return grdSummary.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value & "." & r.Cells(4).Value)).OrderBy(Function(s) s).ToArray
    End Function

    ''' <summary>Clicks a summary button and waits until the status says "Status: Done." again.</summary>
    Sub ClickAndWait(ByVal frmSummary As frmSearchSummary, ByVal btnClicked As Button)
        frmSummary.lblStatus.Text = ""
        btnClicked.PerformClick()
        Assert.True(WaitFor(Function() frmSummary.lblStatus.Text = "Status: Done."), frmSummary.lblStatus.Text)
    End Sub

End Module
