-- cusWarePos: the tables and columns that dbService reads and writes.

CREATE TABLE [custSendInfo] (
    [ID] nvarchar,
    [CustomerID] nvarchar,
    [toWho] nvarchar,
    [subject] nvarchar,
    [Body] nvarchar,
    [remark] nvarchar,
    [createdDate] datetime,
    [lastUpdateTime] datetime,
    [status] int,
    [type] int,
    [sendByID] nvarchar
);
