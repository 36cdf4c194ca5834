-- Zenvanex: the rows a fresh site needs, as T-SQL for SQL Server.
-- The administrator (admin, password admin888): Password holds it as Passport.Provider stores it,
-- encrypted with the PassportPassKey/PassportPassIV of the site's web.config.

INSERT INTO dbo.DT_Passport_Roles (ID, IsSystem, RoleName)
VALUES ('6A1C3E2B-7D54-4F0A-9B1E-2C3D4E5F6A70', 1, N'管理员');

INSERT INTO dbo.DT_Passport_Users (ID, UserName, Nick, Password, Email, IsApproved)
VALUES ('0F3B2A19-5C6D-4E7F-8A9B-1C2D3E4F5A60', N'admin', N'admin', N'Ioy9L2/AoDA+2BhwTqSjpA==', N'admin@localhost', 1);

INSERT INTO dbo.DT_Passport_UsersInRoles (RoleID, UserID)
VALUES ('6A1C3E2B-7D54-4F0A-9B1E-2C3D4E5F6A70', '0F3B2A19-5C6D-4E7F-8A9B-1C2D3E4F5A60');

INSERT INTO dbo.DT_Media_UserData (UserName) VALUES (N'admin');

-- The player's ads, found by name (Type 0: default ad).
INSERT INTO dbo.DT_Media_Ads (ID, Name, Path, StartDate, EndDate, ShowTime, Type)
VALUES ('1D0E5B7A-3C2F-4A18-9E6D-5B4A3C2D1E01', N'默认广告', N'', '2000-01-01', '2099-12-31', 0, 0);
INSERT INTO dbo.DT_Media_Ads (ID, Name, Path, StartDate, EndDate, ShowTime, Type)
VALUES ('1D0E5B7A-3C2F-4A18-9E6D-5B4A3C2D1E02', N'暂停广告', N'', '2000-01-01', '2099-12-31', 0, 0);
INSERT INTO dbo.DT_Media_Ads (ID, Name, Path, StartDate, EndDate, ShowTime, Type)
VALUES ('1D0E5B7A-3C2F-4A18-9E6D-5B4A3C2D1E03', N'结束广告', N'', '2000-01-01', '2099-12-31', 0, 0);

-- The running file server (Type 3: files), served by stubs/FileServer.
INSERT INTO dbo.DT_Media_Servers (ID, Type, Domain, Path, FMSPath, Running)
VALUES ('2E4F6A8B-1C3D-4E5F-8A7B-9C0D1E2F3A40', 3, N'http://127.0.0.1:8080/FileServer/', N'', N'', 1);

-- Two HD channels: the member's HD album form and HD uploads list these (no page adds one).
INSERT INTO dbo.DT_HDMedia_Channels (ID, Name, ShowHome)
VALUES ('3A5C7E9B-2D4F-4A6B-8C0D-1E2F3A4B5C01', N'高清电影', 1);
INSERT INTO dbo.DT_HDMedia_Channels (ID, Name, ShowHome)
VALUES ('3A5C7E9B-2D4F-4A6B-8C0D-1E2F3A4B5C02', N'高清纪录片', 1);

-- Publishing progress (one row).
INSERT INTO dbo.DT_Progress (IndexPage, CountPage) VALUES (0, 0);
GO
