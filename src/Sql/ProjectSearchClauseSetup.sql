-- The LIKE pattern of a text search. Stored results are left as they are.
UPDATE SearchProject SET SearchPattern = CONCAT('%', COALESCE(SearchText, ''), '%') WHERE ProjectID = <<PROJECTID>>;
