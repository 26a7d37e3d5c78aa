-- The table of application users that cLogin reads and writes (SQL Server script).
-- Password holds the text cLogin.EncryptPassword makes; UserPermissions is the third value SavaUser inserts.
CREATE TABLE [Users] (
    [UserId] nvarchar(20) NOT NULL PRIMARY KEY,
    [Password] nvarchar(255) NULL,
    [UserPermissions] nvarchar(255) NULL
)
