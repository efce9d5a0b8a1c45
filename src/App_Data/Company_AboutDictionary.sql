CREATE TABLE [dbo].[Company_AboutDictionary] (
    [AboutDictionaryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AboutID] int NOT NULL,
    [LanguageID] int NOT NULL,
    [Title] nvarchar(500) NOT NULL,
    [Description] ntext NULL
)
GO
