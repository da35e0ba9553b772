' The library keeps the store, the user and the terminal in shared fields, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class takeOrderFunctionTests

    ''' <summary>
    ''' The price list is indexed by size, and the name list gets an empty second name.
    ''' </summary>
    Private Shared Function newDish(initItemID As String, initPrices As Double()) As menuDish
        Dim myDish As New menuDish
        myDish.vItemID = initItemID
        myDish.vDishPrice = New List(Of Double)(initPrices)
        myDish.vDishName = New List(Of String) From {initItemID, ""}
        Return myDish
    End Function

    ''' <summary>
    ''' Every test gets a new shared terminal and store, so schedules and group discounts set by
    ''' earlier tests do not carry over; pick-up tax is 8%.
    ''' </summary>
    Private Shared Function newPickUpOrder() As order
        defineVariable.rstTerminalInfo = New terminalInfo
        defineVariable.restaurant = New storeInfo
        defineVariable.restaurant.vTaxForPickUp = 0.08
        Return takeOrderFunction.buildNewOrder("1", defineVariable.orderTypePickUp)
    End Function

    <Fact>
    Public Sub anOrderWithSizesOptionsAndADiscountIsPriced()
        Dim myOrder As order = newPickUpOrder()
        ' Two large dishes (large = 12.00) with a 1.50 option each, one small dish at 5.00.
        Dim myDish As orderDish = takeOrderFunction.buildNewOrderDish(newDish("A", {8, 10, 12}), 2, defineVariable.ItemPrice.large, defineVariable.ItemPrice.large, "", "", myOrder, "")
        Dim myOption As New menuSubDish
        myOption.vItemID = "extra cheese"
        myOption.vDishName = New List(Of String) From {"extra cheese", ""}
        myDish.vSubDish.Add(takeOrderFunction.buildNewSubDish(myDish, myOption, 2, 1.5, defineVariable.subDishType.accessory, ""))
        myOrder.vDish.Add(myDish)
        myOrder.vDish.Add(takeOrderFunction.buildNewOrderDish(newDish("B", {5}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, ""))
        myOrder.vDiscountRate = 0.1

        myOrder.calculateOrder()

        ' Worked example: 2 × 12.00 + 2 × 1.50 + 5.00 = 32.00; the 10% discount is 3.20; the tax
        ' is 8% of 28.80, which rounds to 2.30; and 28.80 + 2.30 = 31.10.
        Assert.Equal(32.0, myOrder.vSubTotal, 2)
        Assert.Equal(3.2, myOrder.vDiscount, 2)
        Assert.Equal(2.3, myOrder.vTax, 2)
        Assert.Equal(31.1, myOrder.vTotal, 2)
    End Sub

    <Fact>
    Public Sub anItemDiscountLowersTheDishAndTheOrder()
        Dim myOrder As order = newPickUpOrder()
        Dim myDish As orderDish = takeOrderFunction.buildNewOrderDish(newDish("A", {10}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, "")
        ' A 20% item discount takes the dish to 8.00 inside the subtotal, and the tax of 0.64 is
        ' 8% of that 8.00.
        myDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(myDish, "20%"))
        myOrder.vDish.Add(myDish)

        myOrder.calculateOrder()

        Assert.Equal(8.0, myOrder.vSubTotal, 2)
        Assert.Equal(0.64, myOrder.vTax, 2)
    End Sub

    <Fact>
    Public Sub aFixedItemDiscountTakesItsAmountOnceAUnit()
        Dim myOrder As order = newPickUpOrder()
        Dim myDish As orderDish = takeOrderFunction.buildNewOrderDish(newDish("A", {5}), 3, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, "")
        myDish.vSubDish.Add(takeOrderFunction.buildNewDiscountSubDish(myDish, "0.50"))
        myOrder.vDish.Add(myDish)

        myOrder.calculateOrder()
        ' The fixed 0.50 is taken once for each of the three units: −1.50.
        Assert.Equal(-1.5, myDish.vSubDish(0).vPrice, 2)

        ' The cart's quantity change to 4 (PageOrderDetail.changeQtSelectItem): the dish's price and its
        ' sub-dishes scale with it, the discount's amount is kept.
        Dim myOldQuantity As Double = myDish.vQuantity
        ' Each sub-dish keeps its unit price while its quantity grows by the same 4/3 ratio, so
        ' the discount goes from −1.50 to −2.00 and the subtotal is 20.00 − 2.00 = 18.00.
        myDish.vPrice = myDish.vPrice / myOldQuantity * 4
        myDish.vQuantity = 4
        For Each mySubDish As orderSubDish In myDish.vSubDish
            mySubDish.vPrice = mySubDish.vPrice / mySubDish.vQuantity * (mySubDish.vQuantity / myOldQuantity * 4)
            mySubDish.vQuantity = mySubDish.vQuantity / myOldQuantity * 4
        Next
        myOrder.calculateOrder()
        Assert.Equal(-2.0, myDish.vSubDish(0).vPrice, 2)
        Assert.Equal(18.0, myOrder.vSubTotal, 2)
    End Sub

    <Theory>
    <InlineData(0, 12.37, 12.35)>
    <InlineData(0, 12.38, 12.4)>
    <InlineData(1, 12.37, 12.35)>
    Public Sub pennyRoundingTakesTheTotalToANickel(initMethod As Integer, initPrice As Double, initTotal As Double)
        Dim myOrder As order = newPickUpOrder()
        ' With no tax the total is the price, so only the penny rounding moves it: 12.37 becomes
        ' 12.35 and 12.38 becomes 12.40.
        myOrder.vTaxRate = 0
        myOrder.vIsRoundOffAmount = True
        myOrder.setRoundOffPennyMethod(initMethod)
        myOrder.vDish.Add(takeOrderFunction.buildNewOrderDish(newDish("A", {initPrice}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, ""))

        myOrder.calculateOrder()

        Assert.Equal(initTotal, myOrder.vTotal, 2)
    End Sub

    <Fact>
    Public Sub aTipOfAHalfPercentKeepsTheHalf()
        Dim myOrder As order = newPickUpOrder()
        myOrder.vDish.Add(takeOrderFunction.buildNewOrderDish(newDish("A", {20}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, ""))

        ' The tip is 20.00 × 0.175 = 3.50, so it is worked out on the dish amount without the 8%
        ' tax.
        takeOrderFunction.setTipForOrder(myOrder, "17.5%", True)

        Assert.Equal(0.175, myOrder.vTipRate, 3)
        Assert.Equal(3.5, myOrder.vTip, 2)
    End Sub

    <Fact>
    Public Sub aTimedItemBillsEachStartedHourOnce()
        Dim myOrder As order = newPickUpOrder()
        Dim myDish As orderDish = takeOrderFunction.buildNewOrderDish(newDish("Table", {0}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, "")
        myDish.setEnableTimeTrack(True)
        myDish.setTypeRateTimeTrack(1)
        myDish.setHourRateTimeTrack(20)
        ' One hour forty minutes: two started hours.
        myDish.setStartTimeTimeTrack(New Date(2024, 1, 1, 10, 0, 0))
        myDish.setStopTimeTimeTrack(New Date(2024, 1, 1, 11, 40, 0))

        myDish.calculateTimeTrack()

        ' The menu price is 0, so the whole 40.00 comes from two started hours at 20.00 an hour.
        Assert.Equal(40.0, myDish.vPrice, 2)
    End Sub

    <Fact>
    Public Sub clearingAnOrderKeepsADeletedRecordOfEveryDish()
        Dim myOrder As order = newPickUpOrder()
        myOrder.vDish.Add(takeOrderFunction.buildNewOrderDish(newDish("A", {5}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, ""))
        myOrder.vDish.Add(takeOrderFunction.buildNewOrderDish(newDish("B", {6}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, ""))

        ' Each dish removed is kept in vDeletedDish, one record for each dish.
        myOrder.clearAllDishItems("7", "")

        Assert.Empty(myOrder.vDish)
        Assert.Equal(2, myOrder.vDeletedDish.Count)
    End Sub

    ' A schedule (item or group discount) open from 01:00 to 23:00 on the given days, for pick-up orders.
    Private Shared Function newSchedule(initDays As DayOfWeek()) As String
        ' Each day's tag is named from DayOfWeek.ToString, such as "Monday".
        Dim mySchedule As String = "<PickUp>True</PickUp>"
        For Each myDay As DayOfWeek In initDays
            mySchedule &= "<" & myDay.ToString & "><Disable>1</Disable><StartTime>01:00</StartTime><StopTime>23:00</StopTime></" & myDay.ToString & ">"
        Next
        Return mySchedule
    End Function

    <Fact>
    Public Sub aScheduledDiscountFollowsTheCheckInDay()
        Dim myOrder As order = newPickUpOrder()
        Dim myYesterday As Date = Date.Today.AddDays(-1)
        ' Check-in is at noon yesterday and the schedule opens only on yesterday's weekday, so
        ' both checks pass only if the schedule is matched on the check-in day rather than on
        ' today.
        myOrder.vCheckInTime = myYesterday.AddHours(12)
        defineVariable.restaurant.vitemDiscSche = newSchedule({myYesterday.DayOfWeek})
        defineVariable.restaurant.vGroupDisc1 = "<enableGroupDisc>True</enableGroupDisc><discAmtPercentage>10%</discAmtPercentage>" & newSchedule({myYesterday.DayOfWeek})

        Assert.True(takeOrderFunction.vIsScheduleItemDisc(myOrder, False))
        Assert.Equal("10%", takeOrderFunction.getGroupDiscAmountOrPercentage(myOrder, 1, False, False, False))
    End Sub

    <Fact>
    Public Sub aBuyNDiscountIsFormedBesideADishWithoutAGroup()
        ' The same order is rebuilt and priced through both refresh functions, and both must give
        ' the same subtotal.
        For Each myByGroup As Boolean In {False, True}
            Dim myOrder As order = newPickUpOrder()
            myOrder.vCheckInTime = Date.Today.AddHours(12)
            ' The buy-2-get-50%-off rule is open on all seven days, and check-in is at noon,
            ' inside the 01:00–23:00 window.
            defineVariable.restaurant.vGroupDisc1 = "<enableGroupDisc>True</enableGroupDisc><enableBuyNQtyGetOff>True</enableBuyNQtyGetOff><buyNQty>2</buyNQty><getNOffDisc>50%</getNOffDisc>" &
                newSchedule(CType([Enum].GetValues(GetType(DayOfWeek)), DayOfWeek()))
            Dim myNoGroup As orderDish = takeOrderFunction.buildNewOrderDish(newDish("C", {4}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, "")
            ' Clearing the group leaves C at its full 4.00, so 4.00 + 10.00 + 3.00 = 17.00.
            myNoGroup.setGroupDisc("")
            myOrder.vDish.Add(myNoGroup)
            For Each myPrice As Double In {10, 6}
                Dim myMenuDish As menuDish = newDish("G" & myPrice, {myPrice})
                myMenuDish.vGroupDisc = 1
                myOrder.vDish.Add(takeOrderFunction.buildNewOrderDish(myMenuDish, 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, ""))
            Next

            If myByGroup Then
                takeOrderFunction.refreshBuyNGetNOffByGroup(myOrder, False)
            Else
                takeOrderFunction.refreshBuyNGetNOff(myOrder, False)
            End If
            myOrder.calculateOrder()

            ' The cheaper of the two group dishes (6.00) is half off.
            Assert.Equal(17.0, myOrder.vSubTotal, 2)
        Next
    End Sub

    <Fact>
    Public Sub groupingDishesForPrintLeavesTheOrderAlone()
        Dim myOrder As order = newPickUpOrder()
        For i As Integer = 1 To 2
            myOrder.vDish.Add(takeOrderFunction.buildNewOrderDish(newDish("A", {5}), 1, defineVariable.ItemPrice.small, defineVariable.ItemPrice.small, "", "", myOrder, ""))
        Next

        ' Two identical one-unit dishes become one line with quantity 2, while the order's own
        ' dishes keep quantity 1 and price 5.00.
        Dim myGrouped As List(Of orderDish) = takeOrderFunction.groupOrderDishForPrint(myOrder)

        Assert.Equal(2.0, myGrouped.Single().vQuantity)
        Assert.Equal(1.0, myOrder.vDish(0).vQuantity)
        Assert.Equal(5.0, myOrder.vDish(0).vPrice, 2)
    End Sub
End Class
