-- The lists a company is placed in: its agent, the agent's country, a city of it, its currency.
CREATE TABLE [dbo].[Country] (
    [CountryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(100) NOT NULL,
    [IsActiveWebsite] bit NOT NULL DEFAULT 0
)
GO
CREATE TABLE [dbo].[City] (
    [CityID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CountryID] int NOT NULL,
    [Name_Unused] nvarchar(100) NOT NULL
)
GO
CREATE TABLE [dbo].[Agents] (
    [AgentID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AgentName_Unused] nvarchar(100) NOT NULL,
    [CountryID] int NOT NULL
)
GO
CREATE TABLE [dbo].[Currency] (
    [CurrencyID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(50) NOT NULL
)
GO
INSERT INTO [dbo].[Country] ([Name_Unused], [IsActiveWebsite]) VALUES (N'Egypt', 1)
GO
INSERT INTO [dbo].[Country] ([Name_Unused], [IsActiveWebsite]) VALUES (N'Saudi Arabia', 1)
GO
INSERT INTO [dbo].[City] ([CountryID], [Name_Unused]) VALUES (1, N'Cairo')
GO
INSERT INTO [dbo].[City] ([CountryID], [Name_Unused]) VALUES (1, N'Alexandria')
GO
INSERT INTO [dbo].[City] ([CountryID], [Name_Unused]) VALUES (2, N'Jeddah')
GO
INSERT INTO [dbo].[City] ([CountryID], [Name_Unused]) VALUES (2, N'Mecca')
GO
INSERT INTO [dbo].[Agents] ([AgentName_Unused], [CountryID]) VALUES (N'Nile Agent', 1)
GO
INSERT INTO [dbo].[Agents] ([AgentName_Unused], [CountryID]) VALUES (N'Hejaz Agent', 2)
GO
INSERT INTO [dbo].[Currency] ([Name_Unused]) VALUES (N'EGP')
GO
INSERT INTO [dbo].[Currency] ([Name_Unused]) VALUES (N'SAR')
GO
