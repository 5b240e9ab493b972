CREATE VIEW vwSystemVersion AS SELECT CONVERT(varchar(10), Major) + '.' + CONVERT(varchar(10), Minor) + '.' + CONVERT(varchar(10), Build) + '.' + CONVERT(varchar(10), Revision) AS Version FROM SystemVersion
GO
