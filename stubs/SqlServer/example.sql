-- Example schema script for the SQL Server stand-in (see README.md).
CREATE TYPE dbo.CustomerName FROM nvarchar(40)
GO
CREATE TABLE dbo.Customer (
    CustomerId int NOT NULL PRIMARY KEY,
    Name dbo.CustomerName NOT NULL,
    Kana nvarchar(80) NULL,
    Rank char(1) NULL,
    Credit decimal(12,2) NULL,
    Note nvarchar(MAX) NULL,
    Updated datetime2(3) NOT NULL
)
GO
CREATE TABLE dbo.OrderLine (
    OrderId int NOT NULL,
    LineNo smallint NOT NULL,
    ItemCode varchar(20) NOT NULL,
    Quantity numeric(9) NOT NULL,
    Price money NOT NULL,
    Shipped date NULL,
    CONSTRAINT PK_OrderLine PRIMARY KEY (OrderId, LineNo)
)
GO
