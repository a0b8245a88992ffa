-- RERUN 1: runs one object's existence query, stores the flag and the duration and returns the
-- flag. RERUN 0: returns the stored (DBObjectID, flag) of every searched object.
DECLARE @sql NVARCHAR(MAX);
DECLARE @start DATETIME;
SET @start = CURRENT_TIMESTAMP;
SET @sql = (SELECT CONCAT('UPDATE SearchObject SET FoundInd = (', o.ExistQuery, ') WHERE ProjectID = <<PROJECTID>> AND DBObjectID = <<DBOBJECTID>>') FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.DBObjectID = <<DBOBJECTID>> AND <<RERUN>> = 1);
EXEC (@sql);
UPDATE SearchObject SET CheckExistDuration = DATEDIFF(SECOND, @start, CURRENT_TIMESTAMP) WHERE ProjectID = <<PROJECTID>> AND DBObjectID = <<DBOBJECTID>> AND <<RERUN>> = 1;
SELECT o.FoundInd, NULL FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.DBObjectID = <<DBOBJECTID>> AND <<RERUN>> = 1
UNION ALL
SELECT o.DBObjectID, o.FoundInd FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.ExistQuery IS NOT NULL AND <<RERUN>> = 0;
