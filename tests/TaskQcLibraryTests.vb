Imports System.Data
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The task library (Master Library/TaskLibrary.aspx) and the quality-check library (QualityCheckLibrary.aspx),
''' driven as a browser does, entering behind the licence check; library 1 of the seed's organisation.
''' </summary>
Public Class TaskQcLibraryTests

    ''' <summary>
    ''' UniqueID of the page's own tree: the postback target for selecting and toggling nodes, and,
    ''' turned into its client id by NodePath, the key for finding nodes in the body.
    ''' </summary>
    Private Const Tvw As String = "ctl00$contentMain$tvw$tvHighriseEngineering"
    ''' <summary>
    ''' The second tree, from which materials, labour, equipment and checks are picked for the
    ''' selected task.
    ''' </summary>
    Private Const LibTree As String = "ctl00$contentMain$tvwTaskLibrary$tvHighriseEngineering"
    ''' <summary>
    ''' Prefix of the posted names of controls in the page's content area.
    ''' </summary>
    Private Const P As String = "ctl00$contentMain$"
    ''' <summary>
    ''' Set per instance, and xUnit builds a new instance for each test, so each test's names carry
    ''' their own tag. Substring(8) drops the slowest-changing leading digits of the tick count; an
    ''' 18-digit count keeps its last 10 digits. TaskRow and the QC queries find rows by name, so
    ''' the tag keeps them apart from rows left by other runs.
    ''' </summary>
    Private ReadOnly strTag As String = DateTime.Now.Ticks.ToString().Substring(8)

    ''' <summary>The postback path ("0_1_0") of the node of a tree whose text starts with strText.</summary>
    Private Shared Function NodePath(ByVal objBrowser As Browser, ByVal strTree As String, ByVal strText As String) As String
        ' The tree's UniqueID becomes its client id ($ to _), and each node's text element has the
        ' id "<tree id>_<path>_txt". The first element in page order whose text starts with
        ' strText wins, so a name that begins another node's name can match that node; the
        ' captured path, such as "0_1_0", is what the tree's postbacks take. A missing node fails
        ' the test at once.
        Dim strId As String = strTree.Replace("ctl00$contentMain$", "ctl00_contentMain_").Replace("$", "_")
        Dim objMatch As Match = Regex.Match(objBrowser.Body, "id=""" & strId & "_([0-9_]+)_txt""[^>]*>" & Regex.Escape(strText))
        Assert.True(objMatch.Success, "no node " & strText)
        Return objMatch.Groups(1).Value
    End Function

    Private Shared Sub SelectNode(ByVal objBrowser As Browser, ByVal strTree As String, ByVal strText As String)
        ' "sel|" plus the path is the event argument for choosing a node; the server then fills
        ' the page's fields from the chosen row.
        objBrowser.PostBack(strTree, "sel|" & NodePath(objBrowser, strTree, strText))
    End Sub

    ''' <summary>Opens the node (a node a rebuild left marked open but empty takes a second click).</summary>
    Private Shared Sub ExpandNode(ByVal objBrowser As Browser, ByVal strTree As String, ByVal strText As String)
        ' "ec|" plus the path toggles the node. The first child of an open node has the path plus
        ' "_0", so if that element is not in the reply the toggle is sent once more; a node with
        ' no children therefore gets two toggles.
        Dim strPath As String = NodePath(objBrowser, strTree, strText)
        objBrowser.PostBack(strTree, "ec|" & strPath)
        If Not objBrowser.Body.Contains("_" & strPath & "_0_txt""") Then objBrowser.PostBack(strTree, "ec|" & strPath)
    End Sub

    Private Shared Function Message(ByVal objBrowser As Browser, ByVal strId As String) As String
        ' Text of the label with client id ctl00_contentMain_ plus strId, up to the first '<', not
        ' HTML-decoded; an absent label gives an empty string.
        Return Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strId & """>([^<]*)").Groups(1).Value
    End Function

    Private Shared Function TaskRow(ByVal strName As String) As DataRow
        ' First row with exactly that name, or Nothing when there is none; callers rely on the tag
        ' to keep names unique.
        Dim dt As DataTable = Query("SELECT * FROM Task_Lib WHERE Task_Name = @n", "@n", strName)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
    End Function

    ''' <summary>The task library page with library 1 picked and a new top-level group.</summary>
    Private Function TaskLibraryWithGroup(ByVal strGroup As String) As Browser
        ' The library is chosen with the dropdown as postback target; New Group then opens the
        ' group form and Save stores the name. The browser is returned on the reply to Save, so
        ' callers can read its message at once.
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/TaskLibrary.aspx")
        objBrowser.PostBack(P & "ddlLibrary", "", P & "ddlLibrary", "1")
        objBrowser.Post(P & "imgbtnAddNewGroup", "New Group")
        objBrowser.Post(P & "txtGroupName", strGroup, P & "imgbtnAddGroup", "Save")
        Return objBrowser
    End Function

    ''' <summary>Adds a task of unit "Cum" to the group through the page (selects the group, New Task, Save).</summary>
    Private Sub AddTask(ByVal objBrowser As Browser, ByVal strGroup As String, ByVal strTask As String)
        ' The constructor makes sure unit 'Cum' exists in library 1; its generated number is read
        ' back and posted as the dropdown value. Only unit and minimum quantity 2 are posted, no
        ' category.
        Dim intUnit As Integer = CInt(Query("SELECT Unit_No FROM Unit_Lib WHERE Lib_No = 1 AND Unit_Name = 'Cum'; ").Rows(0)(0))
        SelectNode(objBrowser, Tvw, strGroup)
        objBrowser.Post(P & "imgbtnAddNew", "New Task")
        objBrowser.Post(P & "txtTaskName", strTask, P & "ddlUnit", intUnit.ToString(), P & "txtMinQty", "2", P & "imgbtnAdd", "Save")
    End Sub

    Public Sub New()
        ' The business layer gets the tests' connection string so its data-access classes, called
        ' directly in RebuildPrintAndExcelExport, reach the same database. The unit insert runs
        ' only when library 1 has no 'Cum' row, so repeated constructions add it once.
        BusinessLogicLayer.DBConnectionBL.SetConnectionString = Entry.ConnectionString
        Query("INSERT INTO Unit_Lib (Unit_Name, Lib_No, Created_By) SELECT 'Cum', 1, 'tests' FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM Unit_Lib WHERE Lib_No = 1 AND Unit_Name = 'Cum')")
    End Sub

    <Fact>
    Public Sub QcGroupsAndChecksAreAddedEditedAndDeleted()
        ' On this page saves and refusals both report in lblMessage; the group is found afterwards
        ' as QC_Type_Id 1 with parent 0.
        Dim strGroup As String = "Concrete QC " & strTag, strCheck As String = "Slump test " & strTag
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/QualityCheckLibrary.aspx")
        objBrowser.Post(P & "imgbtnNewGroup", "New Group")
        objBrowser.Post(P & "txtGroupName", strGroup, P & "imgbtnSaveGroup", "Save")
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblMessage"))
        Dim intGroup As Integer = CInt(Query("SELECT QC_Lib_Id FROM QC_Lib WHERE QC_Name = @n AND QC_Type_Id = 1 AND GUID = 1 AND QC_Parent_No = 0", "@n", strGroup).Rows(0)(0))

        ' The check is created under the selected group. Saving a second check of the same name is
        ' refused and leaves a single type-0 row holding the first save's document and
        ' description.
        SelectNode(objBrowser, Tvw, strGroup)
        objBrowser.Post(P & "imgbtnNewQC", "New Quality Check")
        objBrowser.Post(P & "txtName", strCheck, P & "txtDocument", "IS 1199", P & "txtDescription", "Cone slump", P & "imgbtnSaveQC", "Save")
        objBrowser.Post(P & "imgbtnNewQC", "New Quality Check")
        objBrowser.Post(P & "txtName", strCheck, P & "imgbtnSaveQC", "Save")
        Assert.Equal("Name already exists.", Message(objBrowser, "lblMessage"))
        Dim dtCheck As DataTable = Query("SELECT QC_Lib_Id, QC_Desc, QC_Doc_Id FROM QC_Lib WHERE QC_Name = @n AND QC_Parent_No = @g AND QC_Type_Id = 0", "@n", strCheck, "@g", intGroup)
        Assert.Equal(1, dtCheck.Rows.Count)
        Assert.Equal("IS 1199", dtCheck.Rows(0)("QC_Doc_Id"))

        ' The check's node is only in the page while its group is open, so the group is expanded
        ' before each selection of the check.
        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, strCheck)
        ' A textarea's content is rendered after a newline. The body is brought to CRLF: LF
        ' becomes CRLF, which turns an existing CRLF into CR CR LF, and the doubled CR is then
        ' collapsed, so "\r\n" and "\n" both end as "\r\n" before the compare.
        Assert.Contains(">" & vbCrLf & "Cone slump</textarea>", objBrowser.Body.Replace(vbLf, vbCrLf).Replace(vbCr & vbCr, vbCr))
        objBrowser.Post(P & "txtDescription", "Cone slump, 75-100 mm", P & "imgbtnSaveQC", "Save")
        Assert.Equal("Cone slump, 75-100 mm", Query("SELECT QC_Desc FROM QC_Lib WHERE QC_Lib_Id = @id", "@id", dtCheck.Rows(0)("QC_Lib_Id")).Rows(0)(0))

        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, strCheck)
        ' The check goes first; the group, then empty, can be removed, and neither id is left in
        ' QC_Lib.
        objBrowser.Post(P & "imgbtnRemoveQC", "Remove")
        Assert.Equal("Record deleted successfully!", Message(objBrowser, "lblMessage"))
        SelectNode(objBrowser, Tvw, strGroup)
        objBrowser.Post(P & "imgbtnRemoveGroup", "Remove")
        Assert.Equal(0, Query("SELECT QC_Lib_Id FROM QC_Lib WHERE QC_Lib_Id IN (@g, @c)", "@g", intGroup, "@c", dtCheck.Rows(0)("QC_Lib_Id")).Rows.Count)
    End Sub

    <Fact>
    Public Sub QcGroupHoldingChecksIsNotDeletedWhenClosed()
        Dim strGroup As String = "Steel QC " & strTag
        ' A group and a check under it are inserted directly. Removing the group is refused with
        ' the page's message, and its row stays.
        Dim intGroup As Integer = CInt(Query("INSERT INTO QC_Lib (GUID, QC_Parent_No, QC_Type_Id, QC_Name) VALUES (1, 0, 1, @n); SELECT LAST_INSERT_ID()", "@n", strGroup).Rows(0)(0))
        Query("INSERT INTO QC_Lib (GUID, QC_Parent_No, QC_Type_Id, QC_Name) VALUES (1, @g, 0, @n)", "@g", intGroup, "@n", "Bend test " & strTag)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/QualityCheckLibrary.aspx")
        SelectNode(objBrowser, Tvw, strGroup)
        objBrowser.Post(P & "imgbtnRemoveGroup", "Remove")
        Assert.Contains("There groups or checks defined below this group. Cannot delete.", Message(objBrowser, "lblMessage"))
        Assert.Equal(1, Query("SELECT QC_Lib_Id FROM QC_Lib WHERE QC_Lib_Id = @g", "@g", intGroup).Rows.Count)
    End Sub

    <Fact>
    Public Sub GroupsAndTasksAreAddedEditedAndDeleted()
        Dim strGroup As String = "Masonry " & strTag, strTask As String = "Brick wall " & strTag
        Dim objBrowser As Browser = TaskLibraryWithGroup(strGroup)
        ' Saves report in lblSuccessMessage and most refusals in lblErrorMessage, but a duplicate
        ' group name is reported in lblSuccessMessage.
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblSuccessMessage"))
        objBrowser.Post(P & "imgbtnAddNewGroup", "New Group")
        objBrowser.Post(P & "txtGroupName", strGroup, P & "imgbtnAddGroup", "Save")
        Assert.Equal("Name already exists.", Message(objBrowser, "lblSuccessMessage"))
        Dim objGroup As DataRow = TaskRow(strGroup)
        ' A group saved through the page is a Task_Type 31 row whose Tree_Id is "1." plus its own
        ' key and a dot; key 812 gives "1.812.".
        Assert.Equal(31, CInt(objGroup("Task_Type")))
        Assert.Equal("1." & objGroup("Lib_Task_No").ToString() & ".", objGroup("Tree_Id"))

        ' Category 1 through the page's own add-category panel; a task without a unit is refused.
        SelectNode(objBrowser, Tvw, strGroup)
        ' The category is added through the panel that "+" opens, then looked up by name as
        ' Cat_Type_Id 1 in library 1. Saving with no unit chosen shows the prompt and stores no
        ' row.
        objBrowser.Post(P & "imgbtnAddNew", "New Task")
        objBrowser.Post(P & "btnAddCat", "+")
        objBrowser.Post(P & "txtCategory", "Walls " & strTag, P & "btnaddcategory", "Add")
        Dim intCategory As Integer = CInt(Query("SELECT Category_Code FROM Task_Category WHERE Category_Name = @n AND Lib_No = 1 AND Cat_Type_Id = 1", "@n", "Walls " & strTag).Rows(0)(0))
        objBrowser.Post(P & "txtTaskName", strTask, P & "imgbtnAdd", "Save")
        Assert.Contains("Please Select Unit.", objBrowser.Body)
        Assert.Null(TaskRow(strTask))
        Dim intUnit As Integer = CInt(Query("SELECT Unit_No FROM Unit_Lib WHERE Lib_No = 1 AND Unit_Name = 'Cum'").Rows(0)(0))
        ' The full save makes a Task_Type 4 row under the group, holding unit, category and
        ' specification, with a Tree_Id that extends the group's: group "1.812." and task 813 give
        ' "1.812.813.".
        objBrowser.Post(P & "txtTaskName", strTask, P & "ddlUnit", intUnit.ToString(), P & "ddlCategory1", intCategory.ToString(), P & "txtMinQty", "2",
                        P & "txtspecificationdetails", "230 mm", P & "imgbtnAdd", "Save")
        Dim objTask As DataRow = TaskRow(strTask)
        Assert.Equal(4, CInt(objTask("Task_Type")))
        Assert.Equal(objGroup("Lib_Task_No"), objTask("Lib_Parent_No"))
        Assert.Equal(intUnit, CInt(objTask("Unit_No")))
        Assert.Equal(intCategory, CInt(objTask("Category_Code")))
        Assert.Equal("230 mm", objTask("Specification"))
        Assert.Equal(objGroup("Tree_Id").ToString() & objTask("Lib_Task_No").ToString() & ".", objTask("Tree_Id"))

        ' The task is edited by selecting it and saving a new name and minimum quantity; the row
        ' is then found only by its new name. After another expand it is selected by the new name
        ' and removed.
        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, strTask)
        Assert.Contains("value=""" & strTask & """", objBrowser.Body)
        objBrowser.Post(P & "txtTaskName", strTask & " 2", P & "txtMinQty", "3", P & "imgbtnAdd", "Save")
        Assert.Equal("Record modified successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(3D, CDec(TaskRow(strTask & " 2")("Minimum_Qty")))

        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, strTask & " 2")
        objBrowser.Post(P & "imgbtnRemove", "Remove")
        Assert.Null(TaskRow(strTask & " 2"))
    End Sub

    <Fact>
    Public Sub GroupHoldingTasksIsNotDeletedWhenClosed()
        Dim strGroup As String = "Plaster " & strTag
        Dim objBrowser As Browser = TaskLibraryWithGroup(strGroup)
        ' A task added through the page under the group makes removing the group fail with the
        ' error label's message, and the group row stays.
        AddTask(objBrowser, strGroup, "Ceiling plaster " & strTag)
        SelectNode(objBrowser, Tvw, strGroup)
        objBrowser.Post(P & "imgbtnRemoveGroup", "Remove")
        Assert.Contains("There are task or groups defined below this group. Cannot delete.", Message(objBrowser, "lblErrorMessage"))
        Assert.NotNull(TaskRow(strGroup))
    End Sub

    <Fact>
    Public Sub RequirementsAreLinkedChangedAndRemoved()
        Dim strGroup As String = "Walls " & strTag, strTask As String = "Block wall " & strTag, strMaterial As String = "Block " & strTag
        ' Library rows of each kind are inserted directly in library 1 (the check under GUID 1),
        ' each tagged so NodePath finds the row made here in the picking tree.
        Dim intMaterial As Integer = CInt(Query("INSERT INTO Material_Library (Lib_No, Material_Name, Lib_childpresent) VALUES (1, @n, 0); SELECT LAST_INSERT_ID()", "@n", strMaterial).Rows(0)(0))
        Dim intLabour As Integer = CInt(Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name) VALUES (1, @n); SELECT LAST_INSERT_ID()", "@n", "Mason " & strTag).Rows(0)(0))
        Dim intQC As Integer = CInt(Query("INSERT INTO QC_Lib (GUID, QC_Name) VALUES (1, @n); SELECT LAST_INSERT_ID()", "@n", "Plumb check " & strTag).Rows(0)(0))
        Dim intEquipment As Integer = CInt(Query("INSERT INTO Equipment_Lib (Lib_No, Equip_Name) VALUES (1, @n); SELECT LAST_INSERT_ID()", "@n", "Mixer " & strTag).Rows(0)(0))
        Dim objBrowser As Browser = TaskLibraryWithGroup(strGroup)
        AddTask(objBrowser, strGroup, strTask)
        ' The task's key is read back to check each link table for that task.
        Dim intTask As Integer = CInt(TaskRow(strTask)("Lib_Task_No"))
        ExpandNode(objBrowser, Tvw, strGroup)

        ' Materials: nothing picked is refused, then the picked material is linked with its quantity, once only.
        SelectNode(objBrowser, Tvw, "Materials")
        ' The task's "Materials" node puts the page in material mode: Add with nothing picked in
        ' the library tree is refused, and after the material is picked Add stores a link with
        ' quantity 3.5 per unit volume.
        objBrowser.Post(P & "txtQtyRed", "3.5", P & "ImageAddTask", "Add")
        Assert.Equal("Select Material ", Message(objBrowser, "lblErrorMessage"))
        SelectNode(objBrowser, LibTree, strMaterial)
        objBrowser.Post(P & "txtQtyRed", "3.5", P & "txtSpecification", "Solid", P & "ImageAddTask", "Add")
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(3.5D, CDec(Query("SELECT Qty_For_Unit_Volume FROM Task_Lib_Material WHERE Lib_Task_No = @t AND Material_No = @m", "@t", intTask, "@m", intMaterial).Rows(0)(0)))
        ' Picking the same material again and adding it, with a different quantity, is refused.
        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, "Materials")
        SelectNode(objBrowser, LibTree, strMaterial)
        objBrowser.Post(P & "txtQtyRed", "1", P & "ImageAddTask", "Add")
        Assert.Equal("The Material Already Exists", Message(objBrowser, "lblErrorMessage"))

        ' The linked material under the task: its quantity shows, is changed, and the link is removed.
        ExpandNode(objBrowser, Tvw, strGroup)
        ' Under the opened Materials node the linked material shows its quantity with four
        ' decimals ("3.5000"); saving 4.25 updates the link row, and imgbtnRemoveAll, sent as a
        ' plain postback, leaves no material link for the task.
        ExpandNode(objBrowser, Tvw, "Materials")
        SelectNode(objBrowser, Tvw, strMaterial)
        Assert.Contains("value=""3.5000""", objBrowser.Body)
        objBrowser.Post(P & "txtQtyRed", "4.25", P & "imgbtnSave", "Save")
        Assert.Equal(4.25D, CDec(Query("SELECT Qty_For_Unit_Volume FROM Task_Lib_Material WHERE Lib_Task_No = @t AND Material_No = @m", "@t", intTask, "@m", intMaterial).Rows(0)(0)))
        ExpandNode(objBrowser, Tvw, strGroup)
        ExpandNode(objBrowser, Tvw, "Materials")
        SelectNode(objBrowser, Tvw, strMaterial)
        objBrowser.PostBack(P & "imgbtnRemoveAll", "")
        Assert.Equal(0, Query("SELECT 1 FROM Task_Lib_Material WHERE Lib_Task_No = @t", "@t", intTask).Rows.Count)

        ' Labour, equipment and a quality check the same way.
        ExpandNode(objBrowser, Tvw, strGroup)
        ' Labour and equipment take the same pick-then-Add path into their own link tables; the
        ' check is added with ImageAddQC without a quantity, and then shows under the task's
        ' Quality Checks node.
        SelectNode(objBrowser, Tvw, "Labours")
        SelectNode(objBrowser, LibTree, "Mason " & strTag)
        objBrowser.Post(P & "txtQtyRed", "0.8", P & "ImageAddTask", "Add")
        Assert.Equal(0.8D, CDec(Query("SELECT Qty_For_Unit_Volume FROM Task_Lib_Labour WHERE Lib_Task_No = @t AND Labour_No = @l", "@t", intTask, "@l", intLabour).Rows(0)(0)))
        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, "Equipments")
        SelectNode(objBrowser, LibTree, "Mixer " & strTag)
        objBrowser.Post(P & "txtQtyRed", "0.3", P & "ImageAddTask", "Add")
        Assert.Equal(0.3D, CDec(Query("SELECT Qty_For_Unit_Volume FROM Task_Lib_Equipment WHERE Lib_Task_No = @t AND Equip_No = @e", "@t", intTask, "@e", intEquipment).Rows(0)(0)))
        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, "Quality Checks")
        SelectNode(objBrowser, LibTree, "Plumb check " & strTag)
        objBrowser.Post(P & "ImageAddQC", "Add Quality Check")
        Assert.Equal(1, Query("SELECT 1 FROM Task_Lib_QC WHERE Lib_Task_No = @t AND QC_Lib_Id = @q", "@t", intTask, "@q", intQC).Rows.Count)
        ExpandNode(objBrowser, Tvw, strGroup)
        ExpandNode(objBrowser, Tvw, "Quality Checks")
        Assert.Contains("Plumb check " & strTag, objBrowser.Body)
    End Sub

    <Fact>
    Public Sub TheSameLabourTwiceIsRefused()
        ' The library tree and Add post back partially (UpdatePanel1), as in a browser: Add takes the labour picked there.
        Dim strGroup As String = "Columns " & strTag, strTask As String = "Column " & strTag, strLabour As String = "Bar bender " & strTag
        ' Picking in the library tree and Add go as partial postbacks of UpdatePanel1, and Add
        ' links the labour picked in the postback before it. The second try with quantity 2 is
        ' refused, and the one link row still holds 1.5, so the refused add changed nothing.
        Dim intLabour As Integer = CInt(Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name) VALUES (1, @n); SELECT LAST_INSERT_ID()", "@n", strLabour).Rows(0)(0))
        Dim objBrowser As Browser = TaskLibraryWithGroup(strGroup)
        AddTask(objBrowser, strGroup, strTask)
        ExpandNode(objBrowser, Tvw, strGroup)
        SelectNode(objBrowser, Tvw, "Labours")
        objBrowser.AsyncPostBack(P & "UpdatePanel1", LibTree, "sel|" & NodePath(objBrowser, LibTree, strLabour))
        objBrowser.AsyncPostBack(P & "UpdatePanel1", P & "ImageAddTask", "", P & "txtQtyRed", "1.5")
        Assert.Equal("Record saved successfully!", Message(objBrowser, "lblSuccessMessage"))
        objBrowser.AsyncPostBack(P & "UpdatePanel1", LibTree, "sel|" & NodePath(objBrowser, LibTree, strLabour))
        objBrowser.AsyncPostBack(P & "UpdatePanel1", P & "ImageAddTask", "", P & "txtQtyRed", "2")
        Assert.Equal("The Labour Already Exists", Message(objBrowser, "lblErrorMessage"))
        Dim dtLinks As DataTable = Query("SELECT Qty_For_Unit_Volume FROM Task_Lib_Labour WHERE Lib_Task_No = @t AND Labour_No = @l", "@t", TaskRow(strTask)("Lib_Task_No"), "@l", intLabour)
        Assert.Equal(1, dtLinks.Rows.Count)
        Assert.Equal(1.5D, CDec(dtLinks.Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub CutCopyAndPasteMoveAndCopyGroupsWithTheirTasks()
        ' Three groups and one task in From; a link to check 1 is inserted directly so the copy
        ' can be seen to carry the task's QC links.
        Dim strFrom As String = "From " & strTag, strTo As String = "To " & strTag, strInto As String = "Into " & strTag, strTask As String = "Lintel " & strTag
        Dim objBrowser As Browser = TaskLibraryWithGroup(strFrom)
        For Each strGroup As String In {strTo, strInto}
            objBrowser.Post(P & "imgbtnAddNewGroup", "New Group")
            objBrowser.Post(P & "txtGroupName", strGroup, P & "imgbtnAddGroup", "Save")
        Next
        AddTask(objBrowser, strFrom, strTask)
        Dim objFrom As DataRow = TaskRow(strFrom), objTo As DataRow = TaskRow(strTo), objTask As DataRow = TaskRow(strTask)
        Query("INSERT INTO Task_Lib_QC (Lib_Task_No, QC_Lib_Id, Lib_No) VALUES (@t, 1, 1)", "@t", objTask("Lib_Task_No"))

        ' A group cut and pasted onto itself is refused.
        SelectNode(objBrowser, Tvw, strTo)
        ' Cut and paste post an image button's click point. Pasting the cut group onto itself is
        ' refused; the label text is HTML-decoded because its apostrophes come encoded.
        objBrowser.Post(P & "imgbtnCutTreeNode.x", "1", P & "imgbtnCutTreeNode.y", "1")
        objBrowser.Post(P & "imgbtnPasteTreeNode.x", "1", P & "imgbtnPasteTreeNode.y", "1")
        Assert.Contains("Please select a different node to 'paste' into.", System.Web.HttpUtility.HtmlDecode(Message(objBrowser, "lblErrorMessage")))

        ' The group holding the task cut and pasted into the other group: moved, tree ids rewritten below it.
        SelectNode(objBrowser, Tvw, strFrom)
        ' Moving From under To sets its parent to To and rewrites Tree_Ids down the branch: To
        ' "1.902." with From 901 gives "1.902.901.", and task 904 below it becomes
        ' "1.902.901.904.".
        objBrowser.Post(P & "imgbtnCutTreeNode.x", "1", P & "imgbtnCutTreeNode.y", "1")
        SelectNode(objBrowser, Tvw, strTo)
        objBrowser.Post(P & "imgbtnPasteTreeNode.x", "1", P & "imgbtnPasteTreeNode.y", "1")
        Assert.Equal("Selected Node Moved Successfully", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(objTo("Lib_Task_No"), TaskRow(strFrom)("Lib_Parent_No"))
        Dim strMoved As String = objTo("Tree_Id").ToString() & objFrom("Lib_Task_No").ToString() & "."
        Assert.Equal(strMoved, TaskRow(strFrom)("Tree_Id"))
        Assert.Equal(strMoved & objTask("Lib_Task_No").ToString() & ".", TaskRow(strTask)("Tree_Id"))

        ' The group holding them copied into the third group: new groups, task and QC link.
        SelectNode(objBrowser, Tvw, strTo)
        ' Copying To, which now holds From and the task, into Into makes new rows. Rows named like
        ' To or the task, ordered by key, give the two originals and then the two copies; the
        ' copied group at index 2 must sit under Into with a Tree_Id built from Into's, and the
        ' copied task at index 3 must carry one QC link.
        objBrowser.Post(P & "imgbtnCopyTreeNode.x", "1", P & "imgbtnCopyTreeNode.y", "1")
        SelectNode(objBrowser, Tvw, strInto)
        objBrowser.Post(P & "imgbtnPasteTreeNode.x", "1", P & "imgbtnPasteTreeNode.y", "1")
        Assert.Equal("Selected Node Copied Successfully", Message(objBrowser, "lblSuccessMessage"))
        Dim dtCopies As DataTable = Query("SELECT t.Lib_Task_No, t.Tree_Id, t.Lib_Parent_No, (SELECT COUNT(*) FROM Task_Lib_QC q WHERE q.Lib_Task_No = t.Lib_Task_No) AS QCs " &
                                          "FROM Task_Lib t WHERE t.Task_Name IN (@g, @t) ORDER BY t.Lib_Task_No", "@g", strTo, "@t", strTask)
        Assert.Equal(4, dtCopies.Rows.Count)
        Dim objInto As DataRow = TaskRow(strInto)
        Assert.Equal(objInto("Lib_Task_No"), dtCopies.Rows(2)("Lib_Parent_No"))
        Assert.Equal(objInto("Tree_Id").ToString() & dtCopies.Rows(2)("Lib_Task_No").ToString() & ".", dtCopies.Rows(2)("Tree_Id"))
        Assert.Equal(1, CInt(dtCopies.Rows(3)("QCs")))
    End Sub

    <Fact>
    Public Sub RebuildPrintAndExcelExport()
        Dim strGroup As String = "Roofing " & strTag
        Dim objBrowser As Browser = TaskLibraryWithGroup(strGroup)
        Dim objGroup As DataRow = TaskRow(strGroup)
        ' The group's Tree_Id is overwritten with 'stale', and the rebuild must write back the
        ' value the page stored when the group was made.
        Query("UPDATE Task_Lib SET Tree_Id = 'stale' WHERE Lib_Task_No = @t", "@t", objGroup("Lib_Task_No"))
        objBrowser.Post(P & "imgbtnRebuildTreeId.x", "1", P & "imgbtnRebuildTreeId.y", "1")
        Assert.Equal("Task Library rebuild successfully", Message(objBrowser, "lblSuccessMessage"))
        Assert.Equal(objGroup("Tree_Id"), TaskRow(strGroup)("Tree_Id"))

        objBrowser.Post(P & "imgbtnPrint", "Print")
        Assert.Matches("ViewReport\.aspx\?Lib_No=1(&|\\u0026)FileName=TaskLibrary(&|\\u0026)Tree_Id=1\.'", objBrowser.Body)

        ' The export hands the client its answer; its data set (the procedure the page names) holds the library's rows.
        objBrowser.PostBack(P & "btnexcel", "")
        ' The reply calls the client's ExportExcel with a result object. The data behind it is
        ' read by calling the same procedure through TaskDL with library 1 and tree "1.", and its
        ' third table must hold the group once as a Group row; the tag is digits only, so the name
        ' needs no escaping inside the Select filter.
        Assert.Contains("ExportExcel({""IsSuccess"":", objBrowser.Body)
        Dim dsExport As DataSet = New DataAccessLayer.TaskDL().SP_ExportEngineeringLibrary_Reports(1, "1.", 1, "HighriseReports..SP_ENGG_ExpRpt_TaskLib")
        Assert.Equal(1, dsExport.Tables(2).Select("Task_Name = '" & strGroup & "' AND Node_Type = 'Group'").Length)
    End Sub

End Class
