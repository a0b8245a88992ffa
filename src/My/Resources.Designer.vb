Namespace My.Resources

    ''' <summary>
    ''' The SQL scripts of the program, each read from its file under Sql\ (see Resources.resx).
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SQLLocator.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CreateRepository() As String
            Get
                Return ResourceManager.GetString("CreateRepository")
            End Get
        End Property

        Friend ReadOnly Property ProjectSearchClauseSetup() As String
            Get
                Return ResourceManager.GetString("ProjectSearchClauseSetup")
            End Get
        End Property

        Friend ReadOnly Property ProjectSearchClauseSetupTempdb() As String
            Get
                Return ResourceManager.GetString("ProjectSearchClauseSetupTempdb")
            End Get
        End Property

        Friend ReadOnly Property PopulateDBObjects() As String
            Get
                Return ResourceManager.GetString("PopulateDBObjects")
            End Get
        End Property

        Friend ReadOnly Property PopulateDBObjectsTempdb() As String
            Get
                Return ResourceManager.GetString("PopulateDBObjectsTempdb")
            End Get
        End Property

        Friend ReadOnly Property PopulateColumnLists() As String
            Get
                Return ResourceManager.GetString("PopulateColumnLists")
            End Get
        End Property

        Friend ReadOnly Property PopulateColumnListsTempdb() As String
            Get
                Return ResourceManager.GetString("PopulateColumnListsTempdb")
            End Get
        End Property

        Friend ReadOnly Property ListQueryForExistenceObjects() As String
            Get
                Return ResourceManager.GetString("ListQueryForExistenceObjects")
            End Get
        End Property

        Friend ReadOnly Property ListQueryForExistenceObjectsTempdb() As String
            Get
                Return ResourceManager.GetString("ListQueryForExistenceObjectsTempdb")
            End Get
        End Property

        Friend ReadOnly Property BuildQueryForExistence() As String
            Get
                Return ResourceManager.GetString("BuildQueryForExistence")
            End Get
        End Property

        Friend ReadOnly Property BuildQueryForExistenceTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForExistenceTempdb")
            End Get
        End Property

        Friend ReadOnly Property RunQueryForExistence() As String
            Get
                Return ResourceManager.GetString("RunQueryForExistence")
            End Get
        End Property

        Friend ReadOnly Property RunQueryForExistenceTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForExistenceTempdb")
            End Get
        End Property

        Friend ReadOnly Property TrackExecutionEstimate() As String
            Get
                Return ResourceManager.GetString("TrackExecutionEstimate")
            End Get
        End Property

        Friend ReadOnly Property TrackExecutionEstimateTempdb() As String
            Get
                Return ResourceManager.GetString("TrackExecutionEstimateTempdb")
            End Get
        End Property

        Friend ReadOnly Property BuildQueryForCount() As String
            Get
                Return ResourceManager.GetString("BuildQueryForCount")
            End Get
        End Property

        Friend ReadOnly Property BuildQueryForCountTempdb() As String
            Get
                Return ResourceManager.GetString("BuildQueryForCountTempdb")
            End Get
        End Property

        Friend ReadOnly Property RunQueryForCount() As String
            Get
                Return ResourceManager.GetString("RunQueryForCount")
            End Get
        End Property

        Friend ReadOnly Property RunQueryForCountTempdb() As String
            Get
                Return ResourceManager.GetString("RunQueryForCountTempdb")
            End Get
        End Property

        Friend ReadOnly Property GetDataForObject() As String
            Get
                Return ResourceManager.GetString("GetDataForObject")
            End Get
        End Property

        Friend ReadOnly Property GetDataForObjectTempdb() As String
            Get
                Return ResourceManager.GetString("GetDataForObjectTempdb")
            End Get
        End Property

        Friend ReadOnly Property SaveDataGridToDatabase() As String
            Get
                Return ResourceManager.GetString("SaveDataGridToDatabase")
            End Get
        End Property

        Friend ReadOnly Property SaveDataGridToDatabaseTempdb() As String
            Get
                Return ResourceManager.GetString("SaveDataGridToDatabaseTempdb")
            End Get
        End Property
    End Module
End Namespace
