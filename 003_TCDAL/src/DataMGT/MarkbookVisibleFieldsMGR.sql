-- The table MarkbookVisibleFieldsMGR reads and writes: saved markbook field views, one JSON value per row.
CREATE TABLE OGP_MarkbookVisibleFieldOption (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Value nvarchar(max) NOT NULL,
    CreatedByUserID int NOT NULL
);
