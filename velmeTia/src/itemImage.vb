''' <summary>
''' Holds up to five images for one item (small, medium, large and two thumbnails) together with an
''' ID, a type, a store and two timestamps. The image fields and their properties carry no As
''' clause, so they are Object and accept any value; each starts as Nothing and nothing checks what
''' is stored. The remaining fields are typed and start empty, at zero or at Date.MinValue.
''' </summary>
Public Class itemImage
    Private ID As String = ""
    Private itemID As String = ""
    ''' <summary>
    ''' No As clause, so this is Object: the getter returns exactly what the setter received, with
    ''' no conversion.
    ''' </summary>
    Private smallImage = Nothing
    Private mediumImage = Nothing
    Private largeImage = Nothing
	Private type As Integer = 0 
	Private storeID As String = ""
	Private lastUpdateTime As datetime = Date.MinValue
	Private sychroTime As datetime = Date.MinValue
    Private thumbnail1 = Nothing
    Private thumbnail2 = Nothing


    ''' <summary>
    ''' Untyped property, so both getter and setter work with Object, and callers must cast the
    ''' result back to whatever type they stored.
    ''' </summary>
    Public Property vThumbnail1()
        Get
            Return thumbnail1
        End Get
        Set(ByVal value)
            thumbnail1 = value
        End Set
    End Property

    Public Property vThumbnail2()
        Get
            Return thumbnail2
        End Get
        Set(ByVal value)
            thumbnail2 = value
        End Set
    End Property

    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Public Property vItemID() As String
        Get
            Return itemID
        End Get
        Set(ByVal value As String)
            itemID = value
        End Set
    End Property
    Public Property vSmallImage()
        Get
            Return smallImage
        End Get
        Set(ByVal value)
            smallImage = value
        End Set
    End Property
    Public Property vMediumImage()
        Get
            Return mediumImage
        End Get
        Set(ByVal value)
            mediumImage = value
        End Set
    End Property
    Public Property vLargeImage()
        Get
            Return largeImage
        End Get
        Set(ByVal value)
            largeImage = value
        End Set
    End Property
	Public Property vType() As Integer
        Get
			Return type
        End Get
        Set(ByVal value As Integer)
			type = value
        End Set
    End Property
	Public Property vStoreID() As String
        Get
			Return storeID
        End Get
        Set(ByVal value As String)
			storeID = value
        End Set
    End Property
	Public Property vLastUpdateTime() As datetime
        Get
			Return lastUpdateTime
        End Get
        Set(ByVal value As datetime)
			lastUpdateTime = value
        End Set
    End Property
	Public Property vSychroTime() As DateTime
        Get
			Return sychroTime
        End Get
        Set(ByVal value As DateTime)
			sychroTime = value
        End Set
    End Property

End Class
