CREATE TABLE [dbo].[SiteManagement] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TitleAR] nvarchar(500) NULL,
    [TitleEN] nvarchar(500) NULL,
    [DescriptionAR] ntext NULL,
    [DescriptionEN] ntext NULL,
    [Photo] nvarchar(255) NULL,
    [CaptionAR] nvarchar(500) NULL,
    [CaptionEN] nvarchar(500) NULL,
    [URLTitleAR] nvarchar(500) NULL,
    [URLTitleEN] nvarchar(500) NULL,
    [BrowserTitleAR] nvarchar(500) NULL,
    [BrowserTitleEN] nvarchar(500) NULL,
    [MetaKeywordAR] nvarchar(500) NULL,
    [MetaKeywordEN] nvarchar(500) NULL,
    [MetaDescriptionAR] nvarchar(500) NULL,
    [MetaDescriptionEN] nvarchar(500) NULL,
    [SortAR] int NULL,
    [SortEN] int NULL,
    [ViewsAR] int NULL,
    [ViewsEN] int NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
)
GO
INSERT INTO [dbo].[SiteManagement] ([TitleAR], [TitleEN], [Photo], [CaptionAR], [CaptionEN], [URLTitleAR], [URLTitleEN], [BrowserTitleAR], [BrowserTitleEN], [MetaKeywordAR], [MetaKeywordEN], [MetaDescriptionAR], [MetaDescriptionEN], [SortAR], [SortEN], [ViewsAR], [ViewsEN])
VALUES (N'السفر', N'Travel', N'site.jpg', N'رحلات', N'Trips', N'travel', N'travel', N'السفر', N'Travel', N'سفر', N'travel', N'سفر', N'travel', 1, 1, 0, 0)
GO
