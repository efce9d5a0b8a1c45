CREATE TABLE [dbo].[FlightCompany] (
    [FlightCompanyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unsed] nvarchar(100) NOT NULL,
    [Show] bit NOT NULL DEFAULT 0,
    [Sort] int NULL
)
GO
