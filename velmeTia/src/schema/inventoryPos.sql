-- inventoryPos: the tables and columns that dbService reads and writes.

CREATE TABLE [inventoryItem] (
    [itemID] nvarchar,
    [barCode] nvarchar,
    [description] nvarchar,
    [inStock] float,
    [reCall] float,
    [cost] float
);

CREATE TABLE [inventoryTran] (
    [itemID] nvarchar,
    [transactionTime] datetime,
    [quantity] float,
    [transactionType] nvarchar,
    [byEmpID] nvarchar,
    [orderID] nvarchar
);

CREATE TABLE [invIngredient] (
    [ID] nvarchar,
    [name1] nvarchar,
    [name2] nvarchar,
    [familyGroup] nvarchar,
    [category] nvarchar,
    [unitCost] float,
    [unitSellPrice] float,
    [quantityPerBox] float,
    [minQty] float,
    [expectReceivedQt] float,
    [unitName] nvarchar,
    [lastUpdateTime] datetime,
    [markUpPercentageInStock] float,
    [boxUnitName] nvarchar,
    [storeID] nvarchar,
    [caseCost] float,
    [maxQty] float,
    [status] int,
    [roundToCaseInt] int,
    [parentIngredientItemID] nvarchar,
    [predictedSalesQty] float,
    [isUsePredicted] bit DEFAULT 0,
    [sychroTime] datetime,
    [inStock] float,
    [currentQtyUse] float,
    [lastRestockingInStock] float,
    [lastRestockingImportQty] float,
    [lastRestockingDate] datetime
);

CREATE TABLE [allIngredientForInv] (
    [ID] nvarchar,
    [itemID] nvarchar,
    [ingredientItemID] nvarchar,
    [type] int,
    [size] int,
    [quantity] float,
    [storeID] nvarchar,
    [lastUpdateTime] datetime
);

CREATE TABLE [ItemStatus] (
    [transactionTime] datetime,
    [sychroTime] datetime,
    [ID] nvarchar,
    [ItemID] nvarchar,
    [ItemName1] nvarchar,
    [ItemName2] nvarchar,
    [instock] float,
    [type] int,
    [operatorID] nvarchar,
    [operatorName] nvarchar,
    [remark] nvarchar,
    [xmlSetting] nvarchar,
    [storeID] nvarchar,
    [lastUpdateTime] datetime
);

CREATE TABLE [tempIngredientReport] (
    [ID] nvarchar,
    [ingredientItemID] nvarchar,
    [saleQt] float,
    [saleTotalCost] float,
    [saleUnitCost] float,
    [saleDay] datetime,
    [timeCreated] datetime,
    [storeID] nvarchar,
    [lastUpdateTime] datetime
);

CREATE TABLE [autoGenerateIngredientReport] (
    [status] int,
    [ID] nvarchar,
    [htmlReport] nvarchar,
    [createdTime] datetime,
    [storeID] nvarchar,
    [lastUpdateTime] datetime,
    [sychroTime] datetime,
    [type] int,
    [sendEmailAddress] nvarchar,
    [emailSubject] nvarchar
);

CREATE TABLE [PO] (
    [ID] nvarchar,
    [customerID] nvarchar,
    [shipTerm] nvarchar,
    [shipMethod] nvarchar,
    [job] nvarchar,
    [paymentTerm] nvarchar,
    [salePerson] nvarchar,
    [description] nvarchar,
    [orderBy] nvarchar,
    [paymentID] nvarchar,
    [poNum] float,
    [deliveryDate] datetime,
    [orderDate] datetime,
    [expectDate] datetime,
    [status] nvarchar,
    [totalCost] float,
    [creditBottle] float,
    [total] float,
    [totalRebate] float,
    [balance] float,
    [creditAmount] float,
    [subtotal] float,
    [invoiceDeposit] float,
    [vendorAccountNo] nvarchar,
    [vendorTel] nvarchar,
    [vendorInvoiceNo] nvarchar,
    [totalQty] float,
    [totalCase] float,
    [discount] float,
    [strDiscount] nvarchar,
    [vendorID] nvarchar,
    [vendorCompanyName] nvarchar,
    [storeID] nvarchar,
    [type] int
);

CREATE TABLE [POItem] (
    [ID] nvarchar,
    [POID] nvarchar,
    [status] nvarchar,
    [productID] nvarchar,
    [description] nvarchar,
    [qty] float,
    [poNum] float,
    [receivedQty] float,
    [invImportQt] float,
    [numOfCase] float,
    [rebate] float,
    [unitPrice] float,
    [unitCost] float,
    [originalUnitPrice] float,
    [creditBottle] float,
    [qtyInCase] float,
    [caseCost] float,
    [barCode] nvarchar,
    [totalCaseCost] float,
    [totalPrice] float,
    [type] int,
    [count] float,
    [differentQt] float,
    [vendorID] nvarchar,
    [vendorItemID] nvarchar,
    [vendorInvoiceNo] nvarchar,
    [purchaseDate] nvarchar,
    [expireDate] datetime,
    [noExpireDate] bit DEFAULT 0,
    [lastOnHandQty] float,
    [orderDate] datetime
);

CREATE TABLE [vendor] (
    [ID] nvarchar,
    [accountNo] nvarchar,
    [companyName] nvarchar,
    [firstName] nvarchar,
    [lastName] nvarchar,
    [address1] nvarchar,
    [address2] nvarchar,
    [city] nvarchar,
    [state] nvarchar,
    [zipCode] nvarchar,
    [workPhone] nvarchar,
    [mobilePhone] nvarchar,
    [faxPhone] nvarchar,
    [email] nvarchar,
    [note] nvarchar,
    [Terms] nvarchar,
    [defShipVia] nvarchar,
    [saleContact] nvarchar,
    [creditContact] nvarchar,
    [creditPhone] nvarchar,
    [webSite] nvarchar,
    [BktPo] nvarchar,
    [active] bit DEFAULT 0,
    [timeCreated] datetime,
    [creditLimit] float,
    [onOrder] float,
    [miniOrder] float,
    [freeFreight] float,
    [fob] float,
    [leafTime] float,
    [reviewPer] float,
    [autoPrintReoderbyDay0] nvarchar,
    [autoPrintReoderbyDay1] nvarchar,
    [autoPrintReoderbyDay2] nvarchar,
    [autoPrintReoderbyDay3] nvarchar,
    [autoPrintReoderbyDay4] nvarchar,
    [autoPrintReoderbyDay5] nvarchar,
    [autoPrintReoderbyDay6] nvarchar
);

CREATE TABLE [orderSubDish] (
    [orderDishID] nvarchar,
    [orderSubDishID] nvarchar
);

CREATE TABLE [orderDish] (
    [orderDishID] nvarchar,
    [orderID] nvarchar
);

CREATE TABLE [orderCustomerInfo] (
    [orderID] nvarchar
);

CREATE TABLE [order] (
    [orderID] nvarchar
);

CREATE TABLE [ingredCategory] (
    [Name1] nvarchar,
    [categoryID] nvarchar,
    [name2] nvarchar,
    [parentID] nvarchar,
    [xmlSetting] nvarchar
);
