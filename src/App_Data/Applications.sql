-- The applications of the system, and those each company has (paid, and shown on its "about").
CREATE TABLE [dbo].[Application] (
    [ApplicationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApplicationName] nvarchar(100) NOT NULL
)
GO
CREATE TABLE [dbo].[CompanyApplicationServices] (
    [CompanyApplicationServiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NOT NULL,
    [ApplicationID] int NOT NULL,
    [IsPaid] bit NOT NULL DEFAULT 0,
    [Show_About] bit NOT NULL DEFAULT 0
)
GO
INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES (N'Flights')
GO
INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES (N'Hotels')
GO
INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES (N'Umrah')
GO
INSERT INTO [dbo].[CompanyApplicationServices] ([CompanyID], [ApplicationID], [IsPaid], [Show_About]) VALUES (1, 1, 1, 1)
GO
INSERT INTO [dbo].[CompanyApplicationServices] ([CompanyID], [ApplicationID], [IsPaid], [Show_About]) VALUES (1, 2, 1, 1)
GO
INSERT INTO [dbo].[CompanyApplicationServices] ([CompanyID], [ApplicationID], [IsPaid], [Show_About]) VALUES (1, 3, 0, 1)
GO
