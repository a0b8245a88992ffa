-- The objects that have a column of the searched kind, with the average recorded durations.
SELECT o.DBObjectID, o.ObjectType, o.DatabaseName, o.OwnerName, o.ObjectName, o.RowsCount, o.SearchTextInd, o.SearchNumericRangeInd, o.SearchDateRangeInd,
    (SELECT ROUND(AVG(e.Duration), 0) FROM ExecutionEstimate e WHERE e.DatabaseName = o.DatabaseName AND e.OwnerName = o.OwnerName AND e.ObjectName = o.ObjectName AND e.Stage = 'CHECK_EXIST_DURATION') AS CheckExistDuration,
    (SELECT ROUND(AVG(e.Duration), 0) FROM ExecutionEstimate e WHERE e.DatabaseName = o.DatabaseName AND e.OwnerName = o.OwnerName AND e.ObjectName = o.ObjectName AND e.Stage = 'GET_ROW_COUNTS_DURATION') AS GetRowCountsDuration,
    (SELECT ROUND(AVG(e.Duration), 0) FROM ExecutionEstimate e WHERE e.DatabaseName = o.DatabaseName AND e.OwnerName = o.OwnerName AND e.ObjectName = o.ObjectName AND e.Stage = 'GET_DATA_DURATION') AS GetDataDuration
FROM SearchObject o INNER JOIN SearchProject p ON p.ProjectID = o.ProjectID
WHERE o.ProjectID = <<PROJECTID>> AND (o.SearchTextInd = '1' OR o.SearchNumericRangeInd = '1' OR (o.SearchDateRangeInd = '1' AND p.SearchType = 'Date'))
ORDER BY o.DBObjectID;
