-- webOrderPos: the tables and columns that dbService reads and writes.

CREATE TABLE [clientMessage] (
    [createdTime] datetime,
    [ID] nvarchar PRIMARY KEY,
    [orderID] nvarchar,
    [customerID] nvarchar,
    [loginID] nvarchar,
    [clientIp] nvarchar,
    [requestNTime] int,
    [requestMessage] nvarchar,
    [responseMessage] nvarchar,
    [phoneNo] nvarchar,
    [firstName] nvarchar,
    [lastName] nvarchar,
    [title] nvarchar,
    [orderInvoiceNo] float,
    [webOrderInvoiceNo] float,
    [webOrderStatus] int,
    [clientStatus] int,
    [reviewRate] int,
    [xmlSetting] nvarchar,
    [lastUpdateTime] datetime,
    [storeID] nvarchar
);

CREATE TABLE [orderSubDish] (
    [orderDishID] nvarchar,
    [orderSubDishID] nvarchar
);

CREATE TABLE [orderDish] (
    [orderDishID] nvarchar,
    [orderID] nvarchar
);

CREATE TABLE [order] (
    [orderID] nvarchar,
    [checkInTime] datetime
);

CREATE TABLE [orderCustomerInfo] (
    [orderID] nvarchar,
    [comment] nvarchar
);

CREATE TABLE [customerInfo] (
    [comment] nvarchar,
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
    [email] nvarchar,
    [discountRate] nvarchar,
    [vipID] nvarchar,
    [companyName] nvarchar,
    [rewardID] nvarchar,
    [amountYTD] nvarchar,
    [firstComingDate] datetime,
    [lastShowingUpDate] datetime,
    [points] nvarchar
);

CREATE TABLE [tempWebOrder] (
    [webOrderInvoice] float,
    [typeOrder] int,
    [ID] nvarchar PRIMARY KEY,
    [orderID] nvarchar,
    [total] float,
    [checkInTime] datetime,
    [createdTime] datetime,
    [customerID] nvarchar,
    [xmlOrder] nvarchar,
    [xmlNote] nvarchar
);
