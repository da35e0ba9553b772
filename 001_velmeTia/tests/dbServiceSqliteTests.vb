Imports System.IO

''' <summary>
''' A new store on SQLite: the ten databases made from the schema files in a fresh folder, shared
''' by the tests of one class.
''' </summary>
Public Class dbServiceSqliteStore
    Public ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "velmeTia-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Public ReadOnly db As dbService

    Public Sub New()
        Directory.CreateDirectory(folder)
        db = New dbService("System.Data.SQLite", folder, "", "")
        For Each schemaFile In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema"), "*.sql")
            db.runSqlScript(File.ReadAllText(schemaFile), "Data Source=" & folder & Path.GetFileNameWithoutExtension(schemaFile) & ".db;Version=3;UseUTF16Encoding=True;")
        Next
        defineVariable.rstTerminalInfo = New terminalInfo
    End Sub
End Class

Public Class dbServiceSqliteTests
    Implements IClassFixture(Of dbServiceSqliteStore)

    Private ReadOnly db As dbService

    Public Sub New(store As dbServiceSqliteStore)
        db = store.db
    End Sub

    <Fact>
    Public Sub menuFoodTypesDishesSubDishesCombosAndImages()
        Dim foodType As New menuFoodType With {.vFoodTypeID = "FT1", .vType = defineVariable.foodType.dish, .vFoodTypeName = New List(Of String) From {"Soup", "Tang"}}
        Assert.True(db.saveFoodType(foodType))
        Dim dish As New menuDish With {.vItemID = "D1", .vFoodTypeID = "FT1", .vDishName = New List(Of String) From {"Wonton", "Huntun"},
                                       .vDishPrice = Enumerable.Repeat(4.5, 11).ToList()}
        Assert.True(db.saveDish(dish))
        Dim subDish As New menuSubDish With {.vItemID = "S1", .vFoodTypeID = "FT1", .vDishName = New List(Of String) From {"Extra", "Jia"},
                                             .vDishPrice = Enumerable.Repeat(1.0, 11).ToList()}
        Assert.True(db.saveSubDish(subDish))
        Assert.True(db.addDishCombo("D1", "S1"))
        Assert.True(db.saveItemImage(New itemImage With {.vID = "I1", .vItemID = "D1", .vType = 1}))

        Assert.Equal("Soup", db.getSingleFoodType("FT1").vFoodTypeName(0))
        Assert.Equal("FT1", Assert.Single(db.getAllFoodType(defineVariable.foodType.dish)).vFoodTypeID)
        Assert.Equal(4.5, db.getMenuDish("D1").vDishPrice(2))
        Assert.Equal("D1", Assert.Single(db.getMenuDishByFoodType("FT1")).vItemID)
        Assert.Equal("S1", Assert.Single(db.getSubDishItemByFoodType("FT1")).vItemID)
        Assert.Equal("S1", Assert.Single(db.getMenuDishCombo("D1")).vSubDishID)
        Assert.Equal("D1", db.getItemImage("I1", 1).vItemID)

        Assert.True(db.deleteMenuDish("D1"))
        Assert.Empty(db.getMenuDishByFoodType("FT1"))
    End Sub
End Class
