''' <summary>
''' Holds one employee's time-card record as plain fields behind v-prefixed read/write properties.
''' It covers identity (record, employee, shift and store IDs, names) and sign-in and sign-out
''' times. It also holds regular and overtime hourly rates, break start and stop, and a reported
''' tip. Cash and credit-card tips are kept with separate lunch and dinner figures, alongside a
''' comment, an XML note and a group of Temp-suffixed totals and rates. No member computes anything:
''' every getter returns its field and every setter stores the value unchanged, so any time
''' arithmetic, pay or tip sharing is done by the callers that fill and read the object.
''' </summary>
Public Class timeCard
    Private ID As String = ""
    Private employeeID As String = ""
    ''' <summary>
    ''' Unset times start at DateTime.MinValue, so a card that is signed in but not yet out keeps
    ''' MinValue here until a caller assigns the sign-out time.
    ''' </summary>
    Private signInTime As DateTime = DateTime.MinValue
    Private signOutTime As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Regular and overtime rates start at zero; the class does not compute pay, so how they apply
    ''' to hours is left to callers.
    ''' </summary>
    Private hourRate As Double = 0.00
    Private overTimeHourRate As Double = 0.00
    Private shiftID As String = ""
    Private comment As String = ""
    ''' <summary>
    ''' Free-form status text; nothing in this class restricts or interprets its values.
    ''' </summary>
    Private lastActionStatus As String = ""
    Private reportTip As Double = 0.00
    Private creditCardTip As Double = 0.00
    Private cashTip As Double = 0.00
    ''' <summary>
    ''' Has no initializer, but a DateTime field still defaults to DateTime.MinValue, the same
    ''' starting value as the other time fields.
    ''' </summary>
    Private lastUpdateTime As DateTime
    Private storeID As String = ""
    ''' <summary>
    ''' The break flag and the two break times are independent fields; setting isBreakSession
    ''' neither clears nor fills startBreakTime or stopBreakTime, so callers must keep the three
    ''' consistent.
    ''' </summary>
    Private isBreakSession As Boolean = False
    Private startBreakTime As DateTime = DateTime.MinValue
    Private stopBreakTime As DateTime = DateTime.MinValue
    Private isContainBreakHour As Boolean = False
    ''' <summary>
    ''' Held as raw text; nothing here parses or checks it as XML.
    ''' </summary>
    Private xmlNote As String = ""
    ''' <summary>
    ''' The Temp fields have no logic in this class and are not derived from cashTip or
    ''' creditCardTip, so they hold only what a caller last stored; 00 is simply zero.
    ''' </summary>
    Private totalCreditCardTipTemp As Double = 00
    Private totalCashTipTemp As Double = 00
    ''' <summary>
    ''' A count kept as Double, so dividing a tip total by it gives a floating-point result, and
    ''' dividing by its zero default yields Infinity or NaN rather than an error.
    ''' </summary>
    Private totalCountWorkingEmpTemp As Double = 0
    Private totalTipRateTemp As Double = 0.00
    Private tipRateTemp As Double = 0.00
    Private averageTipRateTemp As Double = 0.00
    ''' <summary>
    ''' Lunch and dinner tips are stored apart from cashTip and creditCardTip and are not kept
    ''' summed, so changing one split leaves the overall figures as they were.
    ''' </summary>
    Private lunchCashTip As Double = 0.00
    Private lunchCreditCardTip As Double = 0.00
    Private dinnerCashTip As Double = 0.00
    Private dinnerCreditCardTip As Double = 0.00
    Private firstName As String = ""
    Private lastName As String = ""
    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(ByVal Value As String)
            firstName = Value
        End Set
    End Property
    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(ByVal Value As String)
            lastName = Value
        End Set
    End Property
    Public Property vCashTip() As Double
        Get
            Return cashTip
        End Get
        Set(ByVal Value As Double)
            cashTip = Value
        End Set
    End Property
    Public Property vAverageTipRateTemp() As Double
        Get
            Return averageTipRateTemp
        End Get
        Set(ByVal Value As Double)
            averageTipRateTemp = Value
        End Set
    End Property


    Public Property vLunchCashTip() As Double
        Get
            Return lunchCashTip
        End Get
        Set(ByVal Value As Double)
            lunchCashTip = Value
        End Set
    End Property
    Public Property vLunchCreditCardTip() As Double
        Get
            Return lunchCreditCardTip
        End Get
        Set(ByVal Value As Double)
            lunchCreditCardTip = Value
        End Set
    End Property
    Public Property vDinnerCashTip() As Double
        Get
            Return dinnerCashTip
        End Get
        Set(ByVal Value As Double)
            dinnerCashTip = Value
        End Set
    End Property
    Public Property vDinnerCreditCardTip() As Double
        Get
            Return dinnerCreditCardTip
        End Get
        Set(ByVal Value As Double)
            dinnerCreditCardTip = Value
        End Set
    End Property

    Public Property vTipRateTemp() As Double
        Get
            Return tipRateTemp
        End Get
        Set(ByVal Value As Double)
            tipRateTemp = Value
        End Set
    End Property
    Public Property vTotalCountWorkingEmpTemp() As Double
        Get
            Return totalCountWorkingEmpTemp
        End Get
        Set(ByVal Value As Double)
            totalCountWorkingEmpTemp = Value
        End Set
    End Property
    Public Property vTotalTipRateTemp() As Double
        Get
            Return totalTipRateTemp
        End Get
        Set(ByVal Value As Double)
            totalTipRateTemp = Value
        End Set
    End Property

    Public Property vTotalCreditCardTipTemp() As Double
        Get
            Return totalCreditCardTipTemp
        End Get
        Set(ByVal Value As Double)
            totalCreditCardTipTemp = Value
        End Set
    End Property
    Public Property vTotalCashTipTemp() As Double
        Get
            Return totalCashTipTemp
        End Get
        Set(ByVal Value As Double)
            totalCashTipTemp = Value
        End Set
    End Property
    Public Property vXmlNote() As String
        Get
            Return xmlNote
        End Get
        Set(ByVal Value As String)
            xmlNote = Value
        End Set
    End Property
    Public Property vStartBreakTime() As DateTime
        Get
            Return startBreakTime
        End Get
        Set(ByVal Value As DateTime)
            startBreakTime = Value
        End Set
    End Property
    Public Property vStopBreakTime() As DateTime
        Get
            Return stopBreakTime
        End Get
        Set(ByVal Value As DateTime)
            stopBreakTime = Value
        End Set
    End Property
    Public Property vIsContainBreakHour() As Boolean
        Get
            Return isContainBreakHour
        End Get
        Set(ByVal Value As Boolean)
            isContainBreakHour = Value
        End Set
    End Property
    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal Value As String)
            storeID = Value
        End Set
    End Property


    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal Value As DateTime)
            lastUpdateTime = Value
        End Set
    End Property
    Public Property vCreditCardTip() As Double
        Get
            Return creditCardTip
        End Get
        Set(ByVal Value As Double)
            creditCardTip = Value
        End Set
    End Property

    Public Property vReportTip() As Double
        Get
            Return reportTip
        End Get
        Set(ByVal Value As Double)
            reportTip = Value
        End Set
    End Property
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property

    Public Property vEmployeeID() As String
        Get
            Return employeeID
        End Get
        Set(ByVal Value As String)
            employeeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Sign-in and sign-out are stored as given; nothing checks that sign-out comes after sign-in.
    ''' </summary>
    Public Property vSignInTime() As DateTime
        Get
            Return signInTime
        End Get
        Set(ByVal Value As DateTime)
            signInTime = Value
        End Set
    End Property

    Public Property vSignOutTime() As DateTime
        Get
            Return signOutTime
        End Get
        Set(ByVal Value As DateTime)
            signOutTime = Value
        End Set
    End Property
    Public Property vHourRate() As Double
        Get
            Return hourRate
        End Get
        Set(ByVal Value As Double)
            hourRate = Value
        End Set
    End Property

    Public Property vOverTimeHourRate() As Double
        Get
            Return overTimeHourRate
        End Get
        Set(ByVal Value As Double)
            overTimeHourRate = Value
        End Set
    End Property
    Public Property vShiftID() As String
        Get
            Return shiftID
        End Get
        Set(ByVal Value As String)
            shiftID = Value
        End Set
    End Property
    Public Property vComment() As String
        Get
            Return comment
        End Get
        Set(ByVal Value As String)
            comment = Value
        End Set
    End Property

    Public Property vLastActionStatus() As String
        Get
            Return lastActionStatus
        End Get
        Set(ByVal Value As String)
            lastActionStatus = Value
        End Set
    End Property
End Class
