-- BelnoRex: the shares that RefreshShareCodes lists, and their companies.
CREATE TABLE company (
    MainID int NOT NULL PRIMARY KEY,
    Fullname nvarchar(200) NULL,
    type char(1) NULL
)
GO
CREATE TABLE shares (
    JSECode nvarchar(20) NOT NULL PRIMARY KEY,
    MainID int NOT NULL,
    ShareType nvarchar(50) NULL,
    ShareTypeCode nvarchar(10) NULL,
    Status char(1) NULL
)
GO
