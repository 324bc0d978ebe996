Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' LabourLibrary, EquipmentLibrary, UpdateLibraryRate and MergeDuplicates driven as a browser does,
''' in the seed's library 1, each test on names of its own.
''' </summary>
Public Class LabourEquipmentTests
    ''' <summary>
    ''' ASP.NET name prefix of controls inside the contentMain placeholder. Every posted field and
    ''' button name below is built from it.
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"

    ''' <summary>The __doPostBack target and argument of the tree link showing strText.</summary>
    Private Shared Function NodeLink(ByVal objBrowser As Browser, ByVal strText As String, Optional ByVal strTree As String = "") As String()
        ' The target must end with strTree, which is a regex fragment, so "tvw1[^&]*" limits the
        ' match to one tree. The argument starts with s, and the link text is the HTML-encoded
        ' node text, escaped for the regex. Quotes in the href appear as &#39;.
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "href=""javascript:__doPostBack\(&#39;([^&]*" & strTree & ")&#39;,&#39;(s[^&]*)&#39;\)""[^>]*>" & Regex.Escape(HttpUtility.HtmlEncode(strText)) & "</a>")
        Assert.True(objMatch.Success, "no tree node " & strText)
        ' Backslashes arrive doubled inside the JavaScript string and are halved before posting.
        ' For example, s1\\2 becomes s1\2.
        Return {objMatch.Groups(1).Value, objMatch.Groups(2).Value.Replace("\\", "\")}
    End Function

    ''' <summary>
    ''' arrFields are extra name/value pairs sent with the node click.
    ''' </summary>
    Private Shared Sub SelectNode(ByVal objBrowser As Browser, ByVal strText As String, ByVal ParamArray arrFields() As String)
        ' The tree shows its selected node as plain text (SelectAction None): that node is already picked.
        If objBrowser.Body.Contains(">" & HttpUtility.HtmlEncode(strText) & "</span>") Then Return
        Dim arrLink As String() = NodeLink(objBrowser, strText)
        objBrowser.PostBack(arrLink(0), arrLink(1), arrFields)
    End Sub

    ''' <summary>Picks an item in a tree search pop-up as its auto-complete list does (hidden value, then the text).</summary>
    Private Shared Sub Search(ByVal objBrowser As Browser, ByVal strPopup As String, ByVal intNo As Integer, ByVal strName As String)
        ' Posts back with txtSearch as the event target. It fills the text box and hdSelectedText
        ' with the name and hdSelectedValue with the number, so 57 and "Mud pump" send
        ' hdSelectedValue 57.
        objBrowser.PostBack(F & strPopup & "$txtSearch", "", F & strPopup & "$txtSearch", strName, F & strPopup & "$hdSelectedText", strName,
                            F & strPopup & "$hdSelectedValue", intNo.ToString())
    End Sub

    ''' <summary>
    ''' Opens the page, requires HTTP 200, then posts a change of ddlLibrary to 1, so the tree shows
    ''' library 1 before any test step.
    ''' </summary>
    Private Shared Function OpenLibrary(ByVal strPage As String) As Browser
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open(strPage)
        Assert.Equal(200, objBrowser.Status)
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "1")
        Return objBrowser
    End Function

    ''' <summary>
    ''' Returns the decoded text inside the element whose client id is
    ''' ctl00_contentMain_&lt;strId&gt;, up to its first tag. When there is no such element, the
    ''' failed match gives an empty string.
    ''' </summary>
    Private Shared Function Message(ByVal objBrowser As Browser, ByVal strId As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strId & """>([^<]*)<").Groups(1).Value)
    End Function

    Private Shared Function ExcelFile(ByVal objBrowser As Browser) As String
        ' The export file name is taken from the ExportExcel({...}) call. The key is matched as
        ' the page spells it, "FileNmae", and the path starts with Temp/.
        Dim strFile As String = Regex.Match(objBrowser.Body, "ExportExcel\(\{[^)]*""FileNmae"":""Temp/([^""]+)""").Groups(1).Value
        ' An empty capture means no export script was rendered.
        Assert.NotEqual("", strFile)
        Return IO.Path.Combine(WebFolder, "Temp", strFile)
    End Function

    Private Shared Function Row(ByVal strSql As String, ByVal ParamArray arrParameters() As Object) As DataRow
        ' Rows(0) throws when the query finds nothing, so a missing row fails the test at that
        ' point.
        Return Query(strSql, arrParameters).Rows(0)
    End Function

    ' ------------------------------------------------------------------ equipment library (EquipmentLibrary)

    <Fact>
    Public Sub EquipmentGroupAndItemAreAddedEditedFoundAndDeletedThroughThePage()
        Dim strGroup As String = Unique("Cranes")
        Dim strItem As String = Unique("Tower crane")
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/EquipmentLibrary.aspx")

        objBrowser.Post(F & "imgbtnAddNewGroup", "Add Group")
        ' An empty group name is rejected before anything is saved.
        objBrowser.Post(F & "imgbtnAddGroup", "Save", F & "txtGroupName", "")
        Assert.Equal("Please enter equipment group name", Message(objBrowser, "lblErrorMessage"))
        ' The first save, with "x" appended, adds the group. The next save with the real name
        ' reports a modification, so the form stays on the group it just added.
        objBrowser.Post(F & "imgbtnAddGroup", "Save", F & "txtGroupName", strGroup & "x")
        Assert.Equal("Record added successfully!", Message(objBrowser, "lblSuccessMessage"))
        objBrowser.Post(F & "imgbtnAddGroup", "Save", F & "txtGroupName", strGroup)
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        ' A group has Lib_Child_No 1. Its Tree_Id is library, own number and a closing dot, so
        ' Equip_No 75 gives 1.75.
        Dim drGroup As DataRow = Row("SELECT Equip_No, Tree_Id, Lib_Child_No FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strGroup)
        Assert.Equal(1, CInt(drGroup("Lib_Child_No")))
        Assert.Equal("1." & drGroup("Equip_No").ToString() & ".", drGroup("Tree_Id"))

        objBrowser.Post(F & "imgbtnAddNew", "Add Equipment")
        ' Unit value 0 counts as no unit chosen.
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEqpName", strItem, F & "ddlUnit", "0")
        Assert.Equal("Please select unit", Message(objBrowser, "lblErrorMessage"))
        ' Hired_Cost later holds the posted hdfPriceIncludingtax, 1180, not txtHireRate, 1000.
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEqpName", strItem, F & "ddlUnit", "1", F & "txtHireRate", "1000", F & "ddlTaxScheme", "4",
                        F & "hdfTaxAmount", "180", F & "hdfPriceIncludingtax", "1180", F & "txtRunCost", "50", F & "txtEqpCost", "250000", F & "txtEOQ", "2")
        Assert.Equal("Record added successfully!", Message(objBrowser, "lblSuccessMessage"))
        Dim drItem As DataRow = Row("SELECT * FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strItem)
        Assert.Equal(CInt(drGroup("Equip_No")), CInt(drItem("Parent")))
        Assert.Equal(1180D, CDec(drItem("Hired_Cost")))
        ' A child's Tree_Id appends its own number to its parent's. For example, group 1.75. and
        ' item 76 give 1.75.76.
        Assert.Equal(drGroup("Tree_Id").ToString() & drItem("Equip_No").ToString() & ".", drItem("Tree_Id"))
        ' Only txtRunCost is posted, and it edits the item still selected after the add.
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtRunCost", "75")
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(75D, CDec(Row("SELECT Run_Cost FROM Equipment_Lib WHERE Equip_No = @n", "@n", drItem("Equip_No"))(0)))

        SelectNode(objBrowser, strGroup)
        ' The group still holds the item, so its delete is refused.
        objBrowser.Post(F & "imgbtnRemoveGroup", "Delete")
        Assert.Contains("Cannot delete group", Message(objBrowser, "lblErrorMessage"))
        ' Picking the item through the search pop-up loads it into the form, where its name shows
        ' in a value attribute.
        Search(objBrowser, "SearchEquipPopUp", CInt(drItem("Equip_No")), strItem)
        Assert.Contains("value=""" & strItem & """", objBrowser.Body)
        objBrowser.Post(F & "imgbtnRemove", "Delete")
        ' The page then reselects the parent group (its message is cleared with that).
        Assert.Contains("value=""" & strGroup & """", objBrowser.Body)
        ' The item's node text is gone from the rendered tree.
        Assert.DoesNotContain(">" & strItem & "<", objBrowser.Body)
        Assert.Equal(0, Query("SELECT Equip_No FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strItem).Rows.Count)
    End Sub

    <Fact>
    Public Sub EquipmentIsCutAndPastedIntoAnotherEquipmentGroup()
        Dim strFrom As String = Unique("Pumps")
        Dim strTo As String = Unique("Dewatering")
        Dim strItem As String = Unique("Mud pump")
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/EquipmentLibrary.aspx")
        ' All is selected before each group is added, so the second group is not created under the
        ' first.
        For Each strGroup As String In {strFrom, strTo}
            SelectNode(objBrowser, "All")
            objBrowser.Post(F & "imgbtnAddNewGroup", "Add Group")
            objBrowser.Post(F & "imgbtnAddGroup", "Save", F & "txtGroupName", strGroup)
        Next
        ' The item is created under the first group and then cut from there.
        SelectNode(objBrowser, strFrom)
        objBrowser.Post(F & "imgbtnAddNew", "Add Equipment")
        objBrowser.Post(F & "imgbtnSave", "Save", F & "txtEqpName", strItem, F & "ddlUnit", "1", F & "hdfTaxAmount", "0", F & "hdfPriceIncludingtax", "0")

        ' Image buttons post their click point as .x and .y fields. The values only need to be
        ' present.
        objBrowser.Post(F & "imgbtnCutTreeNode.x", "1", F & "imgbtnCutTreeNode.y", "1")
        ' The page's script keeps the selected node's type in hdnSelectedNodeType (61 = equipment group).
        SelectNode(objBrowser, strTo, F & "hdnSelectedNodeType", "61")
        objBrowser.Post(F & "imgbtnPasteTreeNode.x", "1", F & "imgbtnPasteTreeNode.y", "1", F & "hdnSelectedNodeType", "61")
        Assert.Equal("Data Moved Successfully", Message(objBrowser, "lblSuccessMessage"))
        Dim drTo As DataRow = Row("SELECT Equip_No, Tree_Id FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strTo)
        Dim drItem As DataRow = Row("SELECT Parent, Tree_Id, Equip_No FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strItem)
        ' After the move, both Parent and Tree_Id follow the target group.
        Assert.Equal(CInt(drTo("Equip_No")), CInt(drItem("Parent")))
        Assert.Equal(drTo("Tree_Id").ToString() & drItem("Equip_No").ToString() & ".", drItem("Tree_Id"))
    End Sub

    <Fact>
    Public Sub EquipmentGroupIsPrintedAndTheLibraryExportedToExcel()
        Dim strGroup As String = Unique("Excavators")
        ' The group is inserted directly. Its Tree_Id needs the generated Equip_No, so it is set
        ' by a second statement.
        Query("INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Lib_Child_No) VALUES (1, @n, 1)", "@n", strGroup)
        Dim strTree As String = "1." & Row("SELECT Equip_No FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strGroup)(0).ToString() & "."
        Query("UPDATE Equipment_Lib SET Tree_Id = @t WHERE Equip_Name = @n", "@t", strTree, "@n", strGroup)
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/EquipmentLibrary.aspx")
        SelectNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnPrint", "Print")
        ' Print answers with a script opening the report for the selected group's Tree_Id,
        ' URL-encoded. For example, 1.75. stays 1.75.
        Assert.Contains("window.open('../ReportPages/ViewReport.aspx?Lib_No=1&FileName=EquipmentLibrary&Tree_Id=" & HttpUtility.UrlEncode(strTree) & "'", objBrowser.Body)
        ' The Excel export button posts with an empty argument, and the file it names must exist
        ' under Temp.
        objBrowser.PostBack(F & "btnexcel", "")
        Assert.True(IO.File.Exists(ExcelFile(objBrowser)))
    End Sub

    <Fact>
    Public Sub EquipmentImageIsUploadedAndRemoved()
        Dim strItem As String = Unique("Dumper")
        ' A top-level item is inserted directly, and its Tree_Id is built from its own number by
        ' the next statement.
        Query("INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Unit_No) VALUES (1, @n, 1)", "@n", strItem)
        Dim intItem As Integer = CInt(Row("SELECT Equip_No FROM Equipment_Lib WHERE Equip_Name = @n", "@n", strItem)(0))
        Query("UPDATE Equipment_Lib SET Tree_Id = CONCAT('1.', Equip_No, '.') WHERE Equip_No = @n", "@n", intItem)
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/EquipmentLibrary.aspx")
        SelectNode(objBrowser, strItem)
        ' The image goes through the imgupload control's FileUpload1 and upload button, and the
        ' following Save stores it on the item.
        objBrowser.PostFile(F & "imgupload$FileUpload1", "dumper.png", {137, 80, 78, 71}, F & "imgupload$btn_upload", "Upload")
        objBrowser.Post(F & "imgbtnSave", "Save")
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        ' The stored name is the item number, _Equipment_, then the uploaded name. For example,
        ' item 76 gives 76_Equipment_dumper.png.
        Dim strFile As String = intItem & "_Equipment_dumper.png"
        Assert.Equal(strFile, Row("SELECT Location FROM Document WHERE Doc_Type_Id = 19 AND Doc_Ref_Id = @n", "@n", intItem)(0))
        Assert.True(IO.File.Exists(IO.Path.Combine(WebFolder, "Documents", "Equipment", strFile)))
        ' The page's image points at that same file name under Temp.
        Assert.Contains("src=""../Temp/" & strFile & """", objBrowser.Body)
        ' The item is still selected, so it renders as plain text and SelectNode would return
        ' without posting. Selecting All first makes it a link again, so the second call really
        ' reloads the item.
        SelectNode(objBrowser, "All")
        SelectNode(objBrowser, strItem)
        objBrowser.Post(F & "imgBtnRemoveImage", "Remove image")
        ' Removing the image deletes both the Document row and the file on disk.
        Assert.Equal(0, Query("SELECT Location FROM Document WHERE Doc_Type_Id = 19 AND Doc_Ref_Id = @n", "@n", intItem).Rows.Count)
        Assert.False(IO.File.Exists(IO.Path.Combine(WebFolder, "Documents", "Equipment", strFile)))
    End Sub

    ' ------------------------------------------------------------------ labour library (LabourLibrary)

    <Fact>
    Public Sub LabourGroupAndLabourAreAddedEditedAndDeletedThroughThePage()
        Dim strGroup As String = Unique("Masons")
        Dim strLabour As String = Unique("Head mason")
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/LabourLibrary.aspx")

        objBrowser.Post(F & "imgbtnAddGroup", "Add Group")
        ' Adding a group on this page reports "saved", not "added". The second save with the real
        ' name again modifies the same group.
        objBrowser.Post(F & "imgbtnSaveGroup", "Save", F & "txtGroupName", strGroup & "x")
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblSuccessMessage"))
        objBrowser.Post(F & "imgbtnSaveGroup", "Save", F & "txtGroupName", strGroup)
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        ' From All, a second group with an existing name is refused, reported in this page's
        ' lblErrMessage label.
        SelectNode(objBrowser, "All")
        objBrowser.Post(F & "imgbtnAddGroup", "Add Group")
        objBrowser.Post(F & "imgbtnSaveGroup", "Save", F & "txtGroupName", strGroup)
        Assert.Equal("Name already exists.", Message(objBrowser, "lblErrMessage"))
        Dim drGroup As DataRow = Row("SELECT Labour_No, Tree_Id, Lib_Child_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strGroup)
        Assert.Equal(1, CInt(drGroup("Lib_Child_No")))

        SelectNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnAddLabour", "Add Labour")
        ' Unit 0 is rejected again, this time under lblErrMessage.
        objBrowser.Post(F & "imgbtnSaveLabour", "Save", F & "txtLabourName", strLabour, F & "ddlUnit", "0")
        Assert.Equal("Please Select Unit", Message(objBrowser, "lblErrMessage"))
        ' Labour_Rate later holds the posted tax-inclusive 840, not txtLabourRate 800. The
        ' employment type and the three categories are stored as posted: 2, 1, 3 and 5.
        objBrowser.Post(F & "imgbtnSaveLabour", "Save", F & "txtLabourName", strLabour, F & "ddlUnit", "1", F & "txtLabourRate", "800", F & "ddlTaxScheme", "2",
                        F & "hdfTaxAmount", "40", F & "hdfPriceIncludingtax", "840", F & "ddlEmploymentType", "2", F & "txtEOQ", "1", F & "ddlCategory1", "1",
                        F & "ddlCategory2", "3", F & "ddlCategory3", "5")
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblSuccessMessage"))
        Dim drLabour As DataRow = Row("SELECT * FROM Labour_Lib WHERE Labour_Name = @n", "@n", strLabour)
        Assert.Equal(CInt(drGroup("Labour_No")), CInt(drLabour("Parent")))
        Assert.Equal(840D, CDec(drLabour("Labour_Rate")))
        Assert.Equal(New Integer() {2, 1, 3, 5}, New Integer() {CInt(drLabour("Type_of_Emp")), CInt(drLabour("LCat1")), CInt(drLabour("LCat2")), CInt(drLabour("LCat3"))})

        ' Selecting the group first turns the just-saved labour back into a link. Labour nodes
        ' show their name followed by " - Nos".
        SelectNode(objBrowser, strGroup)
        SelectNode(objBrowser, strLabour & " - Nos")
        ' The form shows the posted rate with two decimals, 800.00, while the row holds 840.
        Assert.Contains("value=""800.00""", objBrowser.Body)
        ' 900 plus 45 is posted as 945, and 945 is what gets stored.
        objBrowser.Post(F & "imgbtnSaveLabour", "Save", F & "txtLabourRate", "900", F & "hdfPriceIncludingtax", "945", F & "hdfTaxAmount", "45")
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(945D, CDec(Row("SELECT Labour_Rate FROM Labour_Lib WHERE Labour_No = @n", "@n", drLabour("Labour_No"))(0)))

        SelectNode(objBrowser, strGroup)
        ' The group still holds the labour, so its delete is refused.
        objBrowser.Post(F & "imgbtnRemoveGroup", "Delete")
        Assert.Equal("There are groups or labours below this group. Cannot delete.", Message(objBrowser, "lblErrMessage"))
        ' The task number is the negated labour number, so labour 90 gives task -90. The reference
        ' row can then be found and removed below.
        Dim intTask As Integer = -CInt(drLabour("Labour_No"))
        Query("INSERT INTO Task_Lib_Labour (Lib_Task_No, Labour_No, Lib_No) VALUES (@t, @n, 1)", "@t", intTask, "@n", drLabour("Labour_No"))
        SelectNode(objBrowser, strLabour & " - Nos")
        objBrowser.Post(F & "imgbtnRemoveLabour", "Delete")
        Assert.Equal("This labour is being used elsewhere. Cannot delete.", Message(objBrowser, "lblErrMessage"))
        ' Once the reference is gone, the same delete succeeds.
        Query("DELETE FROM Task_Lib_Labour WHERE Lib_Task_No = @t", "@t", intTask)
        objBrowser.Post(F & "imgbtnRemoveLabour", "Delete")
        Assert.Equal("Record deleted successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(0, Query("SELECT Labour_No FROM Labour_Lib WHERE Labour_No = @n", "@n", drLabour("Labour_No")).Rows.Count)
    End Sub

    <Fact>
    Public Sub LabourFoundBySearchIsCutAndPastedIntoAnotherGroup()
        Dim strTo As String = Unique("Painters")
        Dim strLabour As String = Unique("Spray painter")
        For Each strName As String In {strTo, strLabour}
            ' Both rows are inserted at the top level. The If gives the target group Lib_Child_No
            ' 1 and the labour 0.
            Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Lib_Child_No, Unit_No) VALUES (1, @n, @g, 1)", "@n", strName, "@g", If(strName = strTo, 1, 0))
            Query("UPDATE Labour_Lib SET Tree_Id = CONCAT('1.', Labour_No, '.') WHERE Labour_Name = @n", "@n", strName)
        Next
        Dim drLabour As DataRow = Row("SELECT Labour_No, Tree_Id FROM Labour_Lib WHERE Labour_Name = @n", "@n", strLabour)
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/LabourLibrary.aspx")
        ' The labour is picked by search rather than through the tree, and is then cut.
        Search(objBrowser, "SearchLabourPopUp", CInt(drLabour("Labour_No")), strLabour)
        Assert.Contains("value=""" & strLabour & """", objBrowser.Body)
        objBrowser.Post(F & "imgbtnCutTreeNode.x", "1", F & "imgbtnCutTreeNode.y", "1")
        SelectNode(objBrowser, strTo)
        objBrowser.Post(F & "imgbtnPasteTreeNode.x", "1", F & "imgbtnPasteTreeNode.y", "1")
        Assert.Equal("Data Moved Successfully", Message(objBrowser, "lblSuccessMessage"))
        Dim drTo As DataRow = Row("SELECT Labour_No, Tree_Id FROM Labour_Lib WHERE Labour_Name = @n", "@n", strTo)
        ' The labour's Tree_Id now starts with the target group's Tree_Id.
        Assert.Equal(drTo("Tree_Id").ToString() & drLabour("Labour_No").ToString() & ".", Row("SELECT Tree_Id FROM Labour_Lib WHERE Labour_No = @n", "@n", drLabour("Labour_No"))(0))
    End Sub

    <Fact>
    Public Sub LabourGroupIsPrintedAndTheLibraryExportedToExcel()
        Dim strGroup As String = Unique("Fitters")
        Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Lib_Child_No) VALUES (1, @n, 1)", "@n", strGroup)
        Query("UPDATE Labour_Lib SET Tree_Id = CONCAT('1.', Labour_No, '.') WHERE Labour_Name = @n", "@n", strGroup)
        ' The Tree_Id is read back after the update so it can be compared with the printed report
        ' URL.
        Dim strTree As String = Row("SELECT Tree_Id FROM Labour_Lib WHERE Labour_Name = @n", "@n", strGroup)(0).ToString()
        Dim objBrowser As Browser = OpenLibrary("Master%20Library/LabourLibrary.aspx")
        SelectNode(objBrowser, strGroup)
        objBrowser.Post(F & "imgbtnPrint", "Print")
        Assert.Contains("window.open('../ReportPages/ViewReport.aspx?Lib_No=1&FileName=LabourLibrary&Tree_Id=" & HttpUtility.UrlEncode(strTree) & "'", objBrowser.Body)
        objBrowser.PostBack(F & "btnexcel", "")
        Assert.True(IO.File.Exists(ExcelFile(objBrowser)))
    End Sub

    <Fact>
    Public Sub LabourMandatoryFieldSettingsAreReadAndSavedByThePageMethods()
        Dim objBrowser As Browser = EnterModule()
        Dim strUrl As String = "Master%20Library/LabourLibrary.aspx/"
        ' Page methods are called as JSON posts to page.aspx/MethodName.
        Assert.Contains("Labour Library", PostJson(objBrowser, strUrl & "GetPageList", "{}"))
        ' The current flag is read first and its opposite is saved, so the value changes whichever
        ' way it started: true posts false.
        Dim blnWas As Boolean = Query("SELECT CId FROM Page_Control_Setting WHERE CId = 6 AND GUID = 1 AND IsMandatory = 1").Rows.Count = 1
        Assert.Contains("true", PostJson(objBrowser, strUrl & "SaveControls", "{""objControls"":{""PageControls"":[{""CId"":6,""IsMandatory"":" & (Not blnWas).ToString().ToLower() & "}]}}"))
        ' The control list for the page number given must include txtEOQ.
        Dim strList As String = PostJson(objBrowser, strUrl & "GetControlsList", "{""PageNo"":""4""}")
        Assert.Contains("txtEOQ", strList)
        ' The stored flag must now be the flipped value.
        Assert.Equal(Not blnWas, CBool(Query("SELECT IsMandatory FROM Page_Control_Setting WHERE CId = 6 AND GUID = 1").Rows(0)(0)))
    End Sub

    ' ------------------------------------------------------------------ UpdateLibraryRate, MergeDuplicates, library copy

    <Fact>
    Public Sub LabourRatesOfARateListAreListedAppliedPrintedAndReset()
        Dim strLabour As String = Unique("Bar bender")
        Dim strList As String = Unique("Contract rates")
        ' The library rate starts at 500.
        Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Labour_Rate, Unit_No) VALUES (1, @n, 500, 1)", "@n", strLabour)
        Dim intLabour As Integer = CInt(Row("SELECT Labour_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strLabour)(0))
        Query("UPDATE Labour_Lib SET Tree_Id = CONCAT('1.', Labour_No, '.') WHERE Labour_No = @n", "@n", intLabour)
        Query("INSERT INTO Rate_List (RM_Name, Lib_No, Item_Type) VALUES (@n, 1, 1)", "@n", strList)
        Dim intList As Integer = CInt(Row("SELECT RM_Id FROM Rate_List WHERE RM_Name = @n", "@n", strList)(0))
        ' Rates from 20, 10, 2 and 60 days back are 610, 580, 600 and 700.
        For Each objRate As Object() In {New Object() {-20, 610D}, New Object() {-10, 580D}, New Object() {-2, 600D}, New Object() {-60, 700D}}
            Query("INSERT INTO Rate_List_Detail (RM_Id, Item_No, Rate_Date, Net_Rate) VALUES (@l, @n, @d, @r)", "@l", intList, "@n", intLabour,
                  "@d", DateTime.Today.AddDays(CInt(objRate(0))), "@r", objRate(1))
        Next

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Tools/UpdateLibraryRate.aspx")
        ' Library 1 is chosen, then the radio list set to 1, before the labour node can be picked.
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "1")
        objBrowser.PostBack(F & "rbtnLibrary$1", "", F & "rbtnLibrary", "1")
        SelectNode(objBrowser, strLabour & " - Nos")
        ' The rate list and update option 3 are posted in one postback, then Refresh builds the
        ' grid.
        objBrowser.PostBack(F & "ddlUpdateRate", "", F & "ddlRateList", intList.ToString(), F & "ddlUpdateRate", "3")
        objBrowser.Post(F & "imgbtnRefresh", "Refresh")
        ' Captures from the labour's label to the end of its row. Singleline lets . cross lines,
        ' and the lazy .*? stops at the first </tr>.
        Dim strRow As String = Regex.Match(objBrowser.Body, ">" & Regex.Escape(strLabour) & "</span>.*?</tr>", RegexOptions.Singleline).Value
        ' Latest, lowest, highest (the 700 is older than the 31 days shown), library rate; the lowest is proposed.
        Assert.Matches("(?s)>600\.0*<.*>580\.0*<.*>610\.0*<.*>500\.0*<.*value=""580\.0*""", strRow)
        ' The grid's field name is read from the row. Posting it empty leaves the library rate at
        ' 500.
        objBrowser.Post(F & "imgbtnUpdate", "Update", Regex.Match(strRow, "name=""([^""]*txtSelectedRate)""").Groups(1).Value, "")
        Assert.Equal(500D, CDec(Row("SELECT Labour_Rate FROM Labour_Lib WHERE Labour_No = @n", "@n", intLabour)(0)))
        strRow = Regex.Match(objBrowser.Body, ">" & Regex.Escape(strLabour) & "</span>.*?</tr>", RegexOptions.Singleline).Value
        ' Posting 590 in the same field saves it as the library rate.
        objBrowser.Post(F & "imgbtnUpdate", "Update", Regex.Match(strRow, "name=""([^""]*txtSelectedRate)""").Groups(1).Value, "590")
        Assert.Contains("text:'Record saved successfully!'", objBrowser.Body)
        Assert.Equal(590D, CDec(Row("SELECT Labour_Rate FROM Labour_Lib WHERE Labour_No = @n", "@n", intLabour)(0)))

        objBrowser.Post(F & "imgbtnPrint", "Print")
        Assert.Contains("window.open('../ReportViewer.aspx?FileName=Labour_Rate&", objBrowser.Body)
        Assert.Contains("&RateList_Name=" & HttpUtility.UrlEncode(strList) & "&", objBrowser.Body)
        ' Print writes a MatLab_Lib_Rate row for the user. It holds library rate 590 and selected
        ' rate 580, the proposed lowest.
        Dim drPrinted As DataRow = Row("SELECT Library_Rate, Selected_Rate FROM MatLab_Lib_Rate WHERE Item_No = @n AND User_Name = 'engineer'", "@n", intLabour)
        Assert.Equal({590D, 580D}, {CDec(drPrinted(0)), CDec(drPrinted(1))})
        ' Refresh lists the rates of a new date range: the 700 of 60 days ago is now the highest.
        objBrowser.Post(F & "txtFromRate", DateTime.Today.AddDays(-90).ToString("dd/MM/yyyy"), F & "imgbtnRefresh", "Refresh")
        Assert.Matches("(?s)>600\.0*<.*>580\.0*<.*>700\.0*<", Regex.Match(objBrowser.Body, ">" & Regex.Escape(strLabour) & "</span>.*?</tr>", RegexOptions.Singleline).Value)
        ' Reset returns the tree to All and empties the rate grid.
        objBrowser.Post(F & "imgbtnReset", "Reset")
        Assert.Contains(">All</span>", objBrowser.Body)
        Assert.DoesNotContain("txtSelectedRate", objBrowser.Body)
    End Sub

    <Fact>
    Public Sub ARateSearchPickSelectsTheMaterialFoundNotItsGroup()
        Dim strGroup As String = Unique("Rate group"), strMaterial As String = Unique("Rate sand")
        ' A group and a child under it are inserted. The IF builds 1.<no>. for the top level and
        ' 1.<parent>.<no>. for the child, so group 80 and child 81 give 1.80.81.
        Query("INSERT INTO Material_Library (Lib_No, Material_Name, Lib_childpresent, Unit_Technical) VALUES (1, @n, 1, 1)", "@n", strGroup)
        Query("INSERT INTO Material_Library (Lib_No, Material_Name, Parent_No, Unit_Technical) SELECT 1, @m, Material_No, 1 FROM Material_Library WHERE Material_Name = @n", "@n", strGroup, "@m", strMaterial)
        Query("UPDATE Material_Library SET Tree_Id = IF(Parent_No = 0, CONCAT('1.', Material_No, '.'), CONCAT('1.', Parent_No, '.', Material_No, '.')) WHERE Material_Name IN (@n, @m)", "@n", strGroup, "@m", strMaterial)
        Dim drMaterial As DataRow = Row("SELECT Material_No, Tree_Id FROM Material_Library WHERE Material_Name = @n", "@n", strMaterial)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Tools/UpdateLibraryRate.aspx")
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "1")
        Search(objBrowser, "SearchMaterialPopUp", CInt(drMaterial(0)), strMaterial)
        ' hdNodeSelected must hold the material's own Tree_Id, not its group's.
        Assert.Equal(drMaterial(1).ToString(), Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_hdNodeSelected""[^>]*value=""([^""]*)""").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub DuplicateLabourIsMergedIntoTheOtherAndItsUsesMoveWithIt()
        Dim strKeep As String = Unique("Carpenter")
        Dim strDuplicate As String = Unique("Carpenter dup")
        For Each strName As String In {strKeep, strDuplicate}
            Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Unit_No) VALUES (1, @n, 1)", "@n", strName)
        Next
        Dim intKeep As Integer = CInt(Row("SELECT Labour_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strKeep)(0))
        Dim intDuplicate As Integer = CInt(Row("SELECT Labour_No FROM Labour_Lib WHERE Labour_Name = @n", "@n", strDuplicate)(0))
        ' A task row on the duplicate, used to check that uses move to the kept labour.
        Query("INSERT INTO Task_Lib_Labour (Lib_Task_No, Labour_No, Lib_No) VALUES (@t, @n, 1)", "@t", -intDuplicate, "@n", intDuplicate)

        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/MergeDuplicates.aspx")
        ' The search posts library 1 and type 2, and the page renders the two trees.
        objBrowser.PostBack(F & "lnkbtnsearch", "", F & "ddlLibrary", "1", F & "ddltype", "2")
        ' The duplicate is clicked through the first link with its text. The kept labour's link is
        ' taken only from the tree whose target matches tvw1.
        SelectNode(objBrowser, strDuplicate & " - Nos")
        Dim arrKeep As String() = NodeLink(objBrowser, strKeep & " - Nos", "tvw1[^&]*")
        ' Merging with only one side chosen is refused.
        objBrowser.PostBack(F & "btnlnkmerge", "")
        Assert.Contains("Please select Labour at Both Side", objBrowser.Body)
        objBrowser.PostBack(arrKeep(0), arrKeep(1))
        objBrowser.PostBack(F & "btnlnkmerge", "")
        Assert.Contains("Labour Merge Successful..", objBrowser.Body)
        Assert.DoesNotContain(">" & HttpUtility.HtmlEncode(strDuplicate & " - Nos") & "<", objBrowser.Body)
        Assert.Equal(0, Query("SELECT Labour_No FROM Labour_Lib WHERE Labour_No = @n", "@n", intDuplicate).Rows.Count)
        ' The task row now points at the kept labour.
        Assert.Equal(intKeep, CInt(Row("SELECT Labour_No FROM Task_Lib_Labour WHERE Lib_Task_No = @t", "@t", -intDuplicate)(0)))
        ' The test's own reference row is removed.
        Query("DELETE FROM Task_Lib_Labour WHERE Lib_Task_No = @t", "@t", -intDuplicate)
    End Sub

    <Fact>
    Public Sub ACopiedLibraryTakesTheLabourAndEquipmentTrees()
        Dim strLib As String = Unique("Copy source")
        ' LAST_INSERT_ID in the same batch returns the new Lib_No.
        Dim intLib As Integer = CInt(Query("INSERT INTO Library_Master (Lib_Name, GUID) VALUES (@n, 1); SELECT LAST_INSERT_ID()", "@n", strLib).Rows(0)(0))
        Try
            Query("INSERT INTO Unit_Lib (Unit_Name, Lib_No, Master_No) VALUES ('Day', @l, 0)", "@l", intLib)
            Dim intUnit As Integer = CInt(Row("SELECT Unit_No FROM Unit_Lib WHERE Lib_No = @l", "@l", intLib)(0))
            ' The group starts with an empty Tree_Id. The child is added by INSERT...SELECT,
            ' taking the only row of that library, the group, as its Parent.
            Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Lib_Child_No, Tree_Id) VALUES (@l, 'Welders', 1, '')", "@l", intLib)
            Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Parent, Unit_No, Labour_Rate) SELECT @l, 'Welder', Labour_No, @u, 700 FROM Labour_Lib WHERE Lib_No = @l", "@l", intLib, "@u", intUnit)
            ' Builds <lib>.<no>. for the group and <lib>.<parent>.<no>. for the child.
            Query("UPDATE Labour_Lib SET Tree_Id = IF(Parent = 0, CONCAT(@l, '.', Labour_No, '.'), CONCAT(@l, '.', Parent, '.', Labour_No, '.')) WHERE Lib_No = @l", "@l", intLib)
            Query("INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Unit_No, Hired_Cost, Tree_Id) VALUES (@l, 'Generator', @u, 1500, '')", "@l", intLib, "@u", intUnit)
            Query("UPDATE Equipment_Lib SET Tree_Id = CONCAT(@l, '.', Equip_No, '.') WHERE Lib_No = @l", "@l", intLib)

            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open("Master%20Library/LibraryManager.aspx")
            ' The copy is named after the source with "c" appended.
            objBrowser.Post(F & "btnCopy", "Copy", F & "ddlLibrary", intLib.ToString(), F & "txtNewLibrary", strLib & "c")
            Assert.Contains("text:'Library Copied successfully'", objBrowser.Body)
            Dim intNew As Integer = CInt(Row("SELECT Lib_No FROM Library_Master WHERE Lib_Name = @n", "@n", strLib & "c")(0))
            Dim drGroup As DataRow = Row("SELECT Labour_No, Tree_Id FROM Labour_Lib WHERE Lib_No = @l AND Labour_Name = 'Welders'", "@l", intNew)
            Dim drLabour As DataRow = Row("SELECT l.Labour_No, l.Parent, l.Tree_Id, l.Labour_Rate, u.Unit_Name, u.Lib_No FROM Labour_Lib l JOIN Unit_Lib u ON u.Unit_No = l.Unit_No WHERE l.Lib_No = @l AND l.Labour_Name = 'Welder'", "@l", intNew)
            Assert.Equal(CInt(drGroup("Labour_No")), CInt(drLabour("Parent")))
            Assert.Equal(drGroup("Tree_Id").ToString() & drLabour("Labour_No").ToString() & ".", drLabour("Tree_Id"))
            ' The copied labour's unit is a Unit_Lib row named Day belonging to the new library,
            ' and its rate 700 is carried over.
            Assert.Equal({"Day", intNew.ToString(), "700"}, {drLabour("Unit_Name").ToString(), drLabour("Lib_No").ToString(), CInt(drLabour("Labour_Rate")).ToString()})
            Dim drEquipment As DataRow = Row("SELECT Equip_No, Tree_Id, Hired_Cost FROM Equipment_Lib WHERE Lib_No = @l AND Equip_Name = 'Generator'", "@l", intNew)
            ' The equipment Tree_Id is rebuilt with the new library number, and Hired_Cost 1500 is
            ' kept.
            Assert.Equal(intNew & "." & drEquipment("Equip_No").ToString() & ".", drEquipment("Tree_Id"))
            Assert.Equal(1500D, CDec(drEquipment("Hired_Cost")))
        Finally
            ' Deletes, by join, the rows of every library whose name starts with strLib, which
            ' covers both the source and the copy. Library_Master goes last because these joins
            ' need its rows.
            For Each strTable As String In {"Labour_Lib", "Equipment_Lib", "Labour_Category", "Unit_Lib"}
                Query("DELETE t FROM " & strTable & " t JOIN Library_Master l ON l.Lib_No = t.Lib_No WHERE l.Lib_Name LIKE @n", "@n", strLib & "%")
            Next
            Query("DELETE FROM Library_Master WHERE Lib_Name LIKE @n", "@n", strLib & "%")
        End Try
    End Sub

End Class
