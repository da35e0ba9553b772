-- customerPos: the tables and columns that dbService reads and writes.

CREATE TABLE [customerInfo] (
    [customerID] nvarchar,
    [firstName] nvarchar,
    [lastName] nvarchar,
    [businessName] nvarchar,
    [streetNumber] nvarchar,
    [streetName] nvarchar,
    [apartmentNo] nvarchar,
    [address] nvarchar,
    [city] nvarchar,
    [state] nvarchar,
    [zip] nvarchar,
    [phoneNo] nvarchar,
    [phoneNoExtension] nvarchar,
    [comment] nvarchar,
    [discountRate] float,
    [email] nvarchar,
    [vipID] nvarchar,
    [companyName] nvarchar,
    [rewardID] nvarchar,
    [strDiscount] nvarchar,
    [deliveryRemark] nvarchar,
    [secondPhoneNo] nvarchar,
    [type] int,
    [birthday] datetime,
    [amountYTD] float,
    [firstComingDate] datetime,
    [lastShowingUpDate] datetime,
    [points] float,
    [numOfComing] float,
    [isBlockList] bit DEFAULT 0
);

CREATE TABLE [streetName] (
    [streetName] nvarchar
);

CREATE TABLE [itemDeduct] (
    [itemID] nvarchar,
    [type] int,
    [ID] nvarchar,
    [amount] float,
    [amountRate] float,
    [expireTime] datetime,
    [invoiceTime] datetime,
    [isPercentage] bit DEFAULT 0,
    [issueTime] datetime,
    [itemDescription] nvarchar,
    [numOfUse] int,
    [totalUse] int,
    [operatorByID] nvarchar,
    [operatorByName] nvarchar,
    [terminalNo] int,
    [storeID] nvarchar,
    [firstName] nvarchar,
    [lastName] nvarchar,
    [businessName] nvarchar,
    [streetNumber] nvarchar,
    [streetName] nvarchar,
    [apartmentNo] nvarchar,
    [address] nvarchar,
    [city] nvarchar,
    [state] nvarchar,
    [zip] nvarchar,
    [email] nvarchar,
    [phoneNo] nvarchar,
    [phoneNoExtension] nvarchar,
    [remark] nvarchar
);

CREATE TABLE [City] (
    [ID] nvarchar,
    [city] nvarchar,
    [state] nvarchar,
    [zip] nvarchar,
    [strMisCharge] nvarchar,
    [strTip] nvarchar,
    [strSurCharge] nvarchar,
    [strDeliveryFee] nvarchar,
    [message] nvarchar,
    [xmlSetting] nvarchar,
    [storeID] nvarchar,
    [miniOrder] float
);

CREATE TABLE [remark] (
    [rA] nvarchar,
    [rB] nvarchar,
    [CustomerID] nvarchar,
    [ID] nvarchar,
    [rC] nvarchar,
    [rd] nvarchar,
    [rE] nvarchar,
    [createdTime] datetime,
    [updateTime] datetime,
    [type] int
);

CREATE TABLE [customerNote] (
    [ID] nvarchar,
    [CustomerID] nvarchar,
    [Note] nvarchar,
    [remark] nvarchar,
    [status] int,
    [type] int,
    [createdDate] datetime,
    [createdByID] nvarchar,
    [createdByName] nvarchar,
    [storeID] nvarchar,
    [lastUpdateTime] datetime,
    [sychroTime] datetime
);
