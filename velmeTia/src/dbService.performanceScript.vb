' Adds a fixed set of single-column nonclustered indexes to tables in the transactionPos,
' customerPos, logPos and employeePos databases, and sets table-level lock escalation on most of
' those tables. The method first builds the whole T-SQL script in a StringBuilder, using GO lines
' as markers between statements. It then turns every GO into a semicolon, splits the text on
' semicolons, and runs each piece through one reused command on one connection, in script order.
' Each statement's error is caught and discarded, so one failed CREATE INDEX does not stop the
' later ones. The connection is closed at the end only if it was closed before the method opened
' it.
Imports System.Data
Imports System.Data.Common
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class dbService


#Region "update reservation service"


    ''' <summary>
    ''' Takes no input and builds the same script on every call. It needs masterConString to be a
    ''' usable connection string before it is called. Because every statement's failure is
    ''' swallowed, calling it again on a database that already has these indexes still walks through
    ''' every statement, and none of those failures reaches the caller.
    ''' </summary>
    Public Function updateDBPerformanceScriptForDB() As Boolean
        ' Holds the entire script. AppendLine adds a line break after each piece, so every GO
        ' marker ends up on its own line, surrounded by line breaks, where the later Replace and
        ' Split can cut the text into separate statements.
        Dim sSqlStatement As New Text.StringBuilder
        ' The leading blank line becomes part of the first statement's text once the script is
        ' split. Leading whitespace has no effect on how SQL Server parses the CREATE INDEX that
        ' follows.
        sSqlStatement.AppendLine(" ")

        ' The table name is bracketed because ORDER is a reserved word in T-SQL, and unbracketed
        ' it would be a syntax error. The database-qualified name lets this statement run no
        ' matter which database the connection opens in. An index on checkInTime lets queries that
        ' filter or sort by that column seek on it instead of scanning the table.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_checkInTime ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	checkInTime")
        ' These options are the same on every index in the script. STATISTICS_NORECOMPUTE = OFF
        ' keeps automatic statistics updates on. IGNORE_DUP_KEY = OFF only matters for unique
        ' indexes, and none of these indexes is unique. Row and page locks stay allowed. ON
        ' [PRIMARY] places the index on the PRIMARY filegroup of the database that owns the table.
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        ' GO is not a T-SQL statement; tools such as sqlcmd treat it as a batch separator, and the
        ' server itself would reject it. Here it serves only as a split marker, which the code
        ' later replaces with ";". A new statement must end with an uppercase GO like this one to
        ' be run on its own.
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_invoiceOrderTime ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	invoiceOrderTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")

        ' Each block that follows creates one index on one column of the same order table. Because
        ' each block becomes its own command later, adding or removing a block does not affect the
        ' others, as long as the GO line that ends it is kept.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_CustomerID ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	CustomerID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_initialOrderBy ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	initialOrderBy")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_SplitOrderID ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	SplitOrderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_assignDeliveryEmpID ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	assignDeliveryEmpID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_StoreID ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	storeID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_originalOrderID ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	originalOrderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        ' Set after the indexes on this table. LOCK_ESCALATION = TABLE lets SQL Server escalate
        ' many row or page locks on this table into one table lock. The same ALTER follows each
        ' table's group of indexes below.
        sSqlStatement.AppendLine(" ALTER TABLE [transactionPos].[dbo].[order] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        ' This GO follows only blank lines, so after the split it yields a segment containing
        ' nothing but spaces and line breaks. That segment is still passed through the execution
        ' loop like any other.
        sSqlStatement.AppendLine(" GO")
        ' Indexes the orderID column of orderCustomerInfo, which lets lookups of the customer rows
        ' for a given orderID seek on that column instead of scanning the table.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderCustomerInfo_orderID ON [transactionPos].[dbo].[orderCustomerInfo]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [transactionPos].[dbo].[orderCustomerInfo] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        ' orderDish gets indexes on orderID and several other columns. Each one is a separate
        ' single-column index, not one composite index, so each helps only queries that filter or
        ' sort on its own column.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_orderID ON [transactionPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_itemID ON [transactionPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	itemID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_addBy ON [transactionPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	addBy")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_deletedBy ON [transactionPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	deletedBy")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_requestItemID ON [transactionPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	requestItemID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_clickTime ON [transactionPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	clickTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [transactionPos].[dbo].[orderDish] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        ' The double space before the table name is ignored by the T-SQL parser. orderSubDish is
        ' indexed on orderDishID, itemID and clickTime in the same way as the tables above.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderSubDish_OrderDishID ON  [transactionPos].[dbo].[orderSubDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderDishID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderSubDish_itemID ON  [transactionPos].[dbo].[orderSubDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	itemID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderSubDish_clickTime ON  [transactionPos].[dbo].[orderSubDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	clickTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [transactionPos].[dbo].[orderSubDish] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        ' Switches to a different database, customerPos. The three-part name still works from the
        ' same connection, which is why the script can cover four databases without reconnecting.
        ' The phoneNo and phoneNoExtension columns each get their own index.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_customerInfo_phoneNo ON [customerPos].[dbo].[customerInfo]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	phoneNo")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_customerInfo_phoneNoExtension ON [customerPos].[dbo].[customerInfo]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	phoneNoExtension")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ALTER TABLE [customerPos].[dbo].[customerInfo] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        ' Repeats the order-table indexes, with the same index names, in the logPos database.
        ' Reusing a name does not clash, because SQL Server only requires an index name to be
        ' unique within its own table.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_checkInTime ON [logPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	checkInTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_invoiceOrderTime ON [logPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	invoiceOrderTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_CustomerID ON [logPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	CustomerID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_initialOrderBy ON [logPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	initialOrderBy")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_SplitOrderID ON [logPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	SplitOrderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_assignDeliveryEmpID ON [logPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	assignDeliveryEmpID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_StoreID ON [logPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	storeID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [logPos].[dbo].[order] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderCustomerInfo_orderID ON [logPos].[dbo].[orderCustomerInfo]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [logPos].[dbo].[orderCustomerInfo] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_orderID ON [logPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_itemID ON [logPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	itemID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_addBy ON [logPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	addBy")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_deletedBy ON [logPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	deletedBy")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_requestItemID ON [logPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	requestItemID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_clickTime ON [logPos].[dbo].[orderDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	clickTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [logPos].[dbo].[orderDish] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderSubDish_OrderDishID ON  [logPos].[dbo].[orderSubDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderDishID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderSubDish_itemID ON  [logPos].[dbo].[orderSubDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	itemID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderSubDish_clickTime ON  [logPos].[dbo].[orderSubDish]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	clickTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [logPos].[dbo].[orderSubDish] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        ' creditCardTran gets indexes on orderID and transactionTime, followed by its own
        ' lock-escalation ALTER.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_creditCardTran_orderID ON [transactionPos].[dbo].[creditCardTran]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_creditCardTran_transactionTime ON [transactionPos].[dbo].[creditCardTran]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	transactionTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ALTER TABLE [transactionPos].[dbo].[creditCardTran] SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        ' Brackets are left out from here on because orderLog, timeCard and their databases are
        ' not reserved words. Only names such as [order] need them.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderLog_orderID ON logPos.dbo.orderLog")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderLog_employeeID ON logPos.dbo.orderLog")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	employeeID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderLog_actionTime ON logPos.dbo.orderLog")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	actionTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ALTER TABLE logPos.dbo.orderLog SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        ' The employeePos database: timeCard gets four separate indexes, on employeeID,
        ' lastActionStatus, signInTime and signOutTime.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_timeCard_EmployeeID ON employeePos.dbo.timeCard")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	employeeID")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_timeCard_LastActionStatus ON employeePos.dbo.timeCard")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	lastActionStatus")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_timeCard_signInTime ON employeePos.dbo.timeCard")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	signInTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_timeCard_signOutTime ON employeePos.dbo.timeCard")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	signOutTime")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ALTER TABLE employeePos.dbo.timeCard SET (LOCK_ESCALATION = TABLE)")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")

        ' Further indexes on the transactionPos order, orderDish and orderSubDish tables, appended
        ' after the per-database blocks. They are split and run the same way as everything above.
        ' No ALTER TABLE follows them here.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_splitStatus ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	splitStatus")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_orderStatus ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	orderStatus")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")

        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_order_tableGroup ON [transactionPos].[dbo].[order]")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	tableGroup")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")

        sSqlStatement.AppendLine(" ")
        ' Mixes a bracketed database and schema with an unbracketed table name. Both forms parse
        ' the same way, because orderDish is not a reserved word.
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderDish_status ON [transactionPos].[dbo].orderDish")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	status")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" ")
        sSqlStatement.AppendLine(" CREATE NONCLUSTERED INDEX IX_orderSubDish_status ON [transactionPos].[dbo].orderSubDish")
        sSqlStatement.AppendLine(" 	(")
        sSqlStatement.AppendLine(" 	status")
        sSqlStatement.AppendLine(" 	) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]")
        sSqlStatement.AppendLine(" GO")
        sSqlStatement.AppendLine(" ")

        ' All statements use database-qualified names, so the database this connection string
        ' opens in does not change which tables are indexed.
        Dim sConstr As String = masterConString
        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = sConstr
        ' A single command object is reused for every statement; only its CommandText changes on
        ' each pass of the loop below.
        Dim dbCommand As DbCommand = dbConnection.CreateCommand

        dbCommand.Connection = dbConnection
        dbCommand.CommandType = CommandType.Text
        ' A CommandTimeout of 0 tells ADO.NET to wait with no time limit. Building an index on a
        ' large table can take longer than the default 30 seconds, and a timeout would abandon
        ' that statement.
        dbCommand.CommandTimeout = 0
        ' StringBuilder.Replace is case-sensitive and replaces every uppercase GO, wherever it
        ' appears. For example, " [PRIMARY]\r\n GO\r\n CREATE" becomes " [PRIMARY]\r\n ;\r\n
        ' CREATE". Any new text with an uppercase GO inside a word or a value would be cut at that
        ' point too.
        dbCommand.CommandText = sSqlStatement.Replace("GO", ";").ToString

        Dim aCommand() As String
        ' Splits on each semicolon, so every GO marker ends one piece. Continuing the example, "
        ' [PRIMARY]\r\n ;\r\n CREATE" gives " [PRIMARY]\r\n " and "\r\n CREATE". Runs of GO
        ' markers with only blank lines between them, and the text after the last GO, produce
        ' pieces that hold only whitespace.
        aCommand = dbCommand.CommandText.Split(";")
        Dim i As Integer
        ' The state is taken before the open below, so the Finally block can tell whether this
        ' method opened the connection. On a newly created connection it is Closed.
        Dim cStatus = dbConnection.State

        ' If opening the connection fails, control goes to the empty outer Catch. No statement
        ' runs, and the failure is not passed on to the caller.
        Try

            ' Opens the connection only when it is closed, so a connection that is already open is
            ' used as it is.
            If dbConnection.State = ConnectionState.Closed Then
                dbConnection.Open()
            End If

            ' Runs every piece in the order it was appended, including the whitespace-only ones.
            ' Each piece is sent as its own command, which matches how the GO markers divided the
            ' script.
            For i = 0 To aCommand.Length - 1
                ' Each statement has its own Try, so an error is discarded and the loop moves on
                ' to the next piece. For example, a CREATE INDEX on a table that already has that
                ' index name fails and is skipped. Nothing records which statements failed.
                Try
                    ' GetValue returns an Object, and it is assigned to the String CommandText
                    ' property. This works here because the value in each element is a string from
                    ' the Split.
                    dbCommand.CommandText = aCommand.GetValue(i)
                    ' Called on every piece just before it runs, with the command whose
                    ' CommandText has just been set.
                    qualifyParameterDBCommand(dbCommand)
                    ' Runs the piece and ignores any row count. DDL statements such as CREATE
                    ' INDEX and ALTER TABLE return no rows.
                    dbCommand.ExecuteNonQuery()
                Catch ex As Exception

                End Try

            Next

        Catch ex As Exception

        Finally
            ' Closes the connection only if it was closed at the start. A connection that was
            ' already open when the method began is left open.
            If cStatus = ConnectionState.Closed Then
                dbConnection.Close()
            End If
        End Try

    End Function

#End Region

End Class
