CREATE TABLE [dbo].[CompanyDictionary] (
    [CompanyDictionaryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NOT NULL,
    [LanguageID] int NOT NULL,
    [Name] nvarchar(100) NOT NULL
)
GO
