''' <summary>
''' Holds one vendor's data in private fields, each exposed through a read/write property whose name
''' starts with v, with no validation, conversion or calls between members. Names, addresses, phone
''' numbers, terms and the other text values are Strings, the active flag is a Boolean, the creation
''' time is a Date, the remaining numeric values are Doubles, and one Boolean array holds the
''' reorder flags. Callers fill an instance by setting properties in any order and read the same
''' values back; nothing is computed, and no state is shared across instances.
''' </summary>
Public Class vendor
    ''' <summary>
    ''' All String fields start as an empty string rather than Nothing, so a new vendor returns ""
    ''' from its text properties until a caller sets one. None of the setters checks its value, so a
    ''' caller can still store Nothing, and code that reads these fields then has to handle both
    ''' cases.
    ''' </summary>
    Private ID As String = ""
    Private accountNo As String = ""
    Private companyName As String = ""
    Private firstName As String = ""
    Private lastName As String = ""
    Private address1 As String = ""
    Private address2 As String = ""
    Private city As String = ""
    Private state As String = ""
    Private zipCode As String = ""
    Private workPhone As String = ""
    Private mobilePhone As String = ""
    Private faxPhone As String = ""
    Private email As String = ""
    Private note As String = ""
    Private terms As String = ""
    Private defShipVia As String = ""
    Private saleContact As String = ""
    Private creditContact As String = ""
    Private creditPhone As String = ""
    Private webSite As String = ""
    Private bktPo As String = ""
    ''' <summary>
    ''' Starts False, so a new instance reads as inactive until vActive is set to True.
    ''' </summary>
    Private active As Boolean = False
    ''' <summary>
    ''' Assigning Nothing to a Date gives that type's default, Date.MinValue. An unset creation time
    ''' therefore reads back as that minimum date rather than as an empty value, and code that needs
    ''' to know whether the time was set must compare against Date.MinValue.
    ''' </summary>
    Private timeCreated As Date = Nothing
    ''' <summary>
    ''' These numeric fields all start at 0. An unset value therefore can't be told apart from one
    ''' that was deliberately set to zero.
    ''' </summary>
    Private creditLimit As Double = 0
    Private onOrder As Double = 0
    Private miniOrder As Double = 0
    Private freeFreight As Double = 0
    Private fob As Double = 0
    Private leafTime As Double = 0
    Private reviewPer As Double = 0
    ''' <summary>
    ''' Declared with an upper bound of 6, so the array has seven Boolean elements at indices 0
    ''' through 6, all False when the instance is created.
    ''' </summary>
    Private auotPrintReOrderByDay(6) As Boolean

    ''' <summary>
    ''' The getter returns the field's own array reference, so writing an element of the returned
    ''' array changes this vendor directly. The setter stores the caller's array reference as given,
    ''' with no length check and no copy. After an assignment both sides share one array, and an
    ''' array shorter than seven elements, or Nothing, replaces the original.
    ''' </summary>
    Public Property vAutoPrintReOrderByDay() As Boolean()
        Get
            Return auotPrintReOrderByDay
        End Get
        Set(ByVal Value As Boolean())
            auotPrintReOrderByDay = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through: the getter returns the stored value and the setter overwrites it. The
    ''' properties below follow the same pattern, each for its own field.
    ''' </summary>
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(value As String)
            ID = value
        End Set
    End Property

    Public Property vAccountNo() As String
        Get
            Return accountNo
        End Get
        Set(value As String)
            accountNo = value
        End Set
    End Property

    Public Property vCompanyName() As String
        Get
            Return companyName
        End Get
        Set(value As String)
            companyName = value
        End Set
    End Property

    Public Property vFirstName() As String
        Get
            Return firstName
        End Get
        Set(value As String)
            firstName = value
        End Set
    End Property

    Public Property vLastName() As String
        Get
            Return lastName
        End Get
        Set(value As String)
            lastName = value
        End Set
    End Property

    Public Property vAddress1() As String
        Get
            Return address1
        End Get
        Set(value As String)
            address1 = value
        End Set
    End Property

    Public Property vAddress2() As String
        Get
            Return address2
        End Get
        Set(value As String)
            address2 = value
        End Set
    End Property

    Public Property vCity() As String
        Get
            Return city
        End Get
        Set(value As String)
            city = value
        End Set
    End Property

    Public Property vState() As String
        Get
            Return state
        End Get
        Set(value As String)
            state = value
        End Set
    End Property

    Public Property vZipCode() As String
        Get
            Return zipCode
        End Get
        Set(value As String)
            zipCode = value
        End Set
    End Property

    Public Property vWorkPhone() As String
        Get
            Return workPhone
        End Get
        Set(value As String)
            workPhone = value
        End Set
    End Property

    Public Property vMobilePhone() As String
        Get
            Return mobilePhone
        End Get
        Set(value As String)
            mobilePhone = value
        End Set
    End Property

    Public Property vFaxPhone() As String
        Get
            Return faxPhone
        End Get
        Set(value As String)
            faxPhone = value
        End Set
    End Property

    Public Property vEmail() As String
        Get
            Return email
        End Get
        Set(value As String)
            email = value
        End Set
    End Property

    Public Property vNote() As String
        Get
            Return note
        End Get
        Set(value As String)
            note = value
        End Set
    End Property

    Public Property vTerms() As String
        Get
            Return terms
        End Get
        Set(value As String)
            terms = value
        End Set
    End Property

    Public Property vDefShipVia() As String
        Get
            Return defShipVia
        End Get
        Set(value As String)
            defShipVia = value
        End Set
    End Property

    Public Property vSaleContact() As String
        Get
            Return saleContact
        End Get
        Set(value As String)
            saleContact = value
        End Set
    End Property

    Public Property vCreditContact() As String
        Get
            Return creditContact
        End Get
        Set(value As String)
            creditContact = value
        End Set
    End Property

    Public Property vCreditPhone() As String
        Get
            Return creditPhone
        End Get
        Set(value As String)
            creditPhone = value
        End Set
    End Property

    Public Property vWebSite() As String
        Get
            Return webSite
        End Get
        Set(value As String)
            webSite = value
        End Set
    End Property

    Public Property vBktPo() As String
        Get
            Return bktPo
        End Get
        Set(value As String)
            bktPo = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False until it is set, which comes from the field's initializer.
    ''' </summary>
    Public Property vActive() As Boolean
        Get
            Return active
        End Get
        Set(value As Boolean)
            active = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Date.MinValue until a caller assigns a real time.
    ''' </summary>
    Public Property vTimeCreated() As Date
        Get
            Return timeCreated
        End Get
        Set(value As Date)
            timeCreated = value
        End Set
    End Property

    ''' <summary>
    ''' No range check is made, so negative, fractional or NaN values are stored and returned
    ''' exactly as given. The same holds for the other Double properties that follow.
    ''' </summary>
    Public Property vCreditLimit() As Double
        Get
            Return creditLimit
        End Get
        Set(value As Double)
            creditLimit = value
        End Set
    End Property

    Public Property vOnOrder() As Double
        Get
            Return onOrder
        End Get
        Set(value As Double)
            onOrder = value
        End Set
    End Property

    Public Property vMiniOrder() As Double
        Get
            Return miniOrder
        End Get
        Set(value As Double)
            miniOrder = value
        End Set
    End Property

    Public Property vFreeFreight() As Double
        Get
            Return freeFreight
        End Get
        Set(value As Double)
            freeFreight = value
        End Set
    End Property

    Public Property vFob() As Double
        Get
            Return fob
        End Get
        Set(value As Double)
            fob = value
        End Set
    End Property

    Public Property vLeafTime() As Double
        Get
            Return leafTime
        End Get
        Set(value As Double)
            leafTime = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last property of the class. Like the others, it only returns and stores its
    ''' Double unchanged and has no effect on any other field.
    ''' </summary>
    Public Property vReviewPer() As Double
        Get
            Return reviewPer
        End Get
        Set(value As Double)
            reviewPer = value
        End Set
    End Property

End Class  'end of the vendor class
