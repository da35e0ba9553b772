''' <summary>
''' Holds one menu food-type record: plain fields exposed through read/write properties, plus an XML
''' string (vXmlFoodType) from which several getters pull single tags through
''' posCommonApi.getSingleTagXml, each falling back to an empty string or False when that call
''' throws. A second XML string (vTimeSectionXml) is parsed on each isShowFoodType call into
''' day-and-time sections that decide whether the food type is shown at a given moment.
''' setIsHideFoodType and getIsHideFoodType work on the same "isHideFoodType" tag of the food-type
''' XML.
''' </summary>
Public Class menuFoodType

    Private foodTypeID As String
    Private image As String
    Private foodType As String
    Private foodTypeGroup As String
    Private position As Integer
    Private familyGroup As String
    Private color As String
    ''' <summary>
    ''' Names of the food type as a list of strings; the constructor resets it to a fresh empty
    ''' list.
    ''' </summary>
    Private foodTypeName As New List(Of String)
    Private type As Integer
    Private linkFoodTypeID As String
    Private printOnTopIndex As Double

    Private isLiquor As Boolean

    Private storeID As String = ""
    ''' <summary>
    ''' Nothing for a DateTime gives DateTime.MinValue, not a null reference.
    ''' </summary>
    Private lastUpdateTime As DateTime = Nothing
    Private isWebOrder As Boolean = False
    Private timeSectionXml As String = ""

    ''' <summary>
    ''' Source text for the tag getters below; several values (description, link IDs, hide flag)
    ''' live only here rather than in their own fields.
    ''' </summary>
    Private xmlFoodType As String = ""
    Private autoMenuSubDish As New List(Of menuSubDish)
    Private setRequestForFoodType As String = ""
    Private popUpAlphaSelect As Boolean = False
    Private mainGroup As String = ""
    Private isAppetizer As Boolean = False
    Private linkSubItemFoodTypeID As String = ""
    Private autoMenuDishFoodType As New List(Of menuDish)

    ''' <summary>
    ''' Overwritten on each isShowFoodType call with the sections parsed from timeSectionXml, so its
    ''' contents reflect the last call only.
    ''' </summary>
    Private listTimeSection As New List(Of timeSection)
    Sub New()
        foodTypeID = ""
        image = ""
        foodTypeGroup = ""
        position = 0
        familyGroup = ""
        type = 0
        foodTypeName = New List(Of String)
        ' Default colour stored as the text "Control".
        color = "Control"
        linkFoodTypeID = ""
        printOnTopIndex = 0
        isLiquor = False
    End Sub
    Property vInActive() As Boolean
        Set(ByVal Value As Boolean)
            inActive = Value
        End Set
        Get
            Return inActive
        End Get
    End Property

    Private inActive As Boolean = False

    Property vCode() As String
        Set(ByVal Value As String)
            code = Value
        End Set
        Get
            Return code
        End Get
    End Property

    Private code As String = ""

    Property vAutoMenuDishFoodType() As List(Of menuDish)
        Set(ByVal Value As List(Of menuDish))
            autoMenuDishFoodType = Value
        End Set
        Get
            Return autoMenuDishFoodType
        End Get
    End Property

    Property vIsAppetizer() As Boolean
        Set(ByVal Value As Boolean)
            isAppetizer = Value
        End Set
        Get
            Return isAppetizer
        End Get
    End Property


    Property vLinkSubItemFoodTypeID() As String
        Set(ByVal Value As String)
            linkSubItemFoodTypeID = Value
        End Set
        Get
            Return linkSubItemFoodTypeID
        End Get
    End Property

    Property vMainGroup() As String
        Set(ByVal Value As String)
            mainGroup = Value
        End Set
        Get
            Return mainGroup
        End Get
    End Property

    Property vPopUpAlphaSelect() As String
        Set(ByVal Value As String)
            popUpAlphaSelect = Value
        End Set
        Get
            Return popUpAlphaSelect
        End Get
    End Property


    Property vSetRequestForFoodType() As String
        Set(ByVal Value As String)
            setRequestForFoodType = Value
        End Set
        Get
            Return setRequestForFoodType
        End Get
    End Property

    Property vAutoMenuSubDish() As List(Of menuSubDish)
        Set(ByVal Value As List(Of menuSubDish))
            autoMenuSubDish = Value
        End Set
        Get
            Return autoMenuSubDish
        End Get
    End Property

    Property vXmlFoodType() As String
        Set(ByVal Value As String)
            xmlFoodType = Value
        End Set
        Get
            Return xmlFoodType
        End Get
    End Property

    Property vTimeSectionXml() As String
        Set(ByVal Value As String)
            timeSectionXml = Value
        End Set
        Get
            Return timeSectionXml
        End Get
    End Property

    Property vIsWebOrder() As Boolean
        Set(ByVal Value As Boolean)
            isWebOrder = Value
        End Set
        Get
            Return isWebOrder
        End Get
    End Property

    Property vLastUpdateTime() As DateTime
        Set(ByVal Value As DateTime)
            lastUpdateTime = Value
        End Set
        Get
            Return lastUpdateTime
        End Get
    End Property

    Property vStoreID() As String
        Set(ByVal Value As String)
            storeID = Value
        End Set
        Get
            Return storeID
        End Get
    End Property

    Property vIsLiquor() As Boolean
        Set(ByVal Value As Boolean)
            isLiquor = Value
        End Set
        Get
            Return isLiquor
        End Get
    End Property

    Property vPrintOnTopIndex() As Double
        Set(ByVal Value As Double)
            printOnTopIndex = Value
        End Set
        Get
            Return printOnTopIndex
        End Get
    End Property

    Property vLinkFoodTypeID() As String
        Set(ByVal Value As String)
            linkFoodTypeID = Value
        End Set
        Get
            Return linkFoodTypeID
        End Get
    End Property

    Property vType() As Integer
        Set(ByVal Value As Integer)
            type = Value
        End Set
        Get
            Return type
        End Get
    End Property

    Property vFoodTypeID() As String
        Set(ByVal Value As String)
            foodTypeID = Value
        End Set
        Get
            Return foodTypeID
        End Get
    End Property
    Property vImage() As String
        Set(ByVal Value As String)
            image = Value
        End Set
        Get
            Return image
        End Get
    End Property
    Property vFoodTypeGroup() As String
        Set(ByVal Value As String)
            foodTypeGroup = Value
        End Set
        Get
            Return foodTypeGroup
        End Get
    End Property
    Property vFoodType() As String
        Set(ByVal Value As String)
            foodType = Value
        End Set
        Get
            Return foodType
        End Get
    End Property
    Property vPosition() As Integer
        Set(ByVal Value As Integer)
            position = Value
        End Set
        Get
            Return position
        End Get
    End Property
    Property vFamilyGroup() As String
        Set(ByVal Value As String)
            familyGroup = Value
        End Set
        Get
            Return familyGroup
        End Get
    End Property

    ''' <summary>
    ''' The getter hands out the stored list itself, so callers that add or remove names change this
    ''' object's list; the setter replaces the reference rather than copying items.
    ''' </summary>
    Property vFoodTypeName() As List(Of String)
        Set(ByVal Value As List(Of String))
            foodTypeName = Value
        End Set
        Get
            Return foodTypeName
        End Get
    End Property
    Property vColor() As String
        Set(ByVal Value As String)
            color = Value
        End Set
        Get
            Return color
        End Get
    End Property

    ''' <summary>
    ''' Like the other tag getters, any exception from the XML lookup is swallowed and an empty
    ''' string is returned instead.
    ''' </summary>
    Public Function getLinkMenuSubItemFoodType() As String

        Dim retStr As String = ""
        Try
            retStr = posCommonApi.getSingleTagXml(xmlFoodType, "linkMenuSubItemFoodType")
        Catch ex As Exception
            retStr = ""
        End Try
        Return retStr
    End Function

    Public Function getLinkMenuItemFoodType() As String

        Dim retStr As String = ""
        Try
            retStr = posCommonApi.getSingleTagXml(xmlFoodType, "linkMenuItemFoodType")
        Catch ex As Exception
            retStr = ""
        End Try
        Return retStr
    End Function

    Public Function getAutoMenuDishFoodTypeID() As String

        Dim retStr As String = ""
        Try
            retStr = posCommonApi.getSingleTagXml(xmlFoodType, "autoMenuDishFoodTypeID")
        Catch ex As Exception
            retStr = ""
        End Try
        Return retStr
    End Function

    ''' <summary>
    ''' Returns True when no time-section XML is set or when it parses to no sections; otherwise
    ''' starts from False and lets matching sections decide.
    ''' </summary>
    Public Function isShowFoodType(ByVal initCurrentTime As Date) As Boolean

        Dim retBoolean2 As Boolean = True

        If timeSectionXml <> "" Then
            retBoolean2 = False
            ' Parsing happens on every call, so edits to vTimeSectionXml take effect on the next
            ' check without any refresh step.
            listTimeSection = posCommonApi.getXmlTextToTimeSectionArrayList(timeSectionXml)
            ' An XML string that yields no sections is treated like no restriction at all and
            ' shows the food type.
            If listTimeSection.Count = 0 Then
                retBoolean2 = True
            End If

            ' Every section is checked with no early exit, so when several sections match the same
            ' moment the last one in the list decides the result.
            For Each cTimeSection As timeSection In listTimeSection
                ' A section only counts when its day matches the day of initCurrentTime; sections
                ' for other days leave the result unchanged.
                If cTimeSection.vDayOfWeek = initCurrentTime.DayOfWeek Then

                    ' Both times are reduced to short-time text, so only hour and minute count.
                    ' The section matches when the minute difference from start to now is positive
                    ' and from stop to now is negative, so now must lie strictly inside. Example:
                    ' start 11:00, stop 14:00, now 12:30 gives 90 and -90, a match; now exactly
                    ' 11:00 gives 0 and fails. A window whose stop is before its start can never
                    ' match.
                    If (posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, posCommonApi.FormatDateTime(cTimeSection.vStartTime, posCommonApi.DateFormat.ShortTime), posCommonApi.FormatDateTime(initCurrentTime, posCommonApi.DateFormat.ShortTime)) > 0 And posCommonApi.DateDiff(posCommonApi.DateInterval.Minute, posCommonApi.FormatDateTime(cTimeSection.vStopTime, posCommonApi.DateFormat.ShortTime), posCommonApi.FormatDateTime(initCurrentTime, posCommonApi.DateFormat.ShortTime)) < 0) Then
                        ' The section's own enable flag is the result, so a matching section can
                        ' hide the food type as well as show it.
                        retBoolean2 = cTimeSection.vEnable
                    End If

                End If
            Next
        End If

        Return retBoolean2
    End Function

    Public Function getDescription() As String

        Dim retStr As String = ""
        Try
            retStr = posCommonApi.getSingleTagXml(xmlFoodType, "ftDescription")
        Catch ex As Exception
            retStr = ""
        End Try
        Return retStr
    End Function

    ''' <summary>
    ''' Reads the tag named "inActive" and converts its text implicitly to Boolean; a missing or
    ''' unconvertible value makes the conversion throw, and the catch returns False.
    ''' </summary>
    Public Function getIsActive() As Boolean

        Dim retBoolean As Boolean = False
        Try
            retBoolean = posCommonApi.getSingleTagXml(xmlFoodType, "inActive")
        Catch ex As Exception
            retBoolean = False
        End Try
        Return retBoolean
    End Function

    ''' <summary>
    ''' Stores the flag as the text produced by CStr, "True" or "False", which is the form
    ''' getIsHideFoodType converts back.
    ''' </summary>
    Public Sub setIsHideFoodType(ByVal initIsHideFoodType As Boolean)
        posCommonApi.updateAndAddFieldForXml(xmlFoodType, "isHideFoodType", CStr(initIsHideFoodType), True)
    End Sub

    ''' <summary>
    ''' Defaults to False; the empty catch keeps that default when the tag lookup or the Boolean
    ''' conversion throws.
    ''' </summary>
    Public Function getIsHideFoodType() As Boolean

        Dim retValue As Boolean = False
        Try
            retValue = posCommonApi.getSingleTagXml(xmlFoodType, "isHideFoodType")
        Catch ex As Exception

        End Try
        Return retValue
    End Function

End Class
