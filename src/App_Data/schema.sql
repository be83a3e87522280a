-- The forum's tables: threads, and the replies of each thread.
CREATE TABLE Tbl_Discussion_Master (
    Thread_Id int IDENTITY(1,1) PRIMARY KEY,
    Posted_Date nvarchar(100),
    Posted_By nvarchar(100),
    Thread_Title nvarchar(200),
    Thread_Description nvarchar(4000),
    Status int,
    UserName nvarchar(100),
    Location nvarchar(100)
);

CREATE TABLE Tbl_Discussion_Detail (
    Reply_Id int IDENTITY(1,1) PRIMARY KEY,
    Thread_Id int NOT NULL
);
