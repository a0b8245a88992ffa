-- RERUN 1: counts one object's matching rows, stores the count and the duration and returns the
-- count. RERUN 0: returns the stored (DBObjectID, count) of every found object.
DECLARE @sql NVARCHAR(MAX);
DECLARE @start DATETIME;
SET @start = CURRENT_TIMESTAMP;
SET @sql = (SELECT CONCAT('UPDATE SearchObject SET RowsFound = (', o.CountQuery, ') WHERE ProjectID = <<PROJECTID>> AND DBObjectID = <<DBOBJECTID>>') FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.DBObjectID = <<DBOBJECTID>> AND <<RERUN>> = 1);
EXEC (@sql);
UPDATE SearchObject SET GetRowCountsDuration = DATEDIFF(SECOND, @start, CURRENT_TIMESTAMP) WHERE ProjectID = <<PROJECTID>> AND DBObjectID = <<DBOBJECTID>> AND <<RERUN>> = 1;
SELECT o.RowsFound, NULL FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.DBObjectID = <<DBOBJECTID>> AND <<RERUN>> = 1
UNION ALL
SELECT o.DBObjectID, o.RowsFound FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.FoundInd = 1 AND <<RERUN>> = 0;
