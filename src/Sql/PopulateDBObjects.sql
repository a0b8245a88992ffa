-- (Re)lists the tables and views of the project's databases, numbered, with the tables' row counts.
DECLARE @sql NVARCHAR(MAX);
DELETE FROM SearchColumn WHERE ProjectID = <<PROJECTID>>;
DELETE FROM SearchObject WHERE ProjectID = <<PROJECTID>>;
SET @sql = (SELECT STRING_AGG(CONCAT('SELECT t.TABLE_CATALOG, t.TABLE_SCHEMA, t.TABLE_NAME, t.TABLE_TYPE FROM [', d.DatabaseName, '].INFORMATION_SCHEMA.TABLES t'), ' UNION ALL ') FROM SearchProjectDatabase d WHERE d.ProjectID = <<PROJECTID>>);
SET @sql = CONCAT('INSERT INTO SearchObject (ProjectID, DBObjectID, ObjectType, DatabaseName, OwnerName, ObjectName) SELECT <<PROJECTID>>, ROW_NUMBER() OVER (ORDER BY x.TABLE_CATALOG, x.TABLE_SCHEMA, x.TABLE_NAME), CASE x.TABLE_TYPE WHEN ''VIEW'' THEN ''View'' ELSE ''Table'' END, x.TABLE_CATALOG, x.TABLE_SCHEMA, x.TABLE_NAME FROM (', @sql, ') x;');
EXEC (@sql);
SET @sql = (SELECT STRING_AGG(CONCAT('UPDATE SearchObject SET RowsCount = (SELECT COUNT(*) FROM [', o.DatabaseName, '].[', o.OwnerName, '].[', o.ObjectName, ']) WHERE ProjectID = <<PROJECTID>> AND DBObjectID = ', o.DBObjectID), '; ') FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>> AND o.ObjectType = 'Table');
EXEC (@sql);
