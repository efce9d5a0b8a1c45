CREATE TABLE [dbo].[Company_About] (
    [AboutID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NOT NULL,
    [Title_Unused] nvarchar(500) NOT NULL,
    [Sort] int NULL,
    [Show] bit NOT NULL DEFAULT 0,
    [ApplicationIDs] nvarchar(500) NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
)
GO
