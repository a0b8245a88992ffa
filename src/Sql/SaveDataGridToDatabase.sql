-- Creates (or replaces) the tables [FOUND_IN_TABLE/VIEW] and [NOT_FOUND_IN_TABLE/VIEW] in the named
-- database from the project's results, with the summary grids' columns.
DECLARE @sql NVARCHAR(MAX);
DECLARE @db NVARCHAR(128);
SET @db = <<DATABASENAME>>;
SET @sql = CONCAT('DROP TABLE IF EXISTS [', @db, '].[dbo].[FOUND_IN_TABLE/VIEW]; DROP TABLE IF EXISTS [', @db, '].[dbo].[NOT_FOUND_IN_TABLE/VIEW]; ',
    'CREATE TABLE [', @db, '].[dbo].[FOUND_IN_TABLE/VIEW] ([Type] NVARCHAR(10), [Database] NVARCHAR(128), [Schema (Owner)] NVARCHAR(128), [Table/View] NVARCHAR(128), [Total Rows In Table] BIGINT, [Rows Found] BIGINT); ',
    'CREATE TABLE [', @db, '].[dbo].[NOT_FOUND_IN_TABLE/VIEW] ([Type] NVARCHAR(10), [Database] NVARCHAR(128), [Schema (Owner)] NVARCHAR(128), [Table/View] NVARCHAR(128), [Total Rows In Table] BIGINT); ',
    'INSERT INTO [', @db, '].[dbo].[FOUND_IN_TABLE/VIEW] SELECT o.ObjectType, o.DatabaseName, o.OwnerName, o.ObjectName, o.RowsCount, o.RowsFound FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.FoundInd = 1; ',
    'INSERT INTO [', @db, '].[dbo].[NOT_FOUND_IN_TABLE/VIEW] SELECT o.ObjectType, o.DatabaseName, o.OwnerName, o.ObjectName, o.RowsCount FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.FoundInd = 0');
EXEC (@sql);
