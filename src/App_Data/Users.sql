-- The site's users, their levels (user types) and the levels' permissions on each table
-- (1 add, 2 delete, 4 edit, 8 list). Level -1 is the administrator, who holds every permission.
CREATE TABLE [dbo].[Users] (
    [UserID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserName] nvarchar(50) NOT NULL UNIQUE,
    [Password] nvarchar(50) NOT NULL,
    [FullName] nvarchar(100) NULL,
    [UserTypeID] int NOT NULL,
    [CompanyID] int NULL
)
GO
CREATE TABLE [dbo].[UserTypePermissions] (
    [UserTypeID] int NOT NULL,
    [TableName] nvarchar(100) NOT NULL,
    [Permission] int NOT NULL,
    PRIMARY KEY ([UserTypeID], [TableName])
)
GO
INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName], [UserTypeID], [CompanyID]) VALUES (N'admin', N'admin', N'Administrator', -1, 1)
GO
