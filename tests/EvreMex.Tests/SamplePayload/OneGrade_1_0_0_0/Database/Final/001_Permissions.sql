GRANT SELECT ON vwSystemVersion TO public
GO
