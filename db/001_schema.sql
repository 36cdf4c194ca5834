-- Zenvanex: the tables of the site, the member centre, publishing and the conversion service,
-- as T-SQL for SQL Server (the SQL stand-in in stubs/SqlServer builds its SQLite file from it).
-- Every column is NOT NULL with a default; column names match the entity properties exactly.

CREATE TABLE dbo.DT_Comment (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    ArticleID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    ArticleType int NOT NULL DEFAULT (0),
    Context ntext NOT NULL DEFAULT (N''),
    CreationDate datetime NOT NULL DEFAULT (GETDATE()),
    IsApproved bit NOT NULL DEFAULT (0),
    IsHd bit NOT NULL DEFAULT (0),
    Title nvarchar(255) NOT NULL DEFAULT (N''),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    CONSTRAINT PK_DT_Comment PRIMARY KEY CLUSTERED (ID)
);
GO

CREATE TABLE dbo.DT_Media_Convert (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    ConvertIndex int NOT NULL DEFAULT (0),
    CurrentExt nvarchar(50) NOT NULL DEFAULT (N''),
    FileName nvarchar(255) NOT NULL DEFAULT (N''),
    ImageTime int NOT NULL DEFAULT (0),
    IsConverted int NOT NULL DEFAULT (0),
    IsHD bit NOT NULL DEFAULT (0),
    MediaType int NOT NULL DEFAULT (0),
    ServerID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    ServerNum int NOT NULL DEFAULT (0),
    Type int NOT NULL DEFAULT (0),
    UploadDate datetime NOT NULL DEFAULT (GETDATE()),
    CONSTRAINT PK_DT_Media_Convert PRIMARY KEY CLUSTERED (ID)
);
GO

CREATE TABLE dbo.DT_Count (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    CommentCount int NOT NULL DEFAULT (0),
    LoginCount int NOT NULL DEFAULT (0),
    MediaCount int NOT NULL DEFAULT (0),
    PlayCount int NOT NULL DEFAULT (0),
    RegisterCount int NOT NULL DEFAULT (0),
    TodayDate datetime NOT NULL DEFAULT (GETDATE()),
    CONSTRAINT PK_DT_Count PRIMARY KEY CLUSTERED (ID),
    CONSTRAINT UQ_DT_Count_1 UNIQUE (TodayDate)
);
GO

CREATE TABLE dbo.DT_Media_List (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ID2 uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    ChannelID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    AlbumID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    ServerID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    Name nvarchar(255) NOT NULL DEFAULT (N''),
    ImageUrl nvarchar(255) NOT NULL DEFAULT (N''),
    Tag nvarchar(255) NOT NULL DEFAULT (N''),
    Detail ntext NOT NULL DEFAULT (N''),
    FileName nvarchar(255) NOT NULL DEFAULT (N''),
    FileExt nvarchar(50) NOT NULL DEFAULT (N''),
    FileSize datetime NOT NULL DEFAULT ('2000-01-01'),
    TotalView int NOT NULL DEFAULT (0),
    TodayView int NOT NULL DEFAULT (0),
    YestodayView int NOT NULL DEFAULT (0),
    WeekView int NOT NULL DEFAULT (0),
    MonthView int NOT NULL DEFAULT (0),
    LastView datetime NOT NULL DEFAULT (GETDATE()),
    DigCount int NOT NULL DEFAULT (0),
    PaiCount int NOT NULL DEFAULT (0),
    CommentCount int NOT NULL DEFAULT (0),
    PackCount int NOT NULL DEFAULT (0),
    ReferCount int NOT NULL DEFAULT (0),
    IsApproved bit NOT NULL DEFAULT (0),
    IsConverted bit NOT NULL DEFAULT (0),
    UploadDate datetime NOT NULL DEFAULT (GETDATE()),
    MediaType int NOT NULL DEFAULT (0),
    Download bit NOT NULL DEFAULT (0),
    IsBest bit NOT NULL DEFAULT (0),
    Point int NOT NULL DEFAULT (0),
    UserBest bit NOT NULL DEFAULT (0),
    UserTop bit NOT NULL DEFAULT (0),
    PointCount int NOT NULL DEFAULT (0),
    UpdateTime datetime NOT NULL DEFAULT (GETDATE()),
    Converted nvarchar(255) NOT NULL DEFAULT (N''),
    IsHot bit NOT NULL DEFAULT (0),
    ImageBest bit NOT NULL DEFAULT (0),
    Number int NOT NULL DEFAULT (0),
    CONSTRAINT UQ_DT_Media_List_1 UNIQUE (ID2)
);
GO

CREATE TABLE dbo.DT_HDMedia_List (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ID2 uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    ChannelID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    AlbumID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    ServerID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    Name nvarchar(255) NOT NULL DEFAULT (N''),
    ImageUrl nvarchar(255) NOT NULL DEFAULT (N''),
    Tag nvarchar(255) NOT NULL DEFAULT (N''),
    Detail ntext NOT NULL DEFAULT (N''),
    FileName nvarchar(255) NOT NULL DEFAULT (N''),
    FileExt nvarchar(50) NOT NULL DEFAULT (N''),
    FileSize datetime NOT NULL DEFAULT ('2000-01-01'),
    TotalView int NOT NULL DEFAULT (0),
    TodayView int NOT NULL DEFAULT (0),
    YestodayView int NOT NULL DEFAULT (0),
    WeekView int NOT NULL DEFAULT (0),
    MonthView int NOT NULL DEFAULT (0),
    LastView datetime NOT NULL DEFAULT (GETDATE()),
    DigCount int NOT NULL DEFAULT (0),
    PaiCount int NOT NULL DEFAULT (0),
    CommentCount int NOT NULL DEFAULT (0),
    PackCount int NOT NULL DEFAULT (0),
    ReferCount int NOT NULL DEFAULT (0),
    IsApproved bit NOT NULL DEFAULT (0),
    IsConverted bit NOT NULL DEFAULT (0),
    UploadDate datetime NOT NULL DEFAULT (GETDATE()),
    MediaType int NOT NULL DEFAULT (0),
    Download bit NOT NULL DEFAULT (0),
    IsBest bit NOT NULL DEFAULT (0),
    Point int NOT NULL DEFAULT (0),
    UserBest bit NOT NULL DEFAULT (0),
    UserTop bit NOT NULL DEFAULT (0),
    PointCount int NOT NULL DEFAULT (0),
    UpdateTime datetime NOT NULL DEFAULT (GETDATE()),
    Converted nvarchar(255) NOT NULL DEFAULT (N''),
    IsHot bit NOT NULL DEFAULT (0),
    ImageBest bit NOT NULL DEFAULT (0),
    Number int NOT NULL DEFAULT (0),
    CONSTRAINT UQ_DT_HDMedia_List_1 UNIQUE (ID2)
);
GO

CREATE TABLE dbo.DT_Media_Albums (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    ChannelID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    CreateDate datetime NOT NULL DEFAULT (GETDATE()),
    Detail ntext NOT NULL DEFAULT (N''),
    FileCount int NOT NULL DEFAULT (0),
    ImageUrl nvarchar(255) NOT NULL DEFAULT (N''),
    IsApproved bit NOT NULL DEFAULT (0),
    IsBest bit NOT NULL DEFAULT (0),
    LastUpdate datetime NOT NULL DEFAULT (GETDATE()),
    MonthUpdate int NOT NULL DEFAULT (0),
    Name nvarchar(100) NOT NULL DEFAULT (N''),
    NewCount int NOT NULL DEFAULT (0),
    Tag nvarchar(255) NOT NULL DEFAULT (N''),
    TodayUpdate int NOT NULL DEFAULT (0),
    TotalView int NOT NULL DEFAULT (0),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    WeekUpdate int NOT NULL DEFAULT (0),
    YestodayUpdate int NOT NULL DEFAULT (0),
    CONSTRAINT PK_DT_Media_Albums PRIMARY KEY CLUSTERED (ID),
    CONSTRAINT UQ_DT_Media_Albums_1 UNIQUE (ChannelID, Name)
);
GO

CREATE TABLE dbo.DT_HDMedia_Albums (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    ChannelID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    CreateDate datetime NOT NULL DEFAULT (GETDATE()),
    Detail ntext NOT NULL DEFAULT (N''),
    FileCount int NOT NULL DEFAULT (0),
    ImageUrl nvarchar(255) NOT NULL DEFAULT (N''),
    IsApproved bit NOT NULL DEFAULT (0),
    IsBest bit NOT NULL DEFAULT (0),
    LastUpdate datetime NOT NULL DEFAULT (GETDATE()),
    MonthUpdate int NOT NULL DEFAULT (0),
    Name nvarchar(100) NOT NULL DEFAULT (N''),
    NewCount int NOT NULL DEFAULT (0),
    Tag nvarchar(255) NOT NULL DEFAULT (N''),
    TodayUpdate int NOT NULL DEFAULT (0),
    TotalView int NOT NULL DEFAULT (0),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    WeekUpdate int NOT NULL DEFAULT (0),
    YestodayUpdate int NOT NULL DEFAULT (0),
    CONSTRAINT PK_DT_HDMedia_Albums PRIMARY KEY CLUSTERED (ID),
    CONSTRAINT UQ_DT_HDMedia_Albums_1 UNIQUE (ChannelID, Name)
);
GO

CREATE TABLE dbo.DT_Media_Channels (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    AdID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    Detail ntext NOT NULL DEFAULT (N''),
    FileCount int NOT NULL DEFAULT (0),
    ImageUrl nvarchar(255) NOT NULL DEFAULT (N''),
    IsBest bit NOT NULL DEFAULT (0),
    IsHide bit NOT NULL DEFAULT (0),
    LastUpdate datetime NOT NULL DEFAULT (GETDATE()),
    Name nvarchar(100) NOT NULL DEFAULT (N''),
    NewCount int NOT NULL DEFAULT (0),
    Number int NOT NULL DEFAULT (0),
    ParentID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    ShowHome bit NOT NULL DEFAULT (0),
    Tag nvarchar(255) NOT NULL DEFAULT (N''),
    CONSTRAINT PK_DT_Media_Channels PRIMARY KEY CLUSTERED (ID),
    CONSTRAINT UQ_DT_Media_Channels_1 UNIQUE (Name)
);
GO

CREATE TABLE dbo.DT_HDMedia_Channels (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    AdID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    Detail ntext NOT NULL DEFAULT (N''),
    FileCount int NOT NULL DEFAULT (0),
    ImageUrl nvarchar(255) NOT NULL DEFAULT (N''),
    IsBest bit NOT NULL DEFAULT (0),
    IsHide bit NOT NULL DEFAULT (0),
    LastUpdate datetime NOT NULL DEFAULT (GETDATE()),
    Name nvarchar(100) NOT NULL DEFAULT (N''),
    NewCount int NOT NULL DEFAULT (0),
    Number int NOT NULL DEFAULT (0),
    ParentID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    ShowHome bit NOT NULL DEFAULT (0),
    Tag nvarchar(255) NOT NULL DEFAULT (N''),
    CONSTRAINT PK_DT_HDMedia_Channels PRIMARY KEY CLUSTERED (ID),
    CONSTRAINT UQ_DT_HDMedia_Channels_1 UNIQUE (Name)
);
GO

CREATE TABLE dbo.DT_Logs (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    Message ntext NOT NULL DEFAULT (N''),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    CreationDate datetime NOT NULL DEFAULT (GETDATE()),
    Guid uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    CONSTRAINT PK_DT_Logs PRIMARY KEY CLUSTERED (ID)
);
GO

CREATE TABLE dbo.DT_Media_Ads (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    Name nvarchar(100) NOT NULL DEFAULT (N''),
    Path nvarchar(500) NOT NULL DEFAULT (N''),
    StartDate datetime NOT NULL DEFAULT (GETDATE()),
    EndDate datetime NOT NULL DEFAULT (GETDATE()),
    ShowTime int NOT NULL DEFAULT (0),
    Type int NOT NULL DEFAULT (0),
    CONSTRAINT PK_DT_Media_Ads PRIMARY KEY CLUSTERED (ID)
);
GO

CREATE TABLE dbo.DT_Messages (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    Context ntext NOT NULL DEFAULT (N''),
    CreationDate datetime NOT NULL DEFAULT (GETDATE()),
    IsReaded bit NOT NULL DEFAULT (0),
    ParentID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    ReceiveUserName nvarchar(50) NOT NULL DEFAULT (N''),
    SendUserName nvarchar(50) NOT NULL DEFAULT (N''),
    State int NOT NULL DEFAULT (0),
    Title nvarchar(255) NOT NULL DEFAULT (N''),
    CONSTRAINT PK_DT_Messages PRIMARY KEY CLUSTERED (ID)
);
GO

CREATE TABLE dbo.DT_Pack (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    CreationDate datetime NOT NULL DEFAULT (GETDATE()),
    Tag nvarchar(255) NOT NULL DEFAULT (N''),
    Title nvarchar(255) NOT NULL DEFAULT (N''),
    Url nvarchar(500) NOT NULL DEFAULT (N''),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    IsHD bit NOT NULL DEFAULT (0),
    MediaID int NOT NULL DEFAULT (0),
    CONSTRAINT PK_DT_Pack PRIMARY KEY CLUSTERED (ID)
);
GO

CREATE TABLE dbo.DT_PageOutput (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Numbers int NOT NULL DEFAULT (0),
    Page int NOT NULL DEFAULT (0),
    PageName nvarchar(255) NOT NULL DEFAULT (N'')
);
GO

CREATE TABLE dbo.DT_Progress (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IndexPage int NOT NULL DEFAULT (0),
    CountPage int NOT NULL DEFAULT (0)
);
GO

CREATE TABLE dbo.DT_Passport_Roles (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    IsSystem bit NOT NULL DEFAULT (0),
    RoleName nvarchar(50) NOT NULL DEFAULT (N''),
    CONSTRAINT PK_DT_Passport_Roles PRIMARY KEY CLUSTERED (ID),
    CONSTRAINT UQ_DT_Passport_Roles_1 UNIQUE (RoleName)
);
GO

CREATE TABLE dbo.DT_Passport_UsersInRoles (
    RoleID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    UserID uniqueidentifier NOT NULL DEFAULT ('00000000-0000-0000-0000-000000000000'),
    CONSTRAINT PK_DT_Passport_UsersInRoles PRIMARY KEY CLUSTERED (RoleID, UserID)
);
GO

CREATE TABLE dbo.DT_Script (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CreationDate datetime NOT NULL DEFAULT (GETDATE()),
    TempName nvarchar(100) NOT NULL DEFAULT (N''),
    Type int NOT NULL DEFAULT (0),
    Val ntext NOT NULL DEFAULT (N''),
    Num int NOT NULL DEFAULT (0)
);
GO

CREATE TABLE dbo.DT_Media_Servers (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    Type tinyint NOT NULL DEFAULT (0),
    Domain nvarchar(255) NOT NULL DEFAULT (N''),
    Path nvarchar(255) NOT NULL DEFAULT (N''),
    FMSPath nvarchar(255) NOT NULL DEFAULT (N''),
    Running bit NOT NULL DEFAULT (0),
    LastActiveTime datetime NOT NULL DEFAULT (GETDATE()),
    CONSTRAINT PK_DT_Media_Servers PRIMARY KEY CLUSTERED (ID)
);
GO

CREATE TABLE dbo.DT_Tag (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CreateTime datetime NOT NULL DEFAULT (GETDATE()),
    UpdateTime datetime NOT NULL DEFAULT (GETDATE()),
    IsSys bit NOT NULL DEFAULT (0),
    Name nvarchar(100) NOT NULL DEFAULT (N''),
    TempID int NOT NULL DEFAULT (0),
    TSql ntext NOT NULL DEFAULT (N''),
    Type int NOT NULL DEFAULT (0)
);
GO

CREATE TABLE dbo.DT_Template (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CreateTime datetime NOT NULL DEFAULT (GETDATE()),
    UpdateTime datetime NOT NULL DEFAULT (GETDATE()),
    FileSize int NOT NULL DEFAULT (0),
    Name nvarchar(100) NOT NULL DEFAULT (N''),
    FileUrl nvarchar(255) NOT NULL DEFAULT (N''),
    Description nvarchar(500) NOT NULL DEFAULT (N''),
    FileName nvarchar(255) NOT NULL DEFAULT (N''),
    FilePath nvarchar(255) NOT NULL DEFAULT (N''),
    Type bit NOT NULL DEFAULT (0),
    CONSTRAINT UQ_DT_Template_1 UNIQUE (Name)
);
GO

CREATE TABLE dbo.DT_Passport_Users (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    Nick nvarchar(50) NOT NULL DEFAULT (N''),
    Password nvarchar(255) NOT NULL DEFAULT (N''),
    Email nvarchar(255) NOT NULL DEFAULT (N''),
    PasswordQuestion nvarchar(255) NOT NULL DEFAULT (N''),
    PasswordAnswer nvarchar(255) NOT NULL DEFAULT (N''),
    CreationDate datetime NOT NULL DEFAULT (GETDATE()),
    IsApproved bit NOT NULL DEFAULT (0),
    IsLockedOut bit NOT NULL DEFAULT (0),
    LastLockoutDate datetime NOT NULL DEFAULT ('1900-01-01'),
    LastLoginDate datetime NOT NULL DEFAULT (GETDATE()),
    LastPasswordChangedDate datetime NOT NULL DEFAULT (GETDATE()),
    FailedPasswordAttemptCount int NOT NULL DEFAULT (0),
    FailedPasswordAttemptWindowStart datetime NOT NULL DEFAULT ('1900-01-01'),
    TotalView int NOT NULL DEFAULT (0),
    ImageUrl nvarchar(255) NOT NULL DEFAULT (N''),
    Point int NOT NULL DEFAULT (0),
    IsVipMember bit NOT NULL DEFAULT (0),
    IsVipUser bit NOT NULL DEFAULT (0),
    City nvarchar(50) NOT NULL DEFAULT (N''),
    Province nvarchar(50) NOT NULL DEFAULT (N''),
    RealName nvarchar(50) NOT NULL DEFAULT (N''),
    Gender int NOT NULL DEFAULT (0),
    IMType int NOT NULL DEFAULT (0),
    IM nvarchar(100) NOT NULL DEFAULT (N''),
    TEL nvarchar(50) NOT NULL DEFAULT (N''),
    Birthday datetime NOT NULL DEFAULT ('1900-01-01'),
    CONSTRAINT PK_DT_Passport_Users PRIMARY KEY CLUSTERED (ID),
    CONSTRAINT UQ_DT_Passport_Users_1 UNIQUE (UserName)
);
GO

CREATE TABLE dbo.DT_Media_UserData (
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    AlbumCount int NOT NULL DEFAULT (0),
    CommentCount int NOT NULL DEFAULT (0),
    MediaCount int NOT NULL DEFAULT (0),
    Company nvarchar(255) NOT NULL DEFAULT (N''),
    Url nvarchar(255) NOT NULL DEFAULT (N''),
    CONSTRAINT PK_DT_Media_UserData PRIMARY KEY CLUSTERED (UserName)
);
GO

CREATE TABLE dbo.DT_Friends (
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    FriendName nvarchar(50) NOT NULL DEFAULT (N''),
    CONSTRAINT UQ_DT_Friends_1 UNIQUE (UserName, FriendName)
);
GO

CREATE TABLE dbo.DT_Passport_VisitList (
    HostName nvarchar(50) NOT NULL DEFAULT (N''),
    VisitorName nvarchar(50) NOT NULL DEFAULT (N''),
    VisitTime datetime NOT NULL DEFAULT (GETDATE()),
    CONSTRAINT PK_DT_Passport_VisitList PRIMARY KEY CLUSTERED (HostName, VisitorName)
);
GO

CREATE TABLE dbo.DT_VisteIPList (
    ID uniqueidentifier NOT NULL DEFAULT (NEWID()),
    CreationDate datetime NOT NULL DEFAULT (GETDATE()),
    IPAddress nvarchar(50) NOT NULL DEFAULT (N''),
    UserName nvarchar(50) NOT NULL DEFAULT (N''),
    IsPlayer bit NOT NULL DEFAULT (0),
    IsPoint bit NOT NULL DEFAULT (0),
    IsTreadOrPeak bit NOT NULL DEFAULT (0),
    IsHD bit NOT NULL DEFAULT (0),
    MediaID int NOT NULL DEFAULT (0),
    CONSTRAINT PK_DT_VisteIPList PRIMARY KEY CLUSTERED (ID)
);
GO
