CREATE TABLE SystemVersion (Major int NOT NULL, Minor int NOT NULL, Build int NOT NULL, Revision int NOT NULL)
GO
