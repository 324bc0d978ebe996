Imports System.Data
Imports System.Data.SqlClient
Imports BusinessLogicLayer
Imports Xunit

''' <summary>
''' The unit master through UnitLibraryBL as 057 UnitLibrary calls it, over SqlClient, the SQL Server
''' stand-in and MariaDB (scripts/start-db runs before the tests).
''' </summary>
Public Class UnitLibraryTests

    Public Sub New()
        DBConnectionBL.SetConnectionString = Entry.ConnectionString
    End Sub

    ''' <summary>An organisation of its own per test run, so the counts are the test's alone.</summary>
    Private Shared Function NewGuid() As Integer
        Return 1000 + CInt(DateTime.Now.Ticks Mod 1000000)
    End Function

    <Fact>
    Public Sub AddListRenameAndDeleteUnits()
        Dim objBL As New UnitLibraryBL()
        Dim intGUID As Integer = NewGuid()
        Dim intBag As Integer = objBL.UnitMasterInsert("Bag", 0, intGUID, "tester")
        objBL.UnitMasterInsert("Drum", 0, intGUID, "tester")

        Dim dsFirst As DataSet = objBL.GetUnitMaster("", 0, 1, intGUID)
        Assert.Equal("Bag", dsFirst.Tables(0).Rows(0)("Unit_Name"))
        Assert.Equal(1, dsFirst.Tables(0).Rows.Count)
        Assert.Equal(2, CInt(dsFirst.Tables(1).Rows(0)(0)))
        Assert.Equal("Drum", objBL.GetUnitMaster("", 1, 1, intGUID).Tables(0).Rows(0)("Unit_Name"))

        objBL.UnitMasterUpdate(intBag, "Bale")
        Dim dsBale As DataSet = objBL.CheckUnitMaster(intBag)
        Assert.True(dsBale.Tables(0).Rows.Count = 0 And dsBale.Tables(1).Rows.Count = 0 And dsBale.Tables(2).Rows.Count = 0)
        objBL.UnitMasterDelete(intBag)

        Dim dsAfter As DataSet = objBL.GetUnitMaster("", 0, 10, intGUID)
        Assert.Equal(1, CInt(dsAfter.Tables(1).Rows(0)(0)))
        Assert.Equal("Drum", dsAfter.Tables(0).Rows(0)("Unit_Name"))
    End Sub

    <Fact>
    Public Sub DuplicateUnitIsRefusedAsABusinessMessage()
        Dim objBL As New UnitLibraryBL()
        Dim intGUID As Integer = NewGuid()
        objBL.UnitMasterInsert("Coil", 0, intGUID, "tester")
        Dim ex As SqlException = Assert.Throws(Of SqlException)(Sub() objBL.UnitMasterInsert("Coil", 0, intGUID, "tester"))
        Assert.Equal(50000, ex.Number)
        Assert.Equal("SP_Web_UnitLibrary_UnitMasterInsert", ex.Procedure)
        Assert.Equal("Unit already exists", ex.Errors(0).Message)
        Assert.Equal(1, CInt(objBL.GetUnitMaster("", 0, 10, intGUID).Tables(1).Rows(0)(0)))
    End Sub

End Class
