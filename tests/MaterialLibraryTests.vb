Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Net
Imports System.Text.RegularExpressions
Imports BusinessLogicLayer
Imports Xunit

''' <summary>
''' The material library (010), its brands (047), the search pop-up page (067) and the auto-complete service (001),
''' driven through the running site, and the tree rules of the material procedures through MaterialLibraryBL.
''' </summary>
Public Class MaterialLibraryTests

    Public Sub New()
        DBConnectionBL.SetConnectionString = Entry.ConnectionString
    End Sub

    Private Shared Function Unique(ByVal strName As String) As String
        Return strName & DateTime.Now.Ticks.ToString().Substring(10)
    End Function

    ''' <summary>A material or group of library 1 made as the page's insert makes it; returns its number and tree id.</summary>
    Private Shared Function AddNode(ByVal strName As String, ByVal intParentNo As Integer, ByVal intGroup As Integer) As List(Of String)
        Dim objMaterial As New HighriseEntityFramework.MaterialLibrary With {.LibraryNo = 1, .MaterialName = strName, .TypeNo = intParentNo,
            .Librarychildpresent = intGroup, .UnitTechnical = 1, .MCat1Id = 1, .TreeId = "", .LotControl = "", .QACertRequired = "",
            .InspectionRequired = "", .IsHazardous = ""}
        Return New MaterialLibraryBL().MaterialLibraryInsert(objMaterial, "tester")
    End Function

    Private Shared Function PageMethod(ByVal objBrowser As Browser, ByVal strUrl As String, ByVal strJson As String) As String
        Dim objClient As New WebClient()
        objClient.Headers(HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
        objClient.Headers(HttpRequestHeader.Cookie) = objBrowser.Cookies.GetCookieHeader(New Uri(Browser.Site))
        Return objClient.UploadString(Browser.Site & strUrl, strJson)
    End Function

    <Fact>
    Public Sub AddGroupAndMaterialOnTheLibraryPage()
        Dim strGroup As String = Unique("Cements"), strMaterial As String = Unique("OPC 53")
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/MaterialLibraryCopy.aspx")
        Assert.Contains("Standard Library", objBrowser.Body)
        objBrowser.PostBack("ctl00$contentMain$ddlLibrary", "", "ctl00$contentMain$ddlLibrary", "1")
        objBrowser.Post("ctl00$contentMain$imgbtnAddNewGroup", "Add Group")
        objBrowser.Post("ctl00$contentMain$txtGroupName", "", "ctl00$contentMain$imgbtnSaveGroup", "Save")
        Assert.Contains("Please enter material group name", objBrowser.Body)
        objBrowser.Post("ctl00$contentMain$txtGroupName", strGroup, "ctl00$contentMain$imgbtnSaveGroup", "Save")
        Dim dtGroup As DataTable = Query("SELECT Material_No, Tree_Id FROM Material_Library WHERE Material_Name = @Name AND Lib_No = 1", "@Name", strGroup)
        Assert.Equal(1, dtGroup.Rows.Count)
        Assert.Contains(strGroup, objBrowser.Body)

        objBrowser.Post("ctl00$contentMain$imgbtnAddNew", "Add Material")
        objBrowser.Post("ctl00$contentMain$txtMaterialName", strMaterial, "ctl00$contentMain$ddlUnit", "0", "ctl00$contentMain$imgbtnSaveMaterial", "Save")
        Assert.Contains("Please select unit", objBrowser.Body)
        objBrowser.Post("ctl00$contentMain$txtMaterialName", strMaterial, "ctl00$contentMain$ddlUnit", "2", "ctl00$contentMain$ddlMaterialCategory1", "1",
                        "ctl00$contentMain$txtPricePerUnit", "400", "ctl00$contentMain$ddlTaxScheme", "4", "ctl00$contentMain$hdfTaxAmount", "72",
                        "ctl00$contentMain$hdfPriceIncludingtax", "472", "ctl00$contentMain$imgbtnSaveMaterial", "Save")
        Dim dtMaterial As DataTable = Query("SELECT Unit_Technical, MCat1_Id, Price, Tree_Id FROM Material_Library WHERE Material_Name = @Name", "@Name", strMaterial)
        Assert.Equal(1, dtMaterial.Rows.Count)
        Assert.Equal(472D, CDec(dtMaterial.Rows(0)("Price")))
        Assert.StartsWith("1.", CStr(dtMaterial.Rows(0)("Tree_Id")))
    End Sub

    <Fact>
    Public Sub CutPasteMovesTheSubtreeAndANonEmptyGroupIsNotDeleted()
        Dim objBL As New MaterialLibraryBL()
        Dim lstFrom As List(Of String) = AddNode(Unique("Steel"), 0, 1)
        Dim lstTo As List(Of String) = AddNode(Unique("Metals"), 0, 1)
        Dim lstBar As List(Of String) = AddNode(Unique("TMT bar"), CInt(lstFrom(0)), 0)
        Assert.Equal(lstFrom(1) & lstBar(0) & ".", lstBar(1))

        Assert.Equal(0, CInt(objBL.CutPasteTreeNode(CInt(lstBar(0)), lstFrom(1), 1)))
        Assert.Equal(1, CInt(objBL.CutPasteTreeNode(CInt(lstTo(0)), lstFrom(1), 1)))
        Assert.Equal(lstTo(1) & lstFrom(0) & "." & lstBar(0) & ".", CStr(Query("SELECT Tree_Id FROM Material_Library WHERE Material_No = @No", "@No", CInt(lstBar(0))).Rows(0)(0)))
        Dim lstNames As List(Of HighriseEntityFramework.MaterialLibrary) = objBL.GetMaterialListLibraryWise(1, CInt(lstTo(0)))
        Assert.Equal(lstFrom(0), lstNames.Single().MaterialNo.ToString())

        Dim ex As SqlException = Assert.Throws(Of SqlException)(Sub() objBL.MaterialLibraryDelete(CInt(lstTo(0))))
        Assert.Equal(50000, ex.Number)
        objBL.MaterialLibraryDelete(CInt(lstBar(0)))
        Assert.Equal(0, objBL.GetMaterialListLibraryWise(1, CInt(lstFrom(0))).Count)
    End Sub

    <Fact>
    Public Sub NewBrandThroughThePageMethodAndAnEmptyNameIsRefused()
        Dim strBrand As String = Unique("UltraTech")
        Dim objBrowser As Browser = EnterModule()
        Dim strReply As String = PageMethod(objBrowser, "Master%20Library/MaterialBrands.aspx/SaveBrand", "{""Id"":0,""Brand"":""" & strBrand & """}")
        Dim dtBrand As DataTable = Query("SELECT Brand_Id FROM Brand_Master WHERE Brand = @Brand AND GUID = 1", "@Brand", strBrand)
        Assert.Contains("Success-" & dtBrand.Rows(0)(0).ToString(), strReply)
        Assert.Contains("Please enter brand name", PageMethod(objBrowser, "Master%20Library/MaterialBrands.aspx/SaveBrand", "{""Id"":0,""Brand"":""""}"))
        Assert.Contains("Brand already exists", PageMethod(objBrowser, "Master%20Library/MaterialBrands.aspx/SaveBrand", "{""Id"":0,""Brand"":""" & strBrand & """}"))
    End Sub

    <Fact>
    Public Sub SearchPageListsTheLibraryMaterialsAndHandsBackThePick()
        Dim strName As String = Unique("Searchable sand")
        Dim strNo As String = AddNode(strName, 0, 0)(0)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/search.aspx?PageType=2&LibNo=1")
        objBrowser.Post("txtSearch", strName, "imgSearch.x", "1", "imgSearch.y", "1")
        Dim objButton As Match = Regex.Match(objBrowser.Body, "name=""([^""]*btnGridName)"" value=""" & strName & """")
        Assert.True(objButton.Success)
        objBrowser.Post(objButton.Groups(1).Value, strName)
        Assert.Contains("window.returnValue='" & strNo & "'", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub AutoCompleteOffersTheLibraryMaterialsThatBeginWithTheText()
        Dim strName As String = Unique("Zz gravel")
        Dim strNo As String = AddNode(strName, 0, 0)(0)
        Dim objBrowser As Browser = EnterModule()
        Dim strJson As String = PageMethod(objBrowser, "AutoCompleteService.asmx/GetMaterialList", "{""prefixText"":""" & strName & """,""count"":10,""contextKey"":""1""}")
        Assert.Contains(strName, strJson)
        Assert.Contains("\""Second\"":\""" & strNo & "\""", strJson)
        Assert.DoesNotContain(strName, PageMethod(objBrowser, "AutoCompleteService.asmx/GetMaterialList", "{""prefixText"":""" & strName & """,""count"":10,""contextKey"":""999999""}"))
    End Sub

End Class
