-- Each found object's count query, on the same condition as its existence query.
UPDATE SearchObject SET CountQuery = CONCAT('SELECT COUNT(*) FROM [', DatabaseName, '].[', OwnerName, '].[', ObjectName, '] o, SearchProject p WHERE p.ProjectID = ', ProjectID, ' AND (', SearchCondition, ')')
WHERE ProjectID = <<PROJECTID>> AND FoundInd = 1;
