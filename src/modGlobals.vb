''' <summary>
''' The program's shared state and the helpers that run SQL on the repository database.
''' </summary>
Module modGlobals

    Public gboolInArchiveMode As Boolean
    Public gstrProjectID As String = ""
    Public gstrRepositoryDatabaseName As String = ""
    Public gstrRepositoryAsyncConnectionString As String = ""
    Public gconnRepository As SqlConnection
    Public gboolUseMultipleThreads As Boolean
    Public gstrShowArchivedGetData As String = ""
    Public gstrShowArchivedRowCounts As String = ""
    Public gboolError As Boolean
    Public gboolCloseSearchForms As Boolean
    Public glngPreviousWindowWidth As Long
    Public glngPreviousWindowHeight As Long
    Public gboolPreviousWindowMaximized As Boolean

    'Choices made in frmExportResults
    Public gstrExportFormat As String = ""
    Public gstrExportFileSpec As String = ""
    Public gboolExportOneFile As Boolean
    Public gstrExportFieldDelimiter As String = ""
    Public gstrExportRecordDelimiter As String = ""
    Public gstrExportReplaceDelimiter As String = ""
    Public gboolExportIncludeColumnHeader As Boolean
    Public gstrSaveToDatabaseName As String = ""

    ''' <summary>The plain text log that gLogError appends to.</summary>
    Public ReadOnly gstrLogFileSpec As String = IO.Path.Combine(IO.Path.GetTempPath(), "SQLLocator.log")

    ''' <summary>
    ''' Opens gconnRepository on the given connection string, sets the repository globals and
    ''' creates the repository tables when they are missing.
    ''' </summary>
    Public Sub gOpenRepository(ByVal strConnectionString As String)
        If gconnRepository IsNot Nothing Then gconnRepository.Close()
        gconnRepository = New SqlConnection(strConnectionString)
        gconnRepository.Open()
        gstrRepositoryDatabaseName = gconnRepository.Database
        gstrRepositoryAsyncConnectionString = strConnectionString
        gboolUseMultipleThreads = My.Settings.UseMultipleThreads
        Dim objReader As SqlDataReader = gExecuteQueryAndReturnDataReader(0, "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES t WHERE t.TABLE_NAME = 'SearchProject';", gconnRepository, False, 60)
        objReader.Read()
        Dim boolMissing As Boolean = (CLng(objReader(0)) = 0)
        objReader.Close()
        If boolMissing Then gExecuteQueryAndReturnNothing(0, My.Resources.CreateRepository, 60)
    End Sub

    ''' <summary>
    ''' Appends the time, the form, Err.Description and the SQL to the log file. Called inside Catch
    ''' blocks; it never throws.
    ''' </summary>
    Public Sub gLogError(ByVal strFormName As String, ByVal strSQL As String)
        Try
            IO.File.AppendAllText(gstrLogFileSpec, Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & strFormName & vbTab & Err.Description & vbCrLf & strSQL & vbCrLf)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Makes a command for the SQL. intCommandType 0 means the SQL is plain text; a timeout of 0
    ''' means none.
    ''' </summary>
    Private Function NewCommand(ByVal intCommandType As Integer, ByVal strSQL As String, ByVal conn As SqlConnection, ByVal intTimeoutSeconds As Integer) As SqlCommand
        NewCommand = New SqlCommand(strSQL, conn)
        If intCommandType = 0 Then NewCommand.CommandType = CommandType.Text
        NewCommand.CommandTimeout = intTimeoutSeconds
    End Function

    ''' <summary>
    ''' Runs the SQL on the repository. Returns 0 when it ran; on failure it shows and logs the
    ''' error and returns 1.
    ''' </summary>
    Public Function gExecuteQueryAndReturnNothing(ByVal intCommandType As Integer, ByVal strSQL As String, ByVal intTimeoutSeconds As Integer) As Integer
        Try
            NewCommand(intCommandType, strSQL, gconnRepository, intTimeoutSeconds).ExecuteNonQuery()
            Return 0
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobals", strSQL)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Runs the SQL on the given open connection and returns the open reader; the caller closes it.
    ''' With boolCloseConnection the connection closes with the reader.
    ''' </summary>
    Public Function gExecuteQueryAndReturnDataReader(ByVal intCommandType As Integer, ByVal strSQL As String, ByVal conn As SqlConnection, ByVal boolCloseConnection As Boolean, ByVal intTimeoutSeconds As Integer) As SqlDataReader
        Return NewCommand(intCommandType, strSQL, conn, intTimeoutSeconds).ExecuteReader(If(boolCloseConnection, CommandBehavior.CloseConnection, CommandBehavior.Default))
    End Function

    ''' <summary>The user databases of the server, by name.</summary>
    Public Function gListDatabases() As String()
        Dim lstNames As New List(Of String)
        Dim objReader As SqlDataReader = gExecuteQueryAndReturnDataReader(0, "SELECT d.name FROM sys.databases d ORDER BY d.name;", gconnRepository, False, 60)
        While objReader.Read
            lstNames.Add(objReader(0).ToString)
        End While
        objReader.Close()
        Return lstNames.ToArray
    End Function

End Module
