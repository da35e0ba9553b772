''' <summary>
''' Holds one order entry: an untyped item object, a quantity, flags for whether a selection is
''' required and whether the entry is done, a list of objects, and an optional link to another
''' orderItemInfo. Callers read and replace each value through plain properties whose setters assign
''' without checks.
''' </summary>
Public Class orderItemInfo

    Private qty As Double = 0
    ''' <summary>
    ''' Declared without a type, so it holds Object.
    ''' </summary>
    Private itemObj = Nothing
    Private isRequireSelectionItem As Boolean = False
    Private isDone As Boolean = False
    Private listObject As New List(Of Object)
    ''' <summary>
    ''' Nothing means no linked entry.
    ''' </summary>
    Private additionOrderItemInfo As orderItemInfo = Nothing

    ''' <summary>
    ''' Keeps all defaults: quantity 0, no item, both flags False, empty list.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Leaves isDone False and listObject as a fresh empty list.
    ''' </summary>
    Public Sub New(ByVal initObj As Object, ByVal initQty As Double, ByVal initRequireSelectionItem As Boolean, ByVal initAdditionOrderItemInfo As orderItemInfo)
        Me.qty = initQty
        Me.itemObj = initObj
        Me.isRequireSelectionItem = initRequireSelectionItem
        Me.additionOrderItemInfo = initAdditionOrderItemInfo
    End Sub

    Property vAdditionOrderItemInfo As orderItemInfo
        Get
            Return additionOrderItemInfo
        End Get
        Set(value As orderItemInfo)
            additionOrderItemInfo = value
        End Set
    End Property

    Property vIsDone As Boolean
        Get
            Return isDone
        End Get
        Set(value As Boolean)
            isDone = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so callers' changes to it change this entry.
    ''' </summary>
    Property vListObject As List(Of Object)
        Get
            Return listObject
        End Get
        Set(value As List(Of Object))
            listObject = value
        End Set
    End Property

    Property vIsRequireSelectionItem As Boolean
        Get
            Return isRequireSelectionItem
        End Get
        Set(value As Boolean)
            isRequireSelectionItem = value
        End Set
    End Property

    Property vQty As Double
        Get
            Return qty
        End Get
        Set(value As Double)
            qty = value
        End Set
    End Property

    Property vItemObj
        Get
            Return itemObj
        End Get
        Set(value)
            itemObj = value
        End Set
    End Property
End Class
