''' <summary>
''' Resets the in-memory menu lists and builds the two-language labels used on screen and on printed
''' tickets. getMenu only swaps nine shared lists for empty ones, so whatever fills them has to run
''' after it. loadPrintingAndSystemName works in two phases on shared label objects. First it gives
''' every label a two-slot vName list and writes built-in default text. Then it walks the caller's
''' list and replaces each label whose vID matches a known key with the caller's object. Defaults
''' are written before the override loop, so supplied entries always win and labels without one keep
''' the built-in text. Neither method returns anything; all results land in shared variables.
''' </summary>
Public Class loadRstMenu


    ''' <summary>
    ''' Clears the current menu data by pointing each of the nine menu lists at a new, empty list;
    ''' nothing is loaded here. Code that kept a reference to an old list still sees the old
    ''' contents. Code that reads the shared variables afterwards sees empty lists until something
    ''' refills them.
    ''' </summary>
    Public Sub getMenu()

        ' Resets one menuDish list, three menuSubDish lists (accessories, requests, cooking
        ' styles) and five menuFoodType lists together. This way no list keeps entries from an
        ' earlier load while its partner has already been emptied.
        menu = New List(Of menuDish)
        menuFoodTypeID = New List(Of menuFoodType)
        menuAccessory = New List(Of menuSubDish)
        menuRequest = New List(Of menuSubDish)
        menuCookingStyle = New List(Of menuSubDish)
        menuAllDishFoodTypeID = New List(Of menuFoodType)
        menuAccessoryFoodType = New List(Of menuFoodType)
        menuCookingStyleFoodType = New List(Of menuFoodType)
        menuRequestFoodType = New List(Of menuFoodType)

    End Sub


    ''' <summary>
    ''' Shared, so it runs without a loadRstMenu instance. Each call appends another reason entry
    ''' and rebuilds every label from its defaults before applying overrides. A second call
    ''' therefore adds a duplicate reason, and labels that the second list does not supply go back
    ''' to their defaults. If the list is Nothing, For Each throws a NullReferenceException after
    ''' the defaults have already been written. An empty list leaves every label at its default.
    ''' </summary>
    Public Shared Sub loadPrintingAndSystemName(initListAllSystemAndPrintName As List(Of misc))
        ' Builds the free-text reason entry. Its vName uses the same two-slot layout as the labels
        ' below: in the defaults, slot 0 holds the English text and slot 1 the Chinese text where
        ' one is given.
        Dim m As New misc
        m.vName = New List(Of String)
        ' The two empty strings only create indexes 0 and 1. Assigning vName(0) on an empty List
        ' throws ArgumentOutOfRangeException, because indexer assignment replaces an existing item
        ' and never grows the list.
        m.vName.Add("")
        m.vName.Add("")
        ' This entry never passes through the override loop, so nothing in the caller's list can
        ' change its vID, names or vType.
        m.vID = "*:TypeYourReason"
        With m
            .vName(0) = "Type Your Reason"
            .vName(1) = "输入您的理由"
            .vType = 1
        End With
        ' Appended at the end of listAllReason. There is no check for an existing entry with the
        ' same vID.
        listAllReason.Add(m)

        ' Phase one gives every label a fresh two-item vName list, so the default assignments
        ' further down can index slots 0 and 1. Any earlier vName list on the label is replaced,
        ' so its previous text is gone from this label once this line runs.
        debitNamePayment.vName = New List(Of String)
        debitNamePayment.vName.Add("")
        debitNamePayment.vName.Add("")

        ' Every block here repeats the same allocation for one label. A new label needs a block
        ' here, a default assignment in the second group and a Case in the loop. Without them it
        ' either has no slots to write into or cannot be overridden.
        checkNamePayment.vName = New List(Of String)
        checkNamePayment.vName.Add("")
        checkNamePayment.vName.Add("")

        miscNamePayment.vName = New List(Of String)
        miscNamePayment.vName.Add("")
        miscNamePayment.vName.Add("")

        misc2NamePayment.vName = New List(Of String)
        misc2NamePayment.vName.Add("")
        misc2NamePayment.vName.Add("")

        misc3NamePayment.vName = New List(Of String)
        misc3NamePayment.vName.Add("")
        misc3NamePayment.vName.Add("")

        cookingStyteOtherNameP.vName = New List(Of String)
        cookingStyteOtherNameP.vName.Add("")
        cookingStyteOtherNameP.vName.Add("")

        cookingStyleRequestNameP.vName = New List(Of String)
        cookingStyleRequestNameP.vName.Add("")
        cookingStyleRequestNameP.vName.Add("")

        cookingStyleOnSideNameP.vName = New List(Of String)
        cookingStyleOnSideNameP.vName.Add("")
        cookingStyleOnSideNameP.vName.Add("")

        cookingStyleWellDoneP.vName = New List(Of String)
        cookingStyleWellDoneP.vName.Add("")
        cookingStyleWellDoneP.vName.Add("")

        cookingStyleNoNameP.vName = New List(Of String)
        cookingStyleNoNameP.vName.Add("")
        cookingStyleNoNameP.vName.Add("")

        cookingStyleLessNameP.vName = New List(Of String)
        cookingStyleLessNameP.vName.Add("")
        cookingStyleLessNameP.vName.Add("")

        cookingStyleMoreNameP.vName = New List(Of String)
        cookingStyleMoreNameP.vName.Add("")
        cookingStyleMoreNameP.vName.Add("")

        cookingStyleAddNameP.vName = New List(Of String)
        cookingStyleAddNameP.vName.Add("")
        cookingStyleAddNameP.vName.Add("")

        cookingStyleOnlyNameP.vName = New List(Of String)
        cookingStyleOnlyNameP.vName.Add("")
        cookingStyleOnlyNameP.vName.Add("")

        withNameP.vName = New List(Of String)
        withNameP.vName.Add("")
        withNameP.vName.Add("")

        requestNameP.vName = New List(Of String)
        requestNameP.vName.Add("")
        requestNameP.vName.Add("")

        withNameD.vName = New List(Of String)
        withNameD.vName.Add("")
        withNameD.vName.Add("")

        requestNameD.vName = New List(Of String)
        requestNameD.vName.Add("")
        requestNameD.vName.Add("")

        deliveryNameP.vName = New List(Of String)
        deliveryNameP.vName.Add("")
        deliveryNameP.vName.Add("")

        dineInNameP.vName = New List(Of String)
        dineInNameP.vName.Add("")
        dineInNameP.vName.Add("")

        pickUpNameP.vName = New List(Of String)
        pickUpNameP.vName.Add("")
        pickUpNameP.vName.Add("")

        stayNameP.vName = New List(Of String)
        stayNameP.vName.Add("")
        stayNameP.vName.Add("")

        toGoNameP.vName = New List(Of String)
        toGoNameP.vName.Add("")
        toGoNameP.vName.Add("")

        barNameP.vName = New List(Of String)
        barNameP.vName.Add("")
        barNameP.vName.Add("")

        smallP.vName = New List(Of String)
        smallP.vName.Add("")
        smallP.vName.Add("")

        mediumP.vName = New List(Of String)
        mediumP.vName.Add("")
        mediumP.vName.Add("")

        largeP.vName = New List(Of String)
        largeP.vName.Add("")
        largeP.vName.Add("")

        lunchP.vName = New List(Of String)
        lunchP.vName.Add("")
        lunchP.vName.Add("")

        comboP.vName = New List(Of String)
        comboP.vName.Add("")
        comboP.vName.Add("")

        rollP.vName = New List(Of String)
        rollP.vName.Add("")
        rollP.vName.Add("")

        hRollP.vName = New List(Of String)
        hRollP.vName.Add("")
        hRollP.vName.Add("")

        sushiP.vName = New List(Of String)
        sushiP.vName.Add("")
        sushiP.vName.Add("")

        sashimiP.vName = New List(Of String)
        sashimiP.vName.Add("")
        sashimiP.vName.Add("")

        chefP.vName = New List(Of String)
        chefP.vName.Add("")
        chefP.vName.Add("")

        packingP.vName = New List(Of String)
        packingP.vName.Add("")
        packingP.vName.Add("")

        printNameP.vName = New List(Of String)
        printNameP.vName.Add("")
        printNameP.vName.Add("")

        cookingStyleReplaceNameP.vName = New List(Of String)
        cookingStyleReplaceNameP.vName.Add("")
        cookingStyleReplaceNameP.vName.Add("")

        addRequestD.vName = New List(Of String)
        addRequestD.vName.Add("")
        addRequestD.vName.Add("")

        cookingStyleOtherD.vName = New List(Of String)
        cookingStyleOtherD.vName.Add("")
        cookingStyleOtherD.vName.Add("")

        deleteP.vName = New List(Of String)
        deleteP.vName.Add("")
        deleteP.vName.Add("")

        modifyP.vName = New List(Of String)
        modifyP.vName.Add("")
        modifyP.vName.Add("")

        addP.vName = New List(Of String)
        addP.vName.Add("")
        addP.vName.Add("")

        startP.vName = New List(Of String)
        startP.vName.Add("")
        startP.vName.Add("")

        endP.vName = New List(Of String)
        endP.vName.Add("")
        endP.vName.Add("")

        deliveryFeeP.vName = New List(Of String)
        deliveryFeeP.vName.Add("")
        deliveryFeeP.vName.Add("")

        orderNumberP.vName = New List(Of String)
        orderNumberP.vName.Add("")
        orderNumberP.vName.Add("")

        orderResentP.vName = New List(Of String)
        orderResentP.vName.Add("")
        orderResentP.vName.Add("")

        orderAddOnP.vName = New List(Of String)
        orderAddOnP.vName.Add("")
        orderAddOnP.vName.Add("")

        tipNameP.vName = New List(Of String)
        tipNameP.vName.Add("")
        tipNameP.vName.Add("")

        miscChargeNameP.vName = New List(Of String)
        miscChargeNameP.vName.Add("")
        miscChargeNameP.vName.Add("")

        tipSuggestionNameP.vName = New List(Of String)
        tipSuggestionNameP.vName.Add("")
        tipSuggestionNameP.vName.Add("")

        cookingStyleOnTopNameP.vName = New List(Of String)
        cookingStyleOnTopNameP.vName.Add("")
        cookingStyleOnTopNameP.vName.Add("")

        continueNameP.vName = New List(Of String)
        continueNameP.vName.Add("")
        continueNameP.vName.Add("")

        other1DiscountName.vName = New List(Of String)
        other1DiscountName.vName.Add("")
        other1DiscountName.vName.Add("")

        other2DiscountName.vName = New List(Of String)
        other2DiscountName.vName.Add("")
        other2DiscountName.vName.Add("")

        other3DiscountName.vName = New List(Of String)
        other3DiscountName.vName.Add("")
        other3DiscountName.vName.Add("")

        other4DiscountName.vName = New List(Of String)
        other4DiscountName.vName.Add("")
        other4DiscountName.vName.Add("")

        sellByP.vName = New List(Of String)
        sellByP.vName.Add("")
        sellByP.vName.Add("")

        cupP.vName = New List(Of String)
        cupP.vName.Add("")
        cupP.vName.Add("")

        eatInNameP.vName = New List(Of String)
        eatInNameP.vName.Add("")
        eatInNameP.vName.Add("")

        takeOutNameP.vName = New List(Of String)
        takeOutNameP.vName.Add("")
        takeOutNameP.vName.Add("")

        misc4NamePayment.vName = New List(Of String)
        misc4NamePayment.vName.Add("")
        misc4NamePayment.vName.Add("")

        misc5NamePayment.vName = New List(Of String)
        misc5NamePayment.vName.Add("")
        misc5NamePayment.vName.Add("")

        misc6NamePayment.vName = New List(Of String)
        misc6NamePayment.vName.Add("")
        misc6NamePayment.vName.Add("")

        misc7NamePayment.vName = New List(Of String)
        misc7NamePayment.vName.Add("")
        misc7NamePayment.vName.Add("")

        misc8NamePayment.vName = New List(Of String)
        misc8NamePayment.vName.Add("")
        misc8NamePayment.vName.Add("")

        misc9NamePayment.vName = New List(Of String)
        misc9NamePayment.vName.Add("")
        misc9NamePayment.vName.Add("")

        weChatPayNamePayment.vName = New List(Of String)
        weChatPayNamePayment.vName.Add("")
        weChatPayNamePayment.vName.Add("")

        surchargeName.vName = New List(Of String)
        surchargeName.vName.Add("")
        surchargeName.vName.Add("")

        aliPayNamePayment.vName = New List(Of String)
        aliPayNamePayment.vName.Add("")
        aliPayNamePayment.vName.Add("")

        takeOutNameD.vName = New List(Of String)
        takeOutNameD.vName.Add("")
        takeOutNameD.vName.Add("")

        callingNoName.vName = New List(Of String)
        callingNoName.vName.Add("")
        callingNoName.vName.Add("")

        floatName.vName = New List(Of String)
        floatName.vName.Add("")
        floatName.vName.Add("")

        otherCreditCardPaymentName.vName = New List(Of String)
        otherCreditCardPaymentName.vName.Add("")
        otherCreditCardPaymentName.vName.Add("")
        ' Each assignment from here on depends on the matching allocation above. Moving one ahead
        ' of its block would either index a list that is not there yet or write into a list that
        ' is about to be replaced.
        debitNamePayment.vName(0) = "Debit"
        debitNamePayment.vName(1) = "Debit"
        checkNamePayment.vName(0) = "Check"
        checkNamePayment.vName(1) = "Check"
        miscNamePayment.vName(0) = "Misc"
        miscNamePayment.vName(1) = "Misc"
        misc2NamePayment.vName(0) = "Seamless Web"
        misc2NamePayment.vName(1) = "Seamless Web"
        misc3NamePayment.vName(0) = "E-Menu"
        misc3NamePayment.vName(1) = "E-Menu"
        ' cookingStyteOtherNameP and requestNameP default to empty text in both slots. They only
        ' get real text if the caller supplies entries keyed OtherP or RequestP.
        cookingStyteOtherNameP.vName(0) = ""
        cookingStyteOtherNameP.vName(1) = ""
        cookingStyleRequestNameP.vName(0) = "Request"
        cookingStyleRequestNameP.vName(1) = "要求"
        cookingStyleOnSideNameP.vName(0) = "On Side"
        cookingStyleOnSideNameP.vName(1) = "分开"
        cookingStyleWellDoneP.vName(0) = "Well Done"
        cookingStyleWellDoneP.vName(1) = "要老"
        cookingStyleNoNameP.vName(0) = "No"
        cookingStyleNoNameP.vName(1) = "不要"
        cookingStyleLessNameP.vName(0) = "Less"
        cookingStyleLessNameP.vName(1) = "少"
        cookingStyleMoreNameP.vName(0) = "More"
        cookingStyleMoreNameP.vName(1) = "多"
        cookingStyleAddNameP.vName(0) = "Add"
        cookingStyleAddNameP.vName(1) = "加"
        cookingStyleOnlyNameP.vName(0) = "Only"
        cookingStyleOnlyNameP.vName(1) = "只要"
        ' Two labels cover the same word. withNameP defaults to the short form w., withNameD
        ' defaults to With, and the keys WithP and WithD override them separately.
        withNameP.vName(0) = "w."
        withNameP.vName(1) = "跟"
        requestNameP.vName(0) = ""
        requestNameP.vName(1) = ""
        withNameD.vName(0) = "With"
        withNameD.vName(1) = "跟"
        requestNameD.vName(0) = "Request"
        requestNameD.vName(1) = "要求"
        deliveryNameP.vName(0) = "Delivery"
        deliveryNameP.vName(1) = "外送"
        dineInNameP.vName(0) = "Dine In"
        dineInNameP.vName(1) = "堂吃"
        pickUpNameP.vName(0) = "Pick Up"
        pickUpNameP.vName(1) = "外取"
        stayNameP.vName(0) = "Stay"
        stayNameP.vName(1) = "逗留"
        toGoNameP.vName(0) = "To Go"
        toGoNameP.vName(1) = "外带"
        barNameP.vName(0) = "Bar"
        barNameP.vName(1) = "酒吧"
        ' Size and category tags keep their brackets in both languages; for example, largeP holds
        ' (LG) in slot 0 and (大) in slot 1. An override replaces the whole object, so supplied
        ' text must carry its own brackets if they are wanted.
        smallP.vName(0) = "(S)"
        smallP.vName(1) = "(小)"
        mediumP.vName(0) = "(M)"
        mediumP.vName(1) = "(中)"
        largeP.vName(0) = "(LG)"
        largeP.vName(1) = "(大)"
        lunchP.vName(0) = "(LH)"
        lunchP.vName(1) = "(午)"
        comboP.vName(0) = "(CB)"
        comboP.vName(1) = "(套)"
        rollP.vName(0) = "(R)"
        rollP.vName(1) = "(卷)"
        hRollP.vName(0) = "(HR)"
        hRollP.vName(1) = "(手卷)"
        sushiP.vName(0) = "(SU)"
        sushiP.vName(1) = "(寿司)"
        sashimiP.vName(0) = "(SA)"
        sashimiP.vName(1) = "(刺身)"
        chefP.vName(0) = "(CF)"
        chefP.vName(1) = "(特)"
        packingP.vName(0) = "Packing"
        packingP.vName(1) = "打包"
        printNameP.vName(0) = "Print"
        printNameP.vName(1) = "打印"
        cookingStyleReplaceNameP.vName(0) = "Replace"
        cookingStyleReplaceNameP.vName(1) = "换"
        addRequestD.vName(0) = "Memo"
        addRequestD.vName(1) = "备注"
        cookingStyleOtherD.vName(0) = "Other"
        cookingStyleOtherD.vName(1) = "其他"
        deleteP.vName(0) = "Delete"
        deleteP.vName(1) = "删除"
        modifyP.vName(0) = "Modify"
        modifyP.vName(1) = "修改"
        addP.vName(0) = "Add"
        addP.vName(1) = "添加"
        startP.vName(0) = "Start"
        startP.vName(1) = "开始"
        endP.vName(0) = "End"
        endP.vName(1) = "结束"
        deliveryFeeP.vName(0) = "Delivery Fee"
        deliveryFeeP.vName(1) = "外送费"
        ' The Chinese defaults for orderNumberP and sellByP end with a colon, while the English
        ' ones (Order#, Sell by) do not. An override has to supply each slot's punctuation itself.
        orderNumberP.vName(0) = "Order#"
        orderNumberP.vName(1) = "单号:"
        orderResentP.vName(0) = "Order Re-Sent"
        orderResentP.vName(1) = "重发单"
        orderAddOnP.vName(0) = "Add On"
        orderAddOnP.vName(1) = "加餐"
        tipNameP.vName(0) = "Tip"
        tipNameP.vName(1) = "小费"
        miscChargeNameP.vName(0) = "Service Charge"
        miscChargeNameP.vName(1) = "服务费"
        tipSuggestionNameP.vName(0) = "Tip Suggestions"
        tipSuggestionNameP.vName(1) = "Tip Suggestions"
        cookingStyleOnTopNameP.vName(0) = "On Top"
        cookingStyleOnTopNameP.vName(1) = "在上"
        continueNameP.vName(0) = "Continue"
        continueNameP.vName(1) = "继续"
        ' The four discount names have English text in both slots by default. A Chinese ticket
        ' reads Other1 to Other4 unless the caller supplies entries with vIDs other1DiscountName
        ' through other4DiscountName.
        other1DiscountName.vName(0) = "Other1"
        other1DiscountName.vName(1) = "Other1"
        other2DiscountName.vName(0) = "Other2"
        other2DiscountName.vName(1) = "Other2"
        other3DiscountName.vName(0) = "Other3"
        other3DiscountName.vName(1) = "Other3"
        other4DiscountName.vName(0) = "Other4"
        other4DiscountName.vName(1) = "Other4"
        sellByP.vName(0) = "Sell by"
        sellByP.vName(1) = "售日期:"
        cupP.vName(0) = "Cup"
        cupP.vName(1) = "杯"
        ' eatInNameP and takeOutNameP repeat English in slot 1, while takeOutNameD below has 外卖
        ' there. The P and D variants are separate objects with separate keys, takeOutNameP and
        ' takeOutNameD.
        eatInNameP.vName(0) = "Dine In"
        eatInNameP.vName(1) = "Dine In"
        takeOutNameP.vName(0) = "Take Out"
        takeOutNameP.vName(1) = "Take Out"
        misc4NamePayment.vName(0) = "Misc4 Pay"
        misc4NamePayment.vName(1) = "Misc4 Pay"
        misc5NamePayment.vName(0) = "Misc5 Pay"
        misc5NamePayment.vName(1) = "Misc5 Pay"
        misc6NamePayment.vName(0) = "Misc6 Pay"
        misc6NamePayment.vName(1) = "Misc6 Pay"
        misc7NamePayment.vName(0) = "Misc7 Pay"
        misc7NamePayment.vName(1) = "Misc7 Pay"
        misc8NamePayment.vName(0) = "Misc8 Pay"
        misc8NamePayment.vName(1) = "Misc8 Pay"
        misc9NamePayment.vName(0) = "Misc9 Pay"
        misc9NamePayment.vName(1) = "Misc9 Pay"
        ' WeChat, Ali Pay and the other-credit-card name have distinct Chinese defaults. The
        ' remaining payment names repeat their English text in slot 1.
        weChatPayNamePayment.vName(0) = "We Chat"
        weChatPayNamePayment.vName(1) = "微信支付"
        aliPayNamePayment.vName(0) = "Ali Pay"
        aliPayNamePayment.vName(1) = "支付宝"
        surchargeName.vName(0) = "Surcharge"
        surchargeName.vName(1) = "附加费"
        takeOutNameD.vName(0) = "Take Out"
        takeOutNameD.vName(1) = "外卖"
        callingNoName.vName(0) = "Calling No"
        callingNoName.vName(1) = "呼叫号"
        floatName.vName(0) = "Float"
        floatName.vName(1) = "浮动"
        otherCreditCardPaymentName.vName(0) = "Other Credit Card"
        otherCreditCardPaymentName.vName(1) = "其他信用卡"

        ' Phase two: an item whose vID equals a key below replaces the matching label outright,
        ' vName list included, so no slot-by-slot merge with the defaults takes place. Any other
        ' vID is ignored because there is no Case Else. If two items share a vID the later one
        ' wins, since each match reassigns the label. Example: an item with vID SmallP and vName
        ' ("Sm", "Sm") becomes smallP, so both default texts, (S) and (小), are gone.
        For Each eachlist As misc In initListAllSystemAndPrintName

            ' Keys are compared as whole strings under the project's Option Compare setting. With
            ' the default Binary comparison the match is case-sensitive, so LargeP matches and
            ' largeP does not. The keys are written in mixed case styles (WithD, orderNumberP),
            ' and each must be supplied exactly as written.
            Select Case eachlist.vID
                ' WithD sets withNameD and WithP sets withNameP, so supplying one leaves the other
                ' at its default.
                Case "WithD"
                    withNameD = eachlist
                Case "RequestD"
                    requestNameD = eachlist
                Case "WithP"
                    withNameP = eachlist
                Case "RequestP"
                    requestNameP = eachlist
                ' Some keys differ from the variable they set. RequestCookingP sets
                ' cookingStyleRequestNameP, while RequestP sets requestNameP, so the two request
                ' labels are overridden independently.
                Case "RequestCookingP"
                    cookingStyleRequestNameP = eachlist
                Case "WellDoneP"
                    cookingStyleWellDoneP = eachlist
                Case "NoP"
                    cookingStyleNoNameP = eachlist
                Case "LessP"
                    cookingStyleLessNameP = eachlist
                Case "MoreP"
                    cookingStyleMoreNameP = eachlist

                Case "AddP"
                    cookingStyleAddNameP = eachlist
                Case "OnlyP"
                    cookingStyleOnlyNameP = eachlist

                Case "DeliveryP"
                    deliveryNameP = eachlist
                Case "DineInP"
                    dineInNameP = eachlist
                Case "PickUpP"
                    pickUpNameP = eachlist
                Case "StayP"
                    stayNameP = eachlist
                Case "ToGoP"
                    toGoNameP = eachlist
                Case "BarP"
                    barNameP = eachlist
                Case "SmallP"
                    smallP = eachlist
                Case "MediumP"
                    mediumP = eachlist
                Case "LargeP"
                    largeP = eachlist
                Case "LunchP"
                    lunchP = eachlist
                Case "ComboP"
                    comboP = eachlist
                Case "RollP"
                    rollP = eachlist
                Case "HRollP"
                    hRollP = eachlist
                Case "SushiP"
                    sushiP = eachlist
                Case "SashimiP"
                    sashimiP = eachlist
                Case "ChefP"
                    chefP = eachlist
                ' Only the first three misc payment names use short keys (MiscPay, Misc2Pay,
                ' Misc3Pay). misc4 to misc9 further down use their full variable names as keys.
                Case "MiscPay"
                    miscNamePayment = eachlist
                Case "Misc2Pay"
                    misc2NamePayment = eachlist
                Case "Misc3Pay"
                    misc3NamePayment = eachlist
                Case "OnSideP"
                    cookingStyleOnSideNameP = eachlist
                ' OtherP sets cookingStyteOtherNameP and OtherD sets cookingStyleOtherD. Because
                ' OtherP's target defaults to empty text, this key is the only way this method
                ' gives that label any text.
                Case "OtherP"
                    cookingStyteOtherNameP = eachlist
                Case "PackingP"
                    packingP = eachlist

                Case "PrintNameP"
                    printNameP = eachlist
                Case "ReplaceP"
                    cookingStyleReplaceNameP = eachlist
                Case "AddRequestD"
                    addRequestD = eachlist
                Case "OtherD"
                    cookingStyleOtherD = eachlist
                Case "DeliveryFeeP"
                    deliveryFeeP = eachlist
                ' From here on most keys repeat the variable name exactly, such as orderNumberP or
                ' debitNamePayment. onTopP is an exception and sets cookingStyleOnTopNameP.
                Case "orderNumberP"
                    orderNumberP = eachlist
                Case "orderResentP"
                    orderResentP = eachlist
                Case "orderAddOnP"
                    orderAddOnP = eachlist
                Case "debitNamePayment"
                    debitNamePayment = eachlist
                Case "checkNamePayment"
                    checkNamePayment = eachlist
                Case "tipNameP"
                    tipNameP = eachlist
                Case "miscChargeNameP"
                    miscChargeNameP = eachlist
                Case "tipSuggestionNameP"
                    tipSuggestionNameP = eachlist
                Case "onTopP"
                    cookingStyleOnTopNameP = eachlist
                Case "deleteP"
                    deleteP = eachlist
                Case "modifyP"
                    modifyP = eachlist
                Case "addP"
                    addP = eachlist
                Case "startP"
                    startP = eachlist
                Case "endP"
                    endP = eachlist
                Case "continueNameP"
                    continueNameP = eachlist
                Case "other1DiscountName"
                    other1DiscountName = eachlist
                Case "other2DiscountName"
                    other2DiscountName = eachlist
                Case "other3DiscountName"
                    other3DiscountName = eachlist
                Case "other4DiscountName"
                    other4DiscountName = eachlist
                Case "sellByP"
                    sellByP = eachlist
                Case "cupP"
                    cupP = eachlist
                Case "eatInNameP"
                    eatInNameP = eachlist
                Case "takeOutNameP"
                    takeOutNameP = eachlist
                Case "misc4NamePayment"
                    misc4NamePayment = eachlist
                Case "misc5NamePayment"
                    misc5NamePayment = eachlist
                Case "misc6NamePayment"
                    misc6NamePayment = eachlist
                Case "misc7NamePayment"
                    misc7NamePayment = eachlist
                Case "misc8NamePayment"
                    misc8NamePayment = eachlist
                Case "misc9NamePayment"
                    misc9NamePayment = eachlist
                Case "weChatPayNamePayment"
                    weChatPayNamePayment = eachlist
                Case "aliPayNamePayment"
                    aliPayNamePayment = eachlist
                ' surchargeName, takeOutNameD, callingNoName, floatName and
                ' otherCreditCardPaymentName use keys equal to their names. Each has a Chinese
                ' default in slot 1 that the supplied object replaces along with everything else.
                Case "surchargeName"
                    surchargeName = eachlist
                Case "takeOutNameD"
                    takeOutNameD = eachlist
                Case "callingNoName"
                    callingNoName = eachlist
                Case "floatName"
                    floatName = eachlist
                ' This is the last key. An entry whose vID has no Case falls through without any
                ' effect, even if a matching label is allocated and given a default above.
                Case "otherCreditCardPaymentName"
                    otherCreditCardPaymentName = eachlist

            End Select
        Next


    End Sub

End Class
