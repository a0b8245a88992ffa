-- Returns one object's rows that match the search and stores how long that took.
DECLARE @sql NVARCHAR(MAX);
DECLARE @start DATETIME;
SET @start = CURRENT_TIMESTAMP;
SET @sql = (SELECT CONCAT('SELECT o.* FROM [', o.DatabaseName, '].[', o.OwnerName, '].[', o.ObjectName, '] o, SearchProject p WHERE p.ProjectID = ', o.ProjectID, ' AND (', o.SearchCondition, ')') FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.DBObjectID = <<DBOBJECTID>>);
EXEC (@sql);
UPDATE SearchObject SET GetDataDuration = DATEDIFF(SECOND, @start, CURRENT_TIMESTAMP) WHERE ProjectID = <<PROJECTID>> AND DBObjectID = <<DBOBJECTID>>;
