-- Lists each object's text, number and date columns, then which criteria apply to each object:
-- the searched kind of column, and date columns for a date search or a date filter.
DECLARE @sql NVARCHAR(MAX);
DELETE FROM SearchColumn WHERE ProjectID = <<PROJECTID>>;
SET @sql = (SELECT STRING_AGG(CONCAT('SELECT c.TABLE_CATALOG, c.TABLE_SCHEMA, c.TABLE_NAME, c.COLUMN_NAME, c.DATA_TYPE FROM [', d.DatabaseName, '].INFORMATION_SCHEMA.COLUMNS c'), ' UNION ALL ') FROM SearchProjectDatabase d WHERE d.ProjectID = <<PROJECTID>>);
SET @sql = CONCAT('INSERT INTO SearchColumn (ProjectID, DBObjectID, ColumnName, ColumnKind) SELECT o.ProjectID, o.DBObjectID, x.COLUMN_NAME, CASE WHEN x.DATA_TYPE IN (''char'', ''nchar'', ''varchar'', ''nvarchar'', ''text'', ''ntext'') THEN ''Text'' WHEN x.DATA_TYPE IN (''tinyint'', ''smallint'', ''int'', ''bigint'', ''decimal'', ''numeric'', ''float'', ''real'', ''money'', ''smallmoney'') THEN ''Number'' WHEN x.DATA_TYPE IN (''date'', ''datetime'', ''datetime2'', ''smalldatetime'', ''datetimeoffset'') THEN ''Date'' END FROM (', @sql, ') x INNER JOIN SearchObject o ON o.DatabaseName = x.TABLE_CATALOG AND o.OwnerName = x.TABLE_SCHEMA AND o.ObjectName = x.TABLE_NAME WHERE o.ProjectID = <<PROJECTID>>;');
EXEC (@sql);
DELETE FROM SearchColumn WHERE ProjectID = <<PROJECTID>> AND ColumnKind IS NULL;
UPDATE SearchObject SET
    SearchTextInd = CASE WHEN EXISTS (SELECT 1 FROM SearchProject p, SearchColumn c WHERE p.ProjectID = SearchObject.ProjectID AND p.SearchType = 'Text' AND c.ProjectID = SearchObject.ProjectID AND c.DBObjectID = SearchObject.DBObjectID AND c.ColumnKind = 'Text') THEN '1' ELSE '0' END,
    SearchNumericRangeInd = CASE WHEN EXISTS (SELECT 1 FROM SearchProject p, SearchColumn c WHERE p.ProjectID = SearchObject.ProjectID AND p.SearchType = 'Number' AND c.ProjectID = SearchObject.ProjectID AND c.DBObjectID = SearchObject.DBObjectID AND c.ColumnKind = 'Number') THEN '1' ELSE '0' END,
    SearchDateRangeInd = CASE WHEN EXISTS (SELECT 1 FROM SearchProject p, SearchColumn c WHERE p.ProjectID = SearchObject.ProjectID AND (p.SearchType = 'Date' OR p.DateFilter = 1) AND c.ProjectID = SearchObject.ProjectID AND c.DBObjectID = SearchObject.DBObjectID AND c.ColumnKind = 'Date') THEN '1' ELSE '0' END
WHERE ProjectID = <<PROJECTID>>;
