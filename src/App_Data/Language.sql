CREATE TABLE [dbo].[Language] (
    [LanguageID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LanguageName] nvarchar(100) NOT NULL,
    [LanguageCode] nvarchar(50) NULL,
    [Description] nvarchar(500) NULL,
    [LanguageIcon] nvarchar(50) NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
)
GO
INSERT INTO [dbo].[Language] ([LanguageName], [LanguageCode], [Description]) VALUES (N'English', N'en', N'English')
GO
INSERT INTO [dbo].[Language] ([LanguageName], [LanguageCode], [Description]) VALUES (N'Arabic', N'ar', N'Arabic')
GO
