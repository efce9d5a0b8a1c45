CREATE TABLE [dbo].[HomeSection] (
    [HomeSectionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Position] nvarchar(100) NULL,
    [Title_AR] nvarchar(500) NOT NULL,
    [Title_EN] nvarchar(500) NULL,
    [Photo] nvarchar(255) NULL,
    [Caption_AR] nvarchar(500) NULL,
    [Caption_EN] nvarchar(500) NULL,
    [Description_AR] ntext NULL,
    [Description_EN] ntext NULL,
    [LinkAR] nvarchar(500) NOT NULL,
    [LinkEN] nvarchar(500) NULL,
    [BootStrapIcon] nvarchar(100) NULL,
    [Sort_AR] int NOT NULL,
    [Sort_EN] int NOT NULL,
    [Show_AR] bit NOT NULL DEFAULT 0,
    [Show_EN] bit NOT NULL DEFAULT 0,
    [Special_AR] bit NOT NULL DEFAULT 0,
    [Special_EN] bit NOT NULL DEFAULT 0,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL
)
GO
