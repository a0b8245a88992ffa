-- The repository tables: the search definitions, their databases, the objects and columns each
-- search looks at with its results, and the recorded durations behind the estimates.
CREATE TABLE SearchProject (ProjectID INT NOT NULL PRIMARY KEY, SearchType NVARCHAR(10), SearchText NVARCHAR(4000), SearchPattern NVARCHAR(4000), NumberFrom DECIMAL(38, 10), NumberTo DECIMAL(38, 10), DateFrom DATETIME, DateTo DATETIME, DateFilter INT, ShortDefinition NVARCHAR(400), CreatedDate DATETIME);
CREATE TABLE SearchProjectDatabase (ProjectID INT NOT NULL, DatabaseName NVARCHAR(128) NOT NULL);
CREATE TABLE SearchObject (ProjectID INT NOT NULL, DBObjectID INT NOT NULL, ObjectType NVARCHAR(10), DatabaseName NVARCHAR(128), OwnerName NVARCHAR(128), ObjectName NVARCHAR(128), RowsCount BIGINT, SearchTextInd NVARCHAR(1), SearchNumericRangeInd NVARCHAR(1), SearchDateRangeInd NVARCHAR(1), SearchCondition NVARCHAR(MAX), ExistQuery NVARCHAR(MAX), CountQuery NVARCHAR(MAX), FoundInd INT, RowsFound BIGINT, CheckExistDuration INT, GetRowCountsDuration INT, GetDataDuration INT, PRIMARY KEY (ProjectID, DBObjectID));
CREATE TABLE SearchColumn (ProjectID INT NOT NULL, DBObjectID INT NOT NULL, ColumnName NVARCHAR(128), ColumnKind NVARCHAR(10));
CREATE TABLE ExecutionEstimate (DatabaseName NVARCHAR(128), OwnerName NVARCHAR(128), ObjectName NVARCHAR(128), Stage NVARCHAR(40), Duration INT, RecordedDate DATETIME);
