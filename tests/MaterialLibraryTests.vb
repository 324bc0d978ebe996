Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports BusinessLogicLayer
Imports Xunit

''' <summary>
''' The material library (MaterialLibraryCopy), its brands (MaterialBrands, MaterialBrands_old), quality checks
''' (Master_Library_MaterialQualityCheck), the search pop-up (searchpopup.ascx) and page (search.aspx) and the auto-complete
''' service (AutoCompleteService), driven through the running site; the tree rules and library copy of the material
''' procedures.
''' </summary>
Public Class MaterialLibraryTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test points the business
    ''' layer at Entry.ConnectionString before AddNode calls MaterialLibraryBL directly.
    ''' </summary>
    Public Sub New()
        DBConnectionBL.SetConnectionString = Entry.ConnectionString
    End Sub

    ''' <summary>
    ''' Prefix of the content placeholder's naming container. Posted field names are built from it,
    ''' so F &amp; "ddlLibrary" gives "ctl00$contentMain$ddlLibrary". HTML ids use the underscore
    ''' form "ctl00_contentMain_" instead, and ClickNode, Text and Value match on that form.
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"
    ''' <summary>
    ''' Folder of the running site on disk. Tests join it with relative paths to check that uploaded
    ''' images and Excel exports really land under the site.
    ''' </summary>
    Private Shared ReadOnly SiteRoot As String = WebFolder

    ''' <summary>
    ''' Every page test begins here. It enters the module, opens the page under the Master Library
    ''' folder (%20 is the encoded space) and posts back ddlLibrary set to "1". That selection loads
    ''' library 1's tree, which ClickNode needs before any node can be clicked.
    ''' </summary>
    Private Shared Function OpenLibrary(ByVal strPage As String) As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/" & strPage)
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "1")
        Return objBrowser
    End Function

    ''' <summary>A click on the tree node showing strText (a material shows "name - unit"); "ec" opens it.</summary>
    Private Shared Sub ClickNode(ByVal objBrowser As Browser, ByVal strText As String, Optional ByVal strAction As String = "sel")
        ' The node's text is HTML-encoded as the page renders it, then regex-escaped so dots,
        ' brackets or parentheses in a name match literally. Group 1 captures the
        ' digit-and-underscore suffix of the span id, for example "0_3".
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_tvw_tvHighriseEngineering_([\d_]+)_txt""[^>]*>" & Regex.Escape(HttpUtility.HtmlEncode(strText)) & "<")
        ' Failing here with the node text in the message points straight at a node that is not on
        ' the page, rather than at a confusing assertion further on.
        Assert.True(objMatch.Success, "no tree node " & strText)
        ' The captured suffix is sent after the action and a bar as the tree's postback argument,
        ' for example "sel|0_3" to select the node or "ec|0_3" to open it.
        objBrowser.PostBack(F & "tvw$tvHighriseEngineering", strAction & "|" & objMatch.Groups(1).Value)
    End Sub

    ''' <summary>
    ''' Returns the element's text up to its first child tag, HTML-decoded for plain comparisons.
    ''' When no element has the id, the failed match's group value is an empty string, so the result
    ''' is "" rather than an exception.
    ''' </summary>
    Private Shared Function Text(ByVal objBrowser As Browser, ByVal strId As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strId & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    ''' <summary>
    ''' Works in two steps: first the whole input tag with the id, then its value attribute. This
    ''' lets the value attribute sit before or after the id inside the tag. If either step finds
    ''' nothing, the result is "".
    ''' </summary>
    Private Shared Function Value(ByVal objBrowser As Browser, ByVal strId As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(Regex.Match(objBrowser.Body, "<input[^>]*id=""ctl00_contentMain_" & strId & """[^>]*>").Value, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>
    ''' Names come from Unique, so one row is expected. Rows(0) throws when the name is absent,
    ''' which makes a test fail at the lookup itself.
    ''' </summary>
    Private Shared Function MaterialRow(ByVal strName As String) As DataRow
        Return Query("SELECT * FROM Material_Library WHERE Material_Name = @Name", "@Name", strName).Rows(0)
    End Function

    ''' <summary>A group of library 1 holding one material (unit 2, shown "Kg") added through the page.</summary>
    Private Shared Sub AddGroupWithMaterial(ByVal strGroup As String, ByVal strMaterial As String)
        ' The steps must run in this order. Add Group and Save create the group, then Add Material
        ' saves the material. The tests later find the material by opening this group, so it lands
        ' under the group just saved.
        Dim objBrowser As Browser = OpenLibrary("MaterialLibraryCopy.aspx")
        objBrowser.Post(F & "imgbtnAddNewGroup", "Add Group")
        objBrowser.Post(F & "txtGroupName", strGroup, F & "imgbtnSaveGroup", "Save")
        objBrowser.Post(F & "imgbtnAddNew", "Add Material")
        ' Unit 2 is the unit the tests expect to render as "Kg" in node text. The hidden tax
        ' fields, which the page's script would normally fill, are posted directly: price 100, tax
        ' 18 and total 118.
        objBrowser.Post(F & "txtMaterialName", strMaterial, F & "ddlUnit", "2", F & "ddlMaterialCategory1", "1", F & "txtPricePerUnit", "100",
                        F & "ddlTaxScheme", "4", F & "hdfTaxAmount", "18", F & "hdfPriceIncludingtax", "118", F & "imgbtnSaveMaterial", "Save")
        ' Checks that exactly one material of that name exists, so callers may rely on MaterialRow
        ' finding it.
        Assert.Equal(1, Query("SELECT Material_No FROM Material_Library WHERE Material_Name = @Name", "@Name", strMaterial).Rows.Count)
    End Sub

    ''' <summary>A material or group (of library 1 unless given) made as the page's insert makes it; returns its number and tree id.</summary>
    Private Shared Function AddNode(ByVal strName As String, ByVal intParentNo As Integer, ByVal intGroup As Integer, Optional ByVal intLibraryNo As Integer = 1) As List(Of String)
        ' TypeNo carries the parent number (0 puts the node at the top of the tree).
        ' Librarychildpresent carries 1 for a group and 0 for a material, as the tests pass it.
        ' Unit and category are fixed at 1, and the text flags are empty strings.
        Dim objMaterial As New HighriseEntityFramework.MaterialLibrary With {.LibraryNo = intLibraryNo, .MaterialName = strName, .TypeNo = intParentNo,
            .Librarychildpresent = intGroup, .UnitTechnical = 1, .MCat1Id = 1, .TreeId = "", .LotControl = "", .QACertRequired = "",
            .InspectionRequired = "", .IsHazardous = ""}
        ' The returned list holds the new Material_No at index 0 and its Tree_Id at index 1. The
        ' print test reads index 1 to build the expected report link.
        Return New MaterialLibraryBL().MaterialLibraryInsert(objMaterial, "tester")
    End Function

    <Fact>
    Public Sub AddGroupAndMaterialOnTheLibraryPage()
        Dim strGroup As String = Unique("Cements"), strMaterial As String = Unique("OPC 53")
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/MaterialLibraryCopy.aspx")
        ' Before any library is chosen, the page already shows "Standard Library" as an option.
        Assert.Contains("Standard Library", objBrowser.Body)
        ' This test spells the full control names that the other tests build from F.
        objBrowser.PostBack("ctl00$contentMain$ddlLibrary", "", "ctl00$contentMain$ddlLibrary", "1")
        objBrowser.Post("ctl00$contentMain$imgbtnAddNewGroup", "Add Group")
        ' An empty group name must be refused with a message and nothing saved.
        objBrowser.Post("ctl00$contentMain$txtGroupName", "", "ctl00$contentMain$imgbtnSaveGroup", "Save")
        Assert.Contains("Please enter material group name", objBrowser.Body)
        objBrowser.Post("ctl00$contentMain$txtGroupName", strGroup, "ctl00$contentMain$imgbtnSaveGroup", "Save")
        ' Exactly one row in library 1 proves the Save wrote the group once.
        Dim dtGroup As DataTable = Query("SELECT Material_No, Tree_Id FROM Material_Library WHERE Material_Name = @Name AND Lib_No = 1", "@Name", strGroup)
        Assert.Equal(1, dtGroup.Rows.Count)
        Assert.Contains(strGroup, objBrowser.Body)

        objBrowser.Post("ctl00$contentMain$imgbtnAddNew", "Add Material")
        ' Unit "0" is the unselected choice, so the page asks for a unit.
        objBrowser.Post("ctl00$contentMain$txtMaterialName", strMaterial, "ctl00$contentMain$ddlUnit", "0", "ctl00$contentMain$imgbtnSaveMaterial", "Save")
        Assert.Contains("Please select unit", objBrowser.Body)
        ' Worked case: price 400 plus tax 72 gives 472 in the hidden total field. The assertions
        ' below show that Price stores 472, the tax-inclusive figure, not 400.
        objBrowser.Post("ctl00$contentMain$txtMaterialName", strMaterial, "ctl00$contentMain$ddlUnit", "2", "ctl00$contentMain$ddlMaterialCategory1", "1",
                        "ctl00$contentMain$txtPricePerUnit", "400", "ctl00$contentMain$ddlTaxScheme", "4", "ctl00$contentMain$hdfTaxAmount", "72",
                        "ctl00$contentMain$hdfPriceIncludingtax", "472", "ctl00$contentMain$imgbtnSaveMaterial", "Save")
        Dim dtMaterial As DataTable = Query("SELECT Unit_Technical, MCat1_Id, Price, Tree_Id FROM Material_Library WHERE Material_Name = @Name", "@Name", strMaterial)
        Assert.Equal(1, dtMaterial.Rows.Count)
        Assert.Equal(472D, CDec(dtMaterial.Rows(0)("Price")))
        ' Tree ids are dotted paths that start from the library root "1.", so the material's path
        ' must begin there.
        Assert.StartsWith("1.", CStr(dtMaterial.Rows(0)("Tree_Id")))
    End Sub

    <Fact>
    Public Sub NewBrandThroughThePageMethodAndAnEmptyNameIsRefused()
        Dim strBrand As String = Unique("UltraTech")
        Dim objBrowser As Browser = EnterModule()
        ' PostJson returns the raw reply of the page method. A successful save answers "Success-"
        ' followed by the new Brand_Id, which the query below reads back by brand name with GUID =
        ' 1.
        Dim strReply As String = PostJson(objBrowser, "Master%20Library/MaterialBrands.aspx/SaveBrand", "{""Id"":0,""Brand"":""" & strBrand & """}")
        Dim dtBrand As DataTable = Query("SELECT Brand_Id FROM Brand_Master WHERE Brand = @Brand AND GUID = 1", "@Brand", strBrand)
        Assert.Contains("Success-" & dtBrand.Rows(0)(0).ToString(), strReply)
        ' An empty brand name is answered with a prompt instead of an insert.
        Assert.Contains("Please enter brand name", PostJson(objBrowser, "Master%20Library/MaterialBrands.aspx/SaveBrand", "{""Id"":0,""Brand"":""""}"))
        ' Saving the same name again is refused. PageMethod is compared for the exact reply text,
        ' while the calls above only look for text inside PostJson's raw reply.
        Assert.Equal("Brand already exists", PageMethod(objBrowser, "Master%20Library/MaterialBrands.aspx/SaveBrand", "{""Id"":0,""Brand"":""" & strBrand & """}"))
    End Sub

    <Fact>
    Public Sub SearchPageListsTheLibraryMaterialsAndHandsBackThePick()
        Dim strName As String = Unique("Searchable sand")
        Dim strNo As String = AddNode(strName, 0, 0)(0)
        Dim objBrowser As Browser = EnterModule()
        ' PageType=2 and LibNo=1 are the query values this search page is opened with to list
        ' library 1's materials.
        objBrowser.Open("Master%20Library/search.aspx?PageType=2&LibNo=1")
        ' An image button is submitted as its name plus ".x" and ".y" click coordinates, so both
        ' are posted to trigger the search.
        objBrowser.Post("txtSearch", strName, "imgSearch.x", "1", "imgSearch.y", "1")
        ' The grid's name button carries the material name as its value, so the regex recovers
        ' that button's generated field name for the click.
        Dim objButton As Match = Regex.Match(objBrowser.Body, "name=""([^""]*btnGridName)"" value=""" & strName & """")
        Assert.True(objButton.Success)
        objBrowser.Post(objButton.Groups(1).Value, strName)
        ' The pick comes back as a script that sets window.returnValue to the material number.
        ' This is how a modal dialog hands the chosen material to the page that opened it.
        Assert.Contains("window.returnValue='" & strNo & "'", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub AutoCompleteOffersTheLibraryMaterialsThatBeginWithTheText()
        Dim strName As String = Unique("Zz gravel")
        Dim strNo As String = AddNode(strName, 0, 0)(0)
        Dim objBrowser As Browser = EnterModule()
        ' contextKey "1" scopes the lookup to library 1, and the prefix is the material's full
        ' unique name, so it must be offered.
        Dim strJson As String = PostJson(objBrowser, "AutoCompleteService.asmx/GetMaterialList", "{""prefixText"":""" & strName & """,""count"":10,""contextKey"":""1""}")
        Assert.Contains(strName, strJson)
        ' The reply is JSON whose list items are themselves JSON strings, so their quotes arrive
        ' escaped. The material number therefore appears as \"Second\":\"<number>\".
        Assert.Contains("\""Second\"":\""" & strNo & "\""", strJson)
        ' Under another context key, the library 1 material must not be offered.
        Assert.DoesNotContain(strName, PostJson(objBrowser, "AutoCompleteService.asmx/GetMaterialList", "{""prefixText"":""" & strName & """,""count"":10,""contextKey"":""999999""}"))
    End Sub

    <Fact>
    Public Sub BrowsingShowsGroupAndMaterialDetailsThatAreRenamedAndEdited()
        Dim strGroup As String = Unique("Pipes"), strMaterial As String = Unique("PVC pipe")
        AddGroupWithMaterial(strGroup, strMaterial)
        Dim objBrowser As Browser = OpenLibrary("MaterialLibraryCopy.aspx")
        ClickNode(objBrowser, strGroup)
        ' Selecting a group fills the group form with its current name.
        Assert.Equal(strGroup, Value(objBrowser, "txtGroupName"))
        objBrowser.Post(F & "txtGroupName", strGroup & " r", F & "imgbtnSaveGroup", "Save")
        Assert.Contains("Record modified successfully!", objBrowser.Body)
        Assert.Equal(1, Query("SELECT 1 FROM Material_Library WHERE Material_Name = @Name", "@Name", strGroup & " r").Rows.Count)

        ' The node is now found under its new name, and "ec" opens it so that its material becomes
        ' clickable.
        ClickNode(objBrowser, strGroup & " r", "ec")
        ClickNode(objBrowser, strMaterial & " - Kg")
        Assert.Equal(strMaterial, Value(objBrowser, "txtMaterialName"))
        ' The form shows the pre-tax price, 100.00, not the stored total of 118.
        Assert.Equal("100.00", Value(objBrowser, "txtPricePerUnit"))
        ' Category "0" is the unselected choice and is refused through lblErrorMessage.
        objBrowser.Post(F & "ddlMaterialCategory1", "0", F & "imgbtnSaveMaterial", "Save")
        Assert.Equal("Select material category", Text(objBrowser, "lblErrorMessage"))
        ' Worked edit: basic price 200 plus tax 36 gives 236. The row must then hold Price 236,
        ' Price_Basic 200 and category 2.
        objBrowser.Post(F & "ddlMaterialCategory1", "2", F & "txtPricePerUnit", "200", F & "hdfTaxAmount", "36", F & "hdfPriceIncludingtax", "236",
                        F & "imgbtnSaveMaterial", "Save")
        Assert.Contains("Record modified successfully!", objBrowser.Body)
        Dim drMaterial As DataRow = MaterialRow(strMaterial)
        Assert.Equal(236D, CDec(drMaterial("Price")))
        Assert.Equal(200D, CDec(drMaterial("Price_Basic")))
        Assert.Equal(2, CInt(drMaterial("MCat1_Id")))
    End Sub

    <Fact>
    Public Sub AGroupIsDeletedOnlyWhenEmptyAndAMaterialIsDeleted()
        Dim strGroup As String = Unique("Tiles"), strMaterial As String = Unique("Vitrified tile")
        AddGroupWithMaterial(strGroup, strMaterial)
        Dim objBrowser As Browser = OpenLibrary("MaterialLibraryCopy.aspx")
        ClickNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnDeleteGroup", "Delete")
        ' A group with anything below it is refused, and its row stays.
        Assert.Equal("There are materials or groups defined below this group. Cannot delete.", Text(objBrowser, "lblMessage"))
        ClickNode(objBrowser, strGroup, "ec")
        ClickNode(objBrowser, strMaterial & " - Kg")
        objBrowser.Post(F & "imgbtnDeleteMaterial", "Delete")
        Assert.Contains("Record deleted successfully!", objBrowser.Body)
        Assert.Equal(0, Query("SELECT 1 FROM Material_Library WHERE Material_Name = @Name", "@Name", strMaterial).Rows.Count)

        ' The page is reopened so the delete starts from a fresh page state, with the group now
        ' empty.
        objBrowser = OpenLibrary("MaterialLibraryCopy.aspx")
        ClickNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnDeleteGroup", "Delete")
        ' With no child left, the same Delete removes the group row.
        Assert.Equal(0, Query("SELECT 1 FROM Material_Library WHERE Material_Name = @Name", "@Name", strGroup).Rows.Count)
    End Sub

    <Fact>
    Public Sub CutAndPasteOnThePageMovesAMaterialToAnotherGroup()
        Dim strFrom As String = Unique("Paints"), strTo As String = Unique("Coatings"), strMaterial As String = Unique("Primer")
        AddGroupWithMaterial(strFrom, strMaterial)
        Dim objBrowser As Browser = OpenLibrary("MaterialLibraryCopy.aspx")
        objBrowser.Post(F & "imgbtnAddNewGroup", "Add Group")
        objBrowser.Post(F & "txtGroupName", strTo, F & "imgbtnSaveGroup", "Save")

        ' A freshly opened page has nothing cut, so Paste must answer with the "select a node to
        ' Cut" message.
        objBrowser = OpenLibrary("MaterialLibraryCopy.aspx")
        objBrowser.Post(F & "imgbtnPasteTreeNode.x", "1", F & "imgbtnPasteTreeNode.y", "1")
        Assert.Equal("Please select a node to 'Cut'.", Text(objBrowser, "lblErrMessage"))
        ClickNode(objBrowser, strFrom, "ec")
        ClickNode(objBrowser, strMaterial & " - Kg")
        ' The selected material is cut, then the target group is selected, and Paste moves the
        ' material into it.
        objBrowser.Post(F & "imgbtnCutTreeNode.x", "1", F & "imgbtnCutTreeNode.y", "1")
        ClickNode(objBrowser, strTo)
        objBrowser.Post(F & "imgbtnPasteTreeNode.x", "1", F & "imgbtnPasteTreeNode.y", "1")
        Assert.Contains("Data Moved Successfully .", objBrowser.Body)
        Dim drTo As DataRow = MaterialRow(strTo), drMaterial As DataRow = MaterialRow(strMaterial)
        Assert.Equal(CInt(drTo("Material_No")), CInt(drMaterial("Parent_No")))
        ' The Tree_Id is rebuilt from the new parent. For example, target "1.12." and material 40
        ' give "1.12.40.".
        Assert.Equal(drTo("Tree_Id").ToString() & drMaterial("Material_No").ToString() & ".", drMaterial("Tree_Id").ToString())
    End Sub

    <Fact>
    Public Sub AMaterialImageIsUploadedOnceShownAndRemoved()
        Dim strGroup As String = Unique("Doors"), strMaterial As String = Unique("Flush door")
        AddGroupWithMaterial(strGroup, strMaterial)
        Dim intNo As Integer = CInt(MaterialRow(strMaterial)("Material_No"))
        Dim objBrowser As Browser = OpenLibrary("MaterialLibraryCopy.aspx")
        ClickNode(objBrowser, strGroup, "ec")
        ClickNode(objBrowser, strMaterial & " - Kg")
        ' A .txt upload is refused as not an image, and no document is stored.
        objBrowser.PostFile(F & "FileUpload1", "notes.txt", {1, 2}, F & "btn_upload", "Upload")
        Assert.Equal("Please select an image file", Text(objBrowser, "lblErrorMessage"))
        ' A real PNG from the site's Images folder is uploaded under the name door.png.
        objBrowser.PostFile(F & "FileUpload1", "door.png", File.ReadAllBytes(Path.Combine(SiteRoot, "Images", "GetImageHandler.png")), F & "btn_upload", "Upload")
        Dim dtDocument As DataTable = Query("SELECT Location FROM Document WHERE Doc_Type_Id = 20 AND Doc_Ref_Id = @No", "@No", intNo)
        Assert.Equal(intNo & "_Material_door.png", dtDocument.Rows.Cast(Of DataRow)().Single()(0).ToString())
        Dim strFile As String = Path.Combine(SiteRoot, "Documents", "Material", intNo & "_Material_door.png")
        Assert.True(File.Exists(strFile))
        ' The page shows the image from the Temp folder, while the stored copy lives under
        ' Documents\Material.
        Assert.Contains("src=""../Temp/" & intNo & "_Material_door.png""", objBrowser.Body)
        ' A separate Browser fetches the Temp copy, to show the file is served to a plain request
        ' as well.
        Dim objImage As New Browser()
        objImage.Open("Temp/" & intNo & "_Material_door.png")
        Assert.Equal(200, objImage.Status)
        ' A later bad upload must neither add a row nor remove the stored image.
        objBrowser.PostFile(F & "FileUpload1", "notes.txt", {1, 2}, F & "btn_upload", "Upload")
        Assert.Equal(1, Query("SELECT 1 FROM Document WHERE Doc_Type_Id = 20 AND Doc_Ref_Id = @No", "@No", intNo).Rows.Count)
        Assert.True(File.Exists(strFile))
        ' The page is reopened and the material selected again, so Remove acts on a freshly loaded
        ' material.
        objBrowser = OpenLibrary("MaterialLibraryCopy.aspx")
        ClickNode(objBrowser, strGroup, "ec")
        ClickNode(objBrowser, strMaterial & " - Kg")

        objBrowser.Post(F & "imgBtnRemoveImage", "Remove image")
        Assert.Equal(0, Query("SELECT 1 FROM Document WHERE Doc_Type_Id = 20 AND Doc_Ref_Id = @No", "@No", intNo).Rows.Count)
        ' Removing the image deletes both the Document row and the file on disk.
        Assert.False(File.Exists(strFile))
    End Sub

    <Fact>
    Public Sub ASearchPopupPickSelectsTheMaterialOnTheLibraryPage()
        Dim strGroup As String = Unique("Glass"), strMaterial As String = Unique("Float glass")
        AddGroupWithMaterial(strGroup, strMaterial)
        ' Fields of the embedded search pop-up sit inside its own naming container,
        ' SearchMaterialPopUp$, beneath the content prefix.
        Dim P As String = F & "SearchMaterialPopUp$"
        Dim objBrowser As Browser = OpenLibrary("MaterialLibraryCopy.aspx")
        objBrowser.Post(P & "txtSearch", strMaterial, P & "imgSearch.x", "1", P & "imgSearch.y", "1")
        Dim objButton As Match = Regex.Match(objBrowser.Body, "name=""([^""]*btnGridName)"" value=""" & strMaterial & """")
        Assert.True(objButton.Success)
        objBrowser.Post(objButton.Groups(1).Value, strMaterial)
        ' The pick loads the material into the page's form, with the pre-tax price 100.00.
        Assert.Equal(strMaterial, Value(objBrowser, "txtMaterialName"))
        Assert.Equal("100.00", Value(objBrowser, "txtPricePerUnit"))

        ' An item chosen from the auto-complete list arrives as its id beside the text.
        objBrowser = OpenLibrary("MaterialLibraryCopy.aspx")
        ' No search button is posted here. The material number in hdSelectedValue alone must load
        ' the material.
        objBrowser.Post(P & "txtSearch", strMaterial, P & "hdSelectedValue", MaterialRow(strMaterial)("Material_No").ToString())
        Assert.Equal(strMaterial, Value(objBrowser, "txtMaterialName"))
        ' A second search, typed after the pick, lists what it names (not every material).
        objBrowser.Post(P & "txtSearch", strMaterial, P & "imgSearch.x", "1", P & "imgSearch.y", "1")
        ' A sequence comparison: the grid lists exactly the one matching name, not the whole
        ' library.
        Assert.Equal({strMaterial}, Regex.Matches(objBrowser.Body, "btnGridName"" value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Sub

    <Fact>
    Public Sub PrintOpensTheReportOfTheLibraryOrOfTheSelectedGroup()
        Dim strGroup As String = Unique("Sanitary")
        ' Group flag 1 and parent 0 make a top-level group. lstGroup(1) holds its Tree_Id.
        Dim lstGroup As List(Of String) = AddNode(strGroup, 0, 1)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/MaterialLibraryCopy.aspx")
        objBrowser.Post(F & "imgbtnPrint", "Print")
        ' Print with no library chosen is refused.
        Assert.Equal("Please Select Library", Text(objBrowser, "lblErrMessage"))
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "1")
        objBrowser.Post(F & "imgbtnPrint", "Print")
        ' With library 1 chosen and no node selected, the report covers the whole library, from
        ' the root Tree_Id "1.".
        Assert.Contains("window.open('../ReportPages/ViewReport.aspx?Lib_No=1&FileName=MaterialLibrary&Tree_Id=1.'", objBrowser.Body)
        ClickNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnPrint", "Print")
        ' After the group is selected, the report link carries the group's own Tree_Id, so the
        ' report covers that subtree.
        Assert.Contains("ViewReport.aspx?Lib_No=1&FileName=MaterialLibrary&Tree_Id=" & lstGroup(1) & "'", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub ExcelExportOffersTheLibraryAsAFileUnderTemp()
        Dim objBrowser As Browser = OpenLibrary("MaterialLibraryCopy.aspx")
        ' The export is a plain postback. The page answers with a script call to ExportExcel
        ' carrying JSON.
        objBrowser.PostBack(F & "btnexcel", "")
        ' The key is matched as the page spells it. The captured path is relative to the site
        ' root, under Temp and ending in .xlsx.
        Dim objFile As Match = Regex.Match(objBrowser.Body, "ExportExcel\(\{""IsSuccess"":true,[^)]*""FileNmae"":""(Temp/[^""]+\.xlsx)""")
        Assert.True(objFile.Success, "no export")
        Assert.True(File.Exists(Path.Combine(SiteRoot, objFile.Groups(1).Value)), objFile.Groups(1).Value & " is not on disk")
        Dim objDownload As New Browser()
        objDownload.Open(objFile.Groups(1).Value)
        ' A fresh Browser downloads the file to show it is served over HTTP and not only written
        ' to disk.
        Assert.Equal(200, objDownload.Status)
    End Sub

    ''' <summary>The check box name of the brand strBrand in gvMaterialBrand.</summary>
    Private Shared Function BrandBox(ByVal objBrowser As Browser, ByVal strBrand As String) As String
        ' Finds the check box name in the same grid row as the label showing strBrand. The
        ' tempered part (?:(?!chkBrand").)*? keeps the match from crossing another check box, and
        ' Singleline lets it span line breaks. The result is "" when the brand is not listed,
        ' which the tests use as "not shown".
        Return Regex.Match(objBrowser.Body, "name=""([^""]*chkBrand)""[^>]*>(?:(?!chkBrand"").)*?lblBrandname(?:_\d+)?"">" & strBrand & "<", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub BrandsAreLinkedFilteredSearchedAndUnlinked()
        Dim strPrefix As String = Unique("Brand"), strMaterial As String = Unique("Ply")
        ' The three brands share one unique prefix, so a search by that prefix lists only them.
        For Each strBrand As String In {"A", "B", "C"}
            Query("INSERT INTO Brand_Master (Brand, GUID) VALUES (@Brand, 1)", "@Brand", strPrefix & strBrand)
        Next
        AddNode(strMaterial, 0, 0)
        ' AddNode gives unit 1, so the node text is the material name, " - ", and unit 1's name as
        ' stored in Unit_Master.
        Dim strUnit As String = Query("SELECT Unit_Name FROM Unit_Master WHERE Unit_No = 1").Rows(0)(0).ToString()
        Dim strTree As String = MaterialRow(strMaterial)("Tree_Id").ToString()
        Dim objBrowser As Browser = OpenLibrary("MaterialBrands.aspx")
        objBrowser.Post(F & "imgbtnAdd", "Add")
        ' Add with no node selected is refused.
        Assert.Equal("Please select material or material group", Text(objBrowser, "lblMessage"))
        ClickNode(objBrowser, strMaterial & " - " & strUnit)
        objBrowser.Post(F & "txtSearchName", strPrefix, F & "btnSearch.x", "1", F & "btnSearch.y", "1")
        Assert.NotEqual("", BrandBox(objBrowser, strPrefix & "B"))
        ' A ticked check box is posted as "on". A and C are ticked and B is left out.
        objBrowser.Post(BrandBox(objBrowser, strPrefix & "A"), "on", BrandBox(objBrowser, strPrefix & "C"), "on", F & "imgbtnAdd", "Add")
        ' Links are keyed by the material's Tree_Id (Mat_Tree_Id), not by its number. Ordering by
        ' brand makes the expected list A then C.
        Dim strLinked As String = "SELECT b.Brand FROM Material_Brand l JOIN Brand_Master b ON b.Brand_Id = l.Brand_Id WHERE l.Mat_Tree_Id = @Tree ORDER BY b.Brand"
        Assert.Equal({strPrefix & "A", strPrefix & "C"}, Query(strLinked, "@Tree", strTree).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        ' The linked-brands grid, whose labels are named lblBrandname1, now shows C.
        Assert.Contains("lblBrandname1_1"">" & strPrefix & "C<", objBrowser.Body)

        ' Filter "2" lists the brands not linked to the node: B appears and the linked A does not.
        objBrowser.Post(F & "DropDownList1", "2", F & "btnSearch.x", "1", F & "btnSearch.y", "1")
        Assert.NotEqual("", BrandBox(objBrowser, strPrefix & "B"))
        Assert.Equal("", BrandBox(objBrowser, strPrefix & "A"))
        ' Filter "1" lists the linked brands only: B is gone and A's box comes back checked.
        objBrowser.Post(F & "DropDownList1", "1", F & "btnSearch.x", "1", F & "btnSearch.y", "1")
        Assert.Equal("", BrandBox(objBrowser, strPrefix & "B"))
        Assert.Contains("checked", Regex.Match(objBrowser.Body, "<input[^>]*name=""" & Regex.Escape(BrandBox(objBrowser, strPrefix & "A")) & """[^>]*>").Value)

        ' The regex takes the first lnkRemove postback target after A's label in the linked grid.
        ' The &#39; around it is the HTML-encoded quote the page renders.
        objBrowser.PostBack(Regex.Match(objBrowser.Body, "lblBrandname1(?:_\d+)?"">" & strPrefix & "A<.*?__doPostBack\(&#39;([^&]*lnkRemove)&#39;", RegexOptions.Singleline).Groups(1).Value, "")
        Assert.Equal("Record deleted successfully!", Text(objBrowser, "lblMessage"))
        ' Only A's link is removed, and C stays.
        Assert.Equal({strPrefix & "C"}, Query(strLinked, "@Tree", strTree).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
    End Sub

    <Fact>
    Public Sub BrandsAddWithNoneTickedAsksForOneAndSaveUnlinksAnUntickedBrand()
        Dim strBrand As String = Unique("Brand D"), strMaterial As String = Unique("Board")
        Query("INSERT INTO Brand_Master (Brand, GUID) VALUES (@Brand, 1)", "@Brand", strBrand)
        AddNode(strMaterial, 0, 0)
        Dim strTree As String = MaterialRow(strMaterial)("Tree_Id").ToString()
        Dim objBrowser As Browser = OpenLibrary("MaterialBrands.aspx")
        ClickNode(objBrowser, strMaterial & " - " & Query("SELECT Unit_Name FROM Unit_Master WHERE Unit_No = 1").Rows(0)(0).ToString())
        objBrowser.Post(F & "txtSearchName", strBrand, F & "btnSearch.x", "1", F & "btnSearch.y", "1")
        objBrowser.Post(F & "imgbtnAdd", "Add")
        ' An Add with nothing ticked must still answer normally, with status 200 and a prompt.
        Assert.Equal(200, objBrowser.Status)
        Assert.Equal("Select brand details", Text(objBrowser, "lblMessage"))
        ' Linked meanwhile, the brand is shown unticked: Save unlinks it.
        Query("INSERT INTO Material_Brand (Mat_Tree_Id, Brand_Id) SELECT @Tree, Brand_Id FROM Brand_Master WHERE Brand = @Brand", "@Tree", strTree, "@Brand", strBrand)
        objBrowser.Post(F & "imgbtnSave", "Save")
        Assert.Contains("text:'Record saved successfully!'", objBrowser.Body)
        Assert.Equal(0, Query("SELECT 1 FROM Material_Brand WHERE Mat_Tree_Id = @Tree", "@Tree", strTree).Rows.Count)
        ' Switching the library to "0" must post back without a server error.
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "0")
        Assert.Equal(200, objBrowser.Status)
        Assert.DoesNotContain("Object reference not set", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub TheOldBrandsPageLinksAndUnlinksWithItsCheckList()
        Dim strBrand As String = Unique("Old brand"), strMaterial As String = Unique("Laminate")
        Query("INSERT INTO Brand_Master (Brand, GUID) VALUES (@Brand, 1)", "@Brand", strBrand)
        AddNode(strMaterial, 0, 0)
        Dim strNode As String = strMaterial & " - " & Query("SELECT Unit_Name FROM Unit_Master WHERE Unit_No = 1").Rows(0)(0).ToString()
        Dim strLinks As String = "SELECT 1 FROM Material_Brand l JOIN Brand_Master b ON b.Brand_Id = l.Brand_Id WHERE b.Brand = @Brand"
        Dim objBrowser As Browser = OpenLibrary("MaterialBrands_old.aspx")
        ' Save with no node selected is refused.
        objBrowser.Post(F & "imgbtnSave.x", "1", F & "imgbtnSave.y", "1")
        Assert.Equal("Please Select Material or Material Group", Text(objBrowser, "lblMessage"))
        ClickNode(objBrowser, strNode)
        ' Each check list item is named chkMaterialBrands$<index> with the brand id as its value.
        ' The regex captures both for the label showing strBrand.
        Dim objItem As Match = Regex.Match(objBrowser.Body, "name=""([^""]*chkMaterialBrands\$\d+)"" value=""(\d+)""[^>]*/><label[^>]*>" & strBrand & "<")
        ' Posting the item's own value ticks it, and Save then stores one link.
        objBrowser.Post(objItem.Groups(1).Value, objItem.Groups(2).Value, F & "imgbtnSave.x", "1", F & "imgbtnSave.y", "1")
        Assert.Equal("Record(s) saved successfully!", Text(objBrowser, "lblMessage"))
        Assert.Equal(1, Query(strLinks, "@Brand", strBrand).Rows.Count)

        objBrowser = OpenLibrary("MaterialBrands_old.aspx")
        ClickNode(objBrowser, strNode)
        ' After a reload, the linked brand is shown ticked.
        Assert.Matches("checked=""checked""[^>]*/><label[^>]*>" & strBrand & "<", objBrowser.Body)
        ' Posting the item with an empty value leaves it unticked, and Save removes the link.
        objBrowser.Post(objItem.Groups(1).Value, "", F & "imgbtnSave.x", "1", F & "imgbtnSave.y", "1")
        Assert.Equal(0, Query(strLinks, "@Brand", strBrand).Rows.Count)
    End Sub

    ''' <summary>A click on the quality-check page's button strSource, posted as the browser posts it from the update panel.</summary>
    Private Shared Sub Panel(ByVal objBrowser As Browser, ByVal strSource As String, ByVal ParamArray arrFields() As String)
        ' Posts the fields as a partial-page update of UpPnlMatQuaChk, with F & strSource as the
        ' control that raised it, just as the update panel's script would send it.
        objBrowser.AsyncPostBack(F & "UpPnlMatQuaChk", F & strSource, Nothing, arrFields)
    End Sub

    <Fact>
    Public Sub QualityChecksOfAMaterialAreAddedEditedAndRemoved()
        Dim strMaterial As String = Unique("Ready mix"), strSlump As String = Unique("Slump"), strCube As String = Unique("Cube")
        AddNode(strMaterial, 0, 0)
        Dim intNo As Integer = CInt(MaterialRow(strMaterial)("Material_No"))
        Dim strNode As String = strMaterial & " - " & Query("SELECT Unit_Name FROM Unit_Master WHERE Unit_No = 1").Rows(0)(0).ToString()
        Dim objBrowser As Browser = OpenLibrary("Master_Library_MaterialQualityCheck.aspx")
        Panel(objBrowser, "btnAdd", F & "btnAdd", "Add")
        ' Add with no material selected is refused.
        Assert.Equal("Please Select Material", Text(objBrowser, "lblGroupMessage"))
        ClickNode(objBrowser, strNode)
        Panel(objBrowser, "btnAdd", F & "btnAdd", "Add")
        Panel(objBrowser, "imgbtnSaveMaterial", F & "txtTestName", "", F & "imgbtnSaveMaterial", "Save")
        Assert.Equal("Please enter Test name", Text(objBrowser, "lblGroupMessage"))
        ' Slump is saved with good limits 75 to 100. Cube, below, is saved without limits.
        Panel(objBrowser, "imgbtnSaveMaterial", F & "txtTestName", strSlump, F & "txtTestDes", "Slump cone", F & "txtGoodMin", "75", F & "txtGoodMax", "100", F & "imgbtnSaveMaterial", "Save")
        Panel(objBrowser, "btnAdd", F & "btnAdd", "Add")
        Panel(objBrowser, "imgbtnSaveMaterial", F & "txtTestName", strCube, F & "txtTestDes", "Cube strength", F & "imgbtnSaveMaterial", "Save")
        Assert.Equal("Record saved successfully!", Text(objBrowser, "lblGroupMessage"))
        Assert.Contains(">" & strSlump & "<", objBrowser.Body)

        ' The row named ctl02 is the one holding Cube here, as the edit form filled below shows.
        objBrowser.AsyncPostBack(F & "UpPnlMatQuaChk", F & "gvMaterialQuality$ctl02$lnkEdit", "")
        Assert.Equal(strCube, Value(objBrowser, "txtTestName"))
        Panel(objBrowser, "imgbtnSaveMaterial", F & "txtTestName", strCube & "28", F & "imgbtnSaveMaterial", "Save")
        Assert.Equal("Record modified successfully!", Text(objBrowser, "lblGroupMessage"))
        ' Delete marks the row rather than removing it. The query below still finds the renamed
        ' Cube with Status 0.
        objBrowser.AsyncPostBack(F & "UpPnlMatQuaChk", F & "gvMaterialQuality$ctl02$lnkDelete", "")
        Assert.Equal("Record deleted successfully!", Text(objBrowser, "lblGroupMessage"))
        Dim strTests As String = "SELECT Test_Name, Status, Good_Min FROM Material_Quality_Check WHERE Lib_No = 1 AND Material_No = @No ORDER BY Test_Name"
        Dim dtTests As DataTable = Query(strTests, "@No", intNo)
        ' Worked rows: the deleted Cube28 gives "…28|0|", its empty Good_Min turning into ""
        ' through ToString. The active Slump gives "…|1|75".
        Assert.Equal({strCube & "28|0|", strSlump & "|1|75"}, dtTests.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & "|" & r(1) & "|" & r(2).ToString()))

        objBrowser = OpenLibrary("Master_Library_MaterialQualityCheck.aspx")
        ClickNode(objBrowser, strNode)
        ' Ticking chkDeleted lists only deleted tests, so Cube28 is shown as Deleted and Slump is
        ' absent.
        objBrowser.AsyncPostBack(F & "UpPnlMatQuaChk", F & "chkDeleted", "", F & "chkDeleted", "on")
        Assert.Matches("(?s)" & strCube & "28<.*?>Deleted<", objBrowser.Body)
        Assert.DoesNotContain(">" & strSlump & "<", objBrowser.Body)

        ' Forty more active tests, "Slump 01" to "Slump 40", make the grid span more than one
        ' page.
        For i As Integer = 1 To 40
            Query("INSERT INTO Material_Quality_Check (Test_Name, Lib_No, Material_No) VALUES (@Name, 1, @No)", "@Name", strSlump & " " & i.ToString("00"), "@No", intNo)
        Next
        objBrowser = OpenLibrary("Master_Library_MaterialQualityCheck.aspx")
        ClickNode(objBrowser, strNode)
        Assert.DoesNotContain(">" & strSlump & " 40<", objBrowser.Body)
        ' Page 2 is reached by typing it into the pager's page box and pressing Go.
        Panel(objBrowser, "GridViewPager1$BtnSerchPage", F & "GridViewPager1$txtPageNumber", "2", F & "GridViewPager1$BtnSerchPage", "Go")
        Assert.Contains(">" & strSlump & " 40<", objBrowser.Body)
        Assert.DoesNotContain(">" & strSlump & "<", objBrowser.Body)
    End Sub
End Class
