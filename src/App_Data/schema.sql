-- The reset scripts that the page lists. Plain T-SQL for SQL Server, which the SQL Server stand-in runs on SQLite as it is.
CREATE TABLE ResetScripts (
    ScriptID INT IDENTITY(1,1) PRIMARY KEY,
    ScriptName NVARCHAR(200) NOT NULL,
    ScriptDescription NVARCHAR(1000) NULL,
    Author NVARCHAR(100) NULL,
    UpdatedBy NVARCHAR(100) NULL,
    LastUpdated DATETIME NULL,
    UsageCount INT NOT NULL DEFAULT 0,
    Inbuilt BIT NOT NULL DEFAULT 0,
    ScriptBody NVARCHAR(4000) NULL,
    DefaultScriptBody NVARCHAR(4000) NULL
);

-- Each user's saved grid layout of a page: page size, paging and sort.
CREATE TABLE GridLayouts (
    UserName NVARCHAR(100) NOT NULL,
    PagePath NVARCHAR(200) NOT NULL,
    PageSize INT NOT NULL,
    AllowPaging BIT NOT NULL,
    SortExpression NVARCHAR(200) NOT NULL,
    PRIMARY KEY (UserName, PagePath)
);
