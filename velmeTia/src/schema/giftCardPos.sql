-- giftCardPos: the tables and columns that dbService reads and writes.

CREATE TABLE [giftCard] (
    [ID] nvarchar PRIMARY KEY,
    [purchaseAmount] float,
    [balance] float,
    [issueTime] datetime,
    [issueByName] nvarchar,
    [issueByID] nvarchar,
    [expireTime] datetime,
    [storeID] nvarchar,
    [remark] nvarchar,
    [terminal] int,
    [ip] nvarchar,
    [status] nvarchar,
    [lastBalance] float,
    [xmlSetting] nvarchar,
    [type] int
);

CREATE TABLE [giftCardTranPos] (
    [ID] nvarchar PRIMARY KEY,
    [giftCardID] nvarchar,
    [orderID] nvarchar,
    [purchaseAmount] float,
    [invoiceTime] datetime,
    [remark] nvarchar,
    [tranAction] nvarchar,
    [operatorByName] nvarchar,
    [operatorByID] nvarchar,
    [terminal] int,
    [storeID] nvarchar,
    [ip] nvarchar,
    [paymentType] nvarchar,
    [GiftInvoiceNo] float,
    [orderInvoiceNo] float,
    [type] int,
    [lastUpdateTime] datetime,
    [tipAmount] float,
    [discountAmount] float,
    [finalReceivedAmount] float,
    [changeAmount] float,
    [paidAmount] float
);
