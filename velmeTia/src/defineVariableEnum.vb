' Declares the enum types of defineVariable, which name the integer codes used for menu items,
' forms, orders, payments, discounts, tables and devices. Every enum defaults to 0, so a new
' variable of an enum with no 0 member, such as CallerID, typeMisc or priceChange, holds a value
' with no name. Several enums reuse names or values from others under different numbering, so
' converting between them through Integer only keeps the meaning where the numbers line up.
Partial Public Class defineVariable
    ''' <summary>
    ''' Same member names as foodType but numbered differently: accessory is 0 here and dish is 0 in
    ''' foodType, so converting itemTarget.accessory by number gives foodType.dish.
    ''' </summary>
    Public Enum itemTarget
        accessory = 0
        request = 1
        cookingStyle = 2
        dish = 3
    End Enum

    ''' <summary>
    ''' Inside defineVariable this nested FontStyle hides System.Drawing.FontStyle; its values match
    ''' that enum, so casting between the two keeps the style. The values are bits that combine with
    ''' Or (Bold Or Italic = 3), but without a Flags attribute, 3.ToString() prints "3".
    ''' </summary>
    Public Enum FontStyle
        Regular = 0
        Bold = 1
        Italic = 2
        Underline = 4
        Strikeout = 8
    End Enum

    ''' <summary>
    ''' Values 0 to 5 carry the same names and numbers as in formID, so those convert by number.
    ''' </summary>
    Public Enum formIsShow
        none = 0
        mainForm = 1
        frmMakeNewOrder = 2
        frmInputDish = 3
        frmCustomerInfo = 4
        frmTableLayout = 5
    End Enum

    Public Enum formID
        none = 0
        mainForm = 1
        frmMakeNewOrder = 2
        frmInputDish = 3
        frmCustomerInfo = 4
        frmTableLayout = 5
        frmTableLayoutBar = 6
        frmAddEditDish = 7
        frmInputDigit = 8
        frmPaymentSearch = 9
        frmInputStringDigit = 10
        FormPosition = 11
    End Enum

    ''' <summary>
    ''' screenCallingNo (0) and tabletCalling (1) have the same numbers as in typeSystemCall.
    ''' </summary>
    Public Enum systemBackgroundAction
        screenCallingNo = 0
        tabletCalling = 1
        selfOrderHelp = 2
        autoPrintMobile = 3
        setAppConnectionSetting = 4
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a new value of 0 is neither member.
    ''' </summary>
    Public Enum priceChange
        changeAfterPrint = 1
        changeBeforePrint = 2
    End Enum

    Public Enum deletedStatus
        deletedAfterSent = 1
    End Enum

    Public Enum OrderAction
        orderTable = 1
    End Enum

    Public Enum actionForOrder
        saveOrder = 1
        cancelOrder = 2
    End Enum
    ''' <summary>
    ''' Cancel is -1, outside the 0 to 5 range of the real split actions.
    ''' </summary>
    Public Enum splitCheck
        splitByEvenly = 0
        splitByAmount = 1
        splitByDish = 2
        splitBySeat = 3
        combineOrder = 4
        transfterDish = 5
        Cancel = -1
    End Enum


    ''' <summary>
    ''' A new value defaults to none (0).
    ''' </summary>
    Public Enum splitStatus
        none = 0
        moneySplit = 1
        combine = 2
        multiPay = 3
        undoSplit = 4
    End Enum

    Public Enum errorType
        none = 0
        sql = 1
        application = 2
        wcf = 3
    End Enum

    Public Enum typeCashDrawerCount
        CashIn = 0
        CashOut = 1
    End Enum

    Public Enum typeExitSystem
        ExitProgram = 0
        Restart = 1
        Shutdown = 2
        restartProgram = 3
    End Enum

    Public Enum dineInTakeAction
        cancel = 0
        takeOrder = 1
        shareTable = 2
        pay = 3
        check = 4
        changeTable = 5
        changeServer = 6
        changeSecondServer = 7
        viewTableOrder = 8
        viewOrderLog = 9
        changeGuestNo = 10
        viewOrderOnly = 11
        addTip = 12
        clearTable = 13
        splitCheck = 14
        voidCheck = 15
    End Enum

    Public Enum tableShape
        rectangle = 0
        roundRectange = 1
        circle = 2
    End Enum

    Public Enum tableLayout
        table = 0
        section = 1
    End Enum

    Public Enum tableType
        normalTable = 0
        seat = 1
        subSection = 2
        layout = 3
    End Enum

    Public Enum systemLogType
        lastBootUp = 1
        lastShutDown = 2
        posStartUp = 3
        posLogOff = 4
    End Enum

    ''' <summary>
    ''' A new value defaults to allDay (0).
    ''' </summary>
    Public Enum timeSession
        allDay = 0
        lunch = 1
        dinner = 2
        supper = 3
        breakfast = 4
    End Enum

    Public Enum typeLog
        orderLog = 0
        systemLog = 1
    End Enum

    ''' <summary>
    ''' all is 3, a single value rather than a combination of flags; itemTarget also uses 3, for
    ''' dish.
    ''' </summary>
    Public Enum subDishType
        accessory = 0
        request = 1
        cookingStyle = 2
        all = 3
    End Enum

    ''' <summary>
    ''' The first three values match typeRequest; only 3 differs.
    ''' </summary>
    Public Enum typeMerge
        normal = 0
        mergeDish = 1
        mergeDishUseSubDishPrice = 2
        mergeSubDishPriceToDishPrice = 3
    End Enum

    Public Enum typeSystemCall
        screenCallingNo = 0
        tabletCalling = 1
    End Enum

    Public Enum typeBrandName
        SelroTixPOS = 0
        TalraZo = 1
        Titanium = 2
    End Enum

    Public Enum Language
        name1 = 0
        name2 = 1
        name1AndName2 = 2
    End Enum

    Public Enum nameAction
        fLName = 0
        firstName = 1
        lastName = 2
        firstAndInitalLastName = 3
    End Enum

    Public Enum sendFromWhom
        kitchen = 0
        print = 1
        pay = 2
    End Enum

    Public Enum typeImageItem
        Dish = 0
        FoodType = 1
        System = 2
    End Enum


    Public Enum itemType
        none = 0
        scaleItem = 1
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so 0 is not a valid type.
    ''' </summary>
    Public Enum typeMisc
        reason = 1
        tax = 2
        printingAndSystemName = 3
        apartment = 4
        payoutCategory = 5
        pickUpOption1 = 6
        deliveryOption1 = 7
        stayOption1 = 8
        cursidePickUpOption = 9
    End Enum

    ''' <summary>
    ''' The values are 1, 2 and 5; a default of 0 and the numbers 3 and 4 match no member.
    ''' </summary>
    Public Enum CallerID
        normal = 1
        privated = 2
        onlyPhoneNumberField = 5
    End Enum

    ''' <summary>
    ''' A new passwordResult holds 0, so it reads as notAllow until a result is set.
    ''' </summary>
    Public Enum passwordResult
        cancel = -1
        notAllow = 0
        allow = 1
    End Enum

    Public Enum cookingStyle
        less = 0
        more = 1
        only = 2
        no = 3
        add = 4
        request = 5
        onSide = 6
        other = 7
        replace = 8
        wellDone = 9
        onTop = 10
    End Enum


    Public Enum foodType
        dish = 0
        accessory = 1
        request = 2
        cookingStyle = 3
    End Enum

    ''' <summary>
    ''' The ten values 0 to 9 match the 10-slot allKeyPadKitchenDisplay arrays.
    ''' </summary>
    Public Enum kitchenDisplayKeyPad
        retrive = 0
        bump = 1
        pageDown = 2
        pageUp = 3
        orderPageDown = 4
        orderPageUp = 5
        nextOrder = 6
        previousOrder = 7
        exitDisplay = 8
        recall = 9
    End Enum
    ''' <summary>
    ''' Several cooking-style names share numbers with size names (Regular = medium = 1, MisCharge =
    ''' combo = 4, Preset = chef = 10), so comparisons cannot tell them apart, a Select Case runs
    ''' the first matching Case, and ToString for a shared number can return either name.
    ''' </summary>
    Public Enum ItemPrice
        small = 0
        medium = 1
        large = 2
        lunch = 3
        combo = 4
        normal = 5
        roll = 6
        handRoll = 7
        sushi = 8
        sashimi = 9
        chef = 10
        customized = 11
        ' Cooking-style prices sit at the index of their cooking-style action.
        Regular = 1
        MisCharge = 4
        AlterNatively = 5
        DoublePortion = 6
        No = 7
        Garnish = 8
        Preset = 10
        ''' <summary>
        ''' -1 lies below every size value, so it cannot be mistaken for small (0).
        ''' </summary>
        notSetSize = -1
    End Enum

    Public Enum typeInputDish
        bellelorposMode = 0
        championMode = 1
        quickServiceMode = 2
    End Enum

    Public Enum typeItemStatus
        outOfStock = 0
        restoreInStock = 1
    End Enum

    Public Enum typeSignature
        ChargeItpro = 0
        PosLink = 1
        onScreenSignSignature = 2
        PosLinkDeviceAndroid = 3
    End Enum

    Public Enum typeClientMenuLayout
        Normal = 0
        FullMenu = 1
        OrderDetailAndMenu = 2
        fourColumn = 3
    End Enum

    Public Enum typeClientTakeOrderMode
        EmenuOnly = 0
        SelfOrder = 1
        SelfOrderAndWaiterOrder = 2
        AllYouCanEat = 3
        Standard = 4
        Web = 5
        BulidNewOrderFromStoreSetting = 6
    End Enum

    Public Enum typeGiftCardMethod
        localGiftCard = 0
        chargeItPro = 1
    End Enum

    ''' <summary>
    ''' Values run from 0 to 5; creditMethod builds on posLink (4).
    ''' </summary>
    Public Enum typeCreditCard
        ChargeItPro = 0
        PcCharge = 1
        software911 = 2
        payLink = 3
        posLink = 4
        globalTransport = 5
    End Enum

    ''' <summary>
    ''' Values run from 0 to 17 with no gaps, and 0 is regularCoupon.
    ''' </summary>
    Public Enum typeCoupon
        regularCoupon = 0
        CouponID = 1
        stampCoupon = 2
        rewardReedemCoupon = 3
        manualCoupon = 4
        other1Coupon = 5
        other2Coupon = 6
        other3Coupon = 7
        other4Coupon = 8
        other5Coupon = 9
        other6Coupon = 10
        other7Coupon = 11
        other8Coupon = 12
        other9Coupon = 13
        other10Coupon = 14
        other11Coupon = 15
        CashDiscountCoupon = 16
        firstOrderCouponForNewUser = 17
    End Enum


    ''' <summary>
    ''' vip and coupon are 16 and 17 here but 3 and 1 in itemDeductType, and cancel (-1) lies
    ''' outside the discount range.
    ''' </summary>
    Public Enum typeDiscount
        regularDisc = 0
        systemDisc = 1
        preferredAccountDisc = 2
        scheduleDisc = 3
        manualDisc = 4
        happyHourDiscount = 5
        SplitDiscFromItemDiscount = 6
        preferredAccountDiscAppe = 7
        employeeDisc = 8
        stampDisc = 9
        other1Disc = 10
        other2Disc = 11
        other3Disc = 12
        other4Disc = 13
        other5Disc = 14
        other6Disc = 15
        vip = 16
        coupon = 17
        cancel = -1
    End Enum

    Public Enum typeWebOrderStatus
        None = 0
        NewOrder = 1
        Received = 2
    End Enum

    Public Enum typeStockOrder
        purchaseStock = 0
        countStock = 1

    End Enum

    Public Enum typeScale
        Avery = 0
        NCI = 1
        dataLogic = 2
        PDII_Type5 = 3
    End Enum

    Public Enum typeMap
        Mappoint = 0
        GoogleMap = 1
        BingMap = 2
    End Enum

    Public Enum typeWebOrderMethod
        disable = 0
        localSql = 1
        remoteSql = 2
    End Enum

    Public Enum typeOfPrinter
        esponCom = 0
        esponLPT = 1
        starPrinter = 2
        BNC = 3
    End Enum

    ''' <summary>
    ''' A new value defaults to normal (0).
    ''' </summary>
    Public Enum typeOfOrder
        normal = 0
        webOrder = 1
        selfOrder = 2
        giftcardSellOrder = 3
        partialPaymentOrder = 4
        bookingOrder = 5
    End Enum

    Public Enum searchTypeForInputString
        rewardID = 1
    End Enum


    ''' <summary>
    ''' Tag names of the sizes switched on in menuSubDish.vSizeShow; the standard size is the normal
    ''' price (5).
    ''' </summary>
    Public Enum subDishSize
        ''' <summary>
        ''' Each SizeN has the same number as the ItemPrice member in that position, for example
        ''' Size6 = roll = 6 and Size10 = chef = 10.
        ''' </summary>
        Size0 = 0
        Size1 = 1
        Size2 = 2
        Size3 = 3
        Size4 = 4
        SizeStandard = 5
        Size6 = 6
        Size7 = 7
        Size8 = 8
        Size9 = 9
        Size10 = 10
    End Enum

    Public Enum enumServerType
        localServer = 0
        restfulServer = 1
    End Enum

    ''' <summary>
    ''' POSLink takes its value, 4, from typeCreditCard.posLink, so it equals that member after
    ''' conversion to Integer; MercuryInternal (6) is one above typeCreditCard's highest value, and
    ''' WithoutCard is -1.
    ''' </summary>
    Public Enum creditMethod
        WithoutCard = -1
        POSLink = typeCreditCard.posLink
        MercuryInternal = 6
    End Enum

    Public Enum cMyItemSortType
        Position = 0
    End Enum

    ''' <summary>
    ''' A new value defaults to no (0).
    ''' </summary>
    Public Enum hostStatus
        no = 0
        yes = 1
    End Enum

    Public Enum giftSellType
        none = 0
    End Enum

    Public Enum giftCardType
        oldVersion = 0
    End Enum

End Class
