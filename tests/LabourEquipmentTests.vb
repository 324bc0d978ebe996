Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' 059 LabourLibrary, 006 EquipmentLibrary, 048 UpdateLibraryRate and 011 MergeDuplicates driven as a browser does,
''' in the seed's library 1, each test on names of its own.
''' </summary>
Public Class LabourEquipmentTests
    Private Const F As String = "ctl00$contentMain$"

    Private Shared Function Unique(ByVal strName As String) As String
        Return strName & " " & (DateTime.Now.Ticks Mod 100000000).ToString()
    End Function

    ''' <summary>The __doPostBack target and argument of the tree link showing strText.</summary>
    Private Shared Function NodeLink(ByVal objBrowser As Browser, ByVal strText As String) As String()
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "href=""javascript:__doPostBack\(&#39;([^&]*)&#39;,&#39;(s[^&]*)&#39;\)""[^>]*>" & Regex.Escape(HttpUtility.HtmlEncode(strText)) & "</a>")
        Assert.True(objMatch.Success, "no tree node " & strText)
        Return {objMatch.Groups(1).Value, objMatch.Groups(2).Value.Replace("\\", "\")}
    End Function

    Private Shared Sub SelectNode(ByVal objBrowser As Browser, ByVal strText As String, ByVal ParamArray arrFields() As String)
        ' The tree shows its selected node as plain text (SelectAction None): that node is already picked.
        If objBrowser.Body.Contains(">" & HttpUtility.HtmlEncode(strText) & "</span>") Then Return
        Dim arrLink As String() = NodeLink(objBrowser, strText)
        objBrowser.PostBack(arrLink(0), arrLink(1), arrFields)
    End Sub

    Private Shared Function OpenLibrary(ByVal strPage As String) As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(strPage)
        Assert.Equal(200, objBrowser.Status)
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "1")
        Return objBrowser
    End Function

    Private Shared Function Message(ByVal objBrowser As Browser, ByVal strId As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strId & """>([^<]*)<").Groups(1).Value)
    End Function

    ' ------------------------------------------------------------------ equipment library (006)

    <Fact>
    Public Sub EquipmentGroupAndItemAreAddedEditedAndDeletedThroughThePage()
        Dim strGroup As String = Unique("Cranes")
        Dim strItem As String = Unique("Tower crane")
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/EquipmentLibrary.aspx")

        objBrowser.Post(F & "imgbtnAddNewGroup", "Add Group")
        objBrowser.Post(F & "imgbtnAddGroup", "Save", F & "txtGroupName", "")
        Assert.Equal("Please enter equipment group name", Message(objBrowser, "lblErrorMessage"))
        objBrowser.Post(F & "imgbtnAddGroup", "Save", F & "txtGroupName", strGroup)
        Assert.Equal("Record added successfully!", Message(objBrowser, "lblSuccessMessage"))
        Dim drGroup As DataRow = Query("SELECT Equip_No, Tree_Id, Lib_Child_No, Parent FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strGroup).Rows(0)
        Assert.Equal(1, CInt(drGroup("Lib_Child_No")))
        Assert.Equal("1." & drGroup("Equip_No").ToString() & ".", drGroup("Tree_Id"))

        SelectNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnAddNew", "Add Equipment")
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEqpName", strItem, F & "ddlUnit", "0")
        Assert.Equal("Please select unit", Message(objBrowser, "lblErrorMessage"))
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEqpName", strItem, F & "ddlUnit", "1", F & "txtHireRate", "1000", F & "ddlTaxScheme", "4",
                        F & "hdfTaxAmount", "180", F & "hdfPriceIncludingtax", "1180", F & "txtRunCost", "50", F & "txtEqpCost", "250000", F & "txtEOQ", "2")
        Assert.Equal("Record added successfully!", Message(objBrowser, "lblSuccessMessage"))
        Dim drItem As DataRow = Query("SELECT * FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strItem).Rows(0)
        Assert.Equal(CInt(drGroup("Equip_No")), CInt(drItem("Parent")))
        Assert.Equal(1180D, CDec(drItem("Hired_Cost")))
        Assert.Equal(4, CInt(drItem("Tax_Scheme_Id")))
        Assert.Equal(drGroup("Tree_Id").ToString() & drItem("Equip_No").ToString() & ".", drItem("Tree_Id"))

        SelectNode(objBrowser, strItem)
        Assert.Contains("value=""1000""", objBrowser.Body)
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtRunCost", "75")
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(75D, CDec(Query("SELECT Run_Cost FROM Equipment_Lib WHERE Equip_No = @n", "@n", drItem("Equip_No")).Rows(0)(0)))

        SelectNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnRemoveGroup", "Delete")
        Assert.Contains("Cannot delete group", Message(objBrowser, "lblErrorMessage"))
        SelectNode(objBrowser, strItem)
        objBrowser.Post(F & "imgbtnRemove", "Delete")
        Assert.Equal("Record deleted successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(0, Query("SELECT Equip_No FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strItem).Rows.Count)
    End Sub

    <Fact>
    Public Sub EquipmentIsCutAndPastedIntoAnotherEquipmentGroup()
        Dim strFrom As String = Unique("Pumps")
        Dim strTo As String = Unique("Dewatering")
        Dim strItem As String = Unique("Mud pump")
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/EquipmentLibrary.aspx")
        For Each strGroup As String In {strFrom, strTo}
            objBrowser.Post(F & "imgbtnAddNewGroup", "Add Group")
            objBrowser.Post(F & "imgbtnAddGroup", "Save", F & "txtGroupName", strGroup)
        Next
        SelectNode(objBrowser, strFrom)
        objBrowser.Post(F & "imgbtnAddNew", "Add Equipment")
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEqpName", strItem, F & "ddlUnit", "1", F & "hdfTaxAmount", "0", F & "hdfPriceIncludingtax", "0")

        SelectNode(objBrowser, strItem)
        objBrowser.Post(F & "imgbtnCutTreeNode.x", "1", F & "imgbtnCutTreeNode.y", "1")
        ' The page's script keeps the selected node's type in hdnSelectedNodeType (61 = equipment group).
        SelectNode(objBrowser, strTo, F & "hdnSelectedNodeType", "61")
        objBrowser.Post(F & "imgbtnPasteTreeNode.x", "1", F & "imgbtnPasteTreeNode.y", "1", F & "hdnSelectedNodeType", "61")
        Assert.Equal("Data Moved Successfully", Message(objBrowser, "lblSuccessMessage"))
        Dim drTo As DataRow = Query("SELECT Equip_No, Tree_Id FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strTo).Rows(0)
        Dim drItem As DataRow = Query("SELECT Parent, Tree_Id, Equip_No FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strItem).Rows(0)
        Assert.Equal(CInt(drTo("Equip_No")), CInt(drItem("Parent")))
        Assert.Equal(drTo("Tree_Id").ToString() & drItem("Equip_No").ToString() & ".", drItem("Tree_Id"))
    End Sub

    <Fact>
    Public Sub EquipmentExcelExportWritesTheLibraryToAFileUnderTemp()
        Dim strItem As String = Unique("Excavator")
        Query("INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Tree_Id) VALUES (1, @n, '')", "@n", strItem)
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/EquipmentLibrary.aspx")
        objBrowser.PostBack(F & "btnexcel", "")
        Dim strFile As String = Regex.Match(objBrowser.Body, "ExportExcel\(\{[^)]*""FileNmae"":""Temp/([^""]+)""").Groups(1).Value
        Assert.NotEqual("", strFile)
        Assert.True(IO.File.Exists(IO.Path.Combine("/work/main/Web/Temp", strFile)), strFile)
    End Sub

    ' ------------------------------------------------------------------ labour library (059)

    <Fact>
    Public Sub LabourGroupAndLabourAreAddedEditedAndDeletedThroughThePage()
        Dim strGroup As String = Unique("Masons")
        Dim strLabour As String = Unique("Head mason")
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/LabourLibrary.aspx")

        objBrowser.Post(F & "imgbtnAddGroup", "Add Group")
        objBrowser.Post(F & "imgbtnSaveGroup", "Save", F & "txtGroupName", strGroup)
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblSuccessMessage"))
        objBrowser.Post(F & "imgbtnAddGroup", "Add Group")
        objBrowser.Post(F & "imgbtnSaveGroup", "Save", F & "txtGroupName", strGroup)
        Assert.Equal("Name already exists.", Message(objBrowser, "lblErrMessage"))
        Dim drGroup As DataRow = Query("SELECT Labour_No, Tree_Id, Lib_Child_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strGroup).Rows(0)
        Assert.Equal(1, CInt(drGroup("Lib_Child_No")))

        SelectNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnAddLabour", "Add Labour")
        objBrowser.Post(F & "imgbtnSaveLabour", "Save", F & "txtLabourName", strLabour, F & "ddlUnit", "0")
        Assert.Equal("Please Select Unit", Message(objBrowser, "lblErrMessage"))
        objBrowser.Post(F & "imgbtnSaveLabour", "Save", F & "txtLabourName", strLabour, F & "ddlUnit", "1", F & "txtLabourRate", "800", F & "ddlTaxScheme", "2",
                        F & "hdfTaxAmount", "40", F & "hdfPriceIncludingtax", "840", F & "ddlEmploymentType", "2", F & "txtEOQ", "1", F & "ddlCategory1", "1",
                        F & "ddlCategory2", "3", F & "ddlCategory3", "5")
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblSuccessMessage"))
        Dim drLabour As DataRow = Query("SELECT * FROM Labour_Lib WHERE Labour_Name = @n", "@n", strLabour).Rows(0)
        Assert.Equal(CInt(drGroup("Labour_No")), CInt(drLabour("Parent")))
        Assert.Equal(840D, CDec(drLabour("Labour_Rate")))
        Assert.Equal(New Integer() {2, 1, 3, 5}, New Integer() {CInt(drLabour("Type_of_Emp")), CInt(drLabour("LCat1")), CInt(drLabour("LCat2")), CInt(drLabour("LCat3"))})

        SelectNode(objBrowser, strLabour & " - Nos")
        Assert.Contains("value=""800.00""", objBrowser.Body)
        objBrowser.Post(F & "imgbtnSaveLabour", "Save", F & "txtLabourRate", "900", F & "hdfPriceIncludingtax", "945", F & "hdfTaxAmount", "45")
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(945D, CDec(Query("SELECT Labour_Rate FROM Labour_Lib WHERE Labour_No = @n", "@n", drLabour("Labour_No")).Rows(0)(0)))

        SelectNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnRemoveGroup", "Delete")
        Assert.Equal("There are groups or labours below this group. Cannot delete.", Message(objBrowser, "lblErrMessage"))
        Query("INSERT INTO Task_Lib_Labour (Lib_Task_No, Labour_No, Lib_No) VALUES (0, @n, 1)", "@n", drLabour("Labour_No"))
        SelectNode(objBrowser, strLabour & " - Nos")
        objBrowser.Post(F & "imgbtnRemoveLabour", "Delete")
        Assert.Equal("This labour is being used elsewhere. Cannot delete.", Message(objBrowser, "lblErrMessage"))
        Query("DELETE FROM Task_Lib_Labour WHERE Labour_No = @n", "@n", drLabour("Labour_No"))
        objBrowser.Post(F & "imgbtnRemoveLabour", "Delete")
        Assert.Equal("Record deleted successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(0, Query("SELECT Labour_No FROM Labour_Lib WHERE Labour_No = @n", "@n", drLabour("Labour_No")).Rows.Count)
    End Sub

    <Fact>
    Public Sub LabourMandatoryFieldSettingsAreReadAndSavedByThePageMethods()
        Dim objBrowser As Browser = EnterModule()
        Dim objClient As New Net.WebClient()
        objClient.Headers(Net.HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
        objClient.Headers(Net.HttpRequestHeader.Cookie) = objBrowser.Cookies.GetCookieHeader(New Uri(Browser.Site))
        Dim strUrl As String = Browser.Site & "Master%20Library/LabourLibrary.aspx/"
        Assert.Contains("Labour Library", objClient.UploadString(strUrl & "GetPageList", "{}"))
        Dim blnWas As Boolean = Query("SELECT CId FROM Page_Control_Setting WHERE CId = 6 AND GUID = 1 AND IsMandatory = 1").Rows.Count = 1
        objClient.Headers(Net.HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
        Assert.Contains("true", objClient.UploadString(strUrl & "SaveControls", "{""objControls"":{""PageControls"":[{""CId"":6,""IsMandatory"":" & (Not blnWas).ToString().ToLower() & "}]}}"))
        objClient.Headers(Net.HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
        Dim strList As String = objClient.UploadString(strUrl & "GetControlsList", "{""PageNo"":""4""}")
        Assert.Contains("txtEOQ", strList)
        Assert.Equal(Not blnWas, CBool(Query("SELECT IsMandatory FROM Page_Control_Setting WHERE CId = 6 AND GUID = 1").Rows(0)(0)))
    End Sub

    ' ------------------------------------------------------------------ 048 UpdateLibraryRate, 011 MergeDuplicates

    <Fact>
    Public Sub LabourRatesOfARateListAreListedAndAppliedToTheLibrary()
        Dim strLabour As String = Unique("Bar bender")
        Dim strList As String = Unique("Contract rates")
        Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Labour_Rate) VALUES (1, @n, 500)", "@n", strLabour)
        Dim intLabour As Integer = CInt(Query("SELECT Labour_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strLabour).Rows(0)(0))
        Query("UPDATE Labour_Lib SET Tree_Id = CONCAT('1.', Labour_No, '.') WHERE Labour_No = @n", "@n", intLabour)
        Query("INSERT INTO Rate_List (RM_Name, Lib_No, Item_Type) VALUES (@n, 1, 1)", "@n", strList)
        Dim intList As Integer = CInt(Query("SELECT RM_Id FROM Rate_List WHERE RM_Name = @n", "@n", strList).Rows(0)(0))
        For Each objRate As Object() In {New Object() {-20, 610D}, New Object() {-10, 580D}, New Object() {-2, 600D}, New Object() {-60, 700D}}
            Query("INSERT INTO Rate_List_Detail (RM_Id, Item_No, Rate_Date, Net_Rate) VALUES (@l, @n, @d, @r)", "@l", intList, "@n", intLabour,
                  "@d", DateTime.Today.AddDays(CInt(objRate(0))), "@r", objRate(1))
        Next

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Tools/UpdateLibraryRate.aspx")
        objBrowser.PostBack(F & "rbtnLibrary$1", "", F & "rbtnLibrary", "1")
        SelectNode(objBrowser, strLabour & " -")
        objBrowser.PostBack(F & "ddlUpdateRate", "", F & "ddlRateList", intList.ToString(), F & "ddlUpdateRate", "2")
        Dim strRow As String = Regex.Match(objBrowser.Body, Regex.Escape(strLabour) & ".*?</tr>", RegexOptions.Singleline).Value
        Assert.Matches("(?s)>600\.0*<.*>580\.0*<.*>610\.0*<.*>500\.0*<", strRow)
        Dim strRateBox As String = Regex.Match(strRow, "name=""([^""]*txtSelectedRate)""").Groups(1).Value
        objBrowser.Post(F & "imgbtnUpdate", "Update", strRateBox, "")
        Assert.Equal(500D, CDec(Query("SELECT Labour_Rate FROM Labour_Lib WHERE Labour_No = @n", "@n", intLabour).Rows(0)(0)))
        objBrowser.Post(F & "imgbtnUpdate", "Update", strRateBox, "580")
        Assert.Equal(580D, CDec(Query("SELECT Labour_Rate FROM Labour_Lib WHERE Labour_No = @n", "@n", intLabour).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub DuplicateLabourIsMergedIntoTheOtherAndItsUsesMoveWithIt()
        Dim strKeep As String = Unique("Carpenter")
        Dim strDuplicate As String = Unique("Carpenter dup")
        For Each strName As String In {strKeep, strDuplicate}
            Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Unit_No) VALUES (1, @n, 1)", "@n", strName)
        Next
        Dim intKeep As Integer = CInt(Query("SELECT Labour_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strKeep).Rows(0)(0))
        Dim intDuplicate As Integer = CInt(Query("SELECT Labour_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strDuplicate).Rows(0)(0))
        Query("INSERT INTO Task_Lib_Labour (Lib_Task_No, Labour_No, Lib_No) VALUES (-1, @n, 1)", "@n", intDuplicate)

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/MergeDuplicates.aspx")
        objBrowser.PostBack(F & "lnkbtnsearch", "", F & "ddlLibrary", "1", F & "ddltype", "2")
        SelectNode(objBrowser, strDuplicate & " - Nos")
        Dim arrKeep As String() = Regex.Matches(objBrowser.Body, "href=""javascript:__doPostBack\(&#39;([^&]*tvw1[^&]*)&#39;,&#39;(s[^&]*)&#39;\)""[^>]*>" & Regex.Escape(strKeep) & " - Nos</a>").Cast(Of Match)().
            Select(Function(m) m.Groups(1).Value & "|" & m.Groups(2).Value.Replace("\\", "\")).First().Split("|"c)
        objBrowser.PostBack(F & "btnlnkmerge", "", F & "hdnodetypeno1", "")
        Assert.Contains("Please select Labour at Both Side", objBrowser.Body)
        objBrowser.PostBack(arrKeep(0), arrKeep(1))
        objBrowser.PostBack(F & "btnlnkmerge", "")
        Assert.Contains("Labour Merge Successful..", objBrowser.Body)
        Assert.Equal(0, Query("SELECT Labour_No FROM Labour_Lib WHERE Labour_No = @n", "@n", intDuplicate).Rows.Count)
        Assert.Equal(intKeep, CInt(Query("SELECT Labour_No FROM Task_Lib_Labour WHERE Lib_Task_No = -1").Rows(0)(0)))
        Query("DELETE FROM Task_Lib_Labour WHERE Lib_Task_No = -1")
    End Sub

End Class
