-- Records the durations of one stage of this project's objects into the history.
INSERT INTO ExecutionEstimate (DatabaseName, OwnerName, ObjectName, Stage, Duration, RecordedDate)
SELECT x.DatabaseName, x.OwnerName, x.ObjectName, <<STAGE>>, x.Duration, CURRENT_TIMESTAMP
FROM (SELECT o.DatabaseName, o.OwnerName, o.ObjectName, CASE <<STAGE>> WHEN 'CHECK_EXIST_DURATION' THEN o.CheckExistDuration WHEN 'GET_ROW_COUNTS_DURATION' THEN o.GetRowCountsDuration ELSE o.GetDataDuration END AS Duration FROM SearchObject o WHERE o.ProjectID = <<PROJECTID>>) x
WHERE x.Duration IS NOT NULL;
