CREATE TABLE [dbo].[UserType] (
    [UserTypeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserTypeName] nvarchar(100) NOT NULL,
    [Sort] int NULL,
    [Show] bit NOT NULL DEFAULT 0
)
GO
