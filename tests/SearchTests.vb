Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>
''' The search pop-ups: search.aspx PageType 3, 4, 6, 7, 8, and searchpopup.ascx on the labour
''' library page, each test on names of its own. Library 999999 stands for another library (no Library_Master row).
''' </summary>
Public Class SearchTests
    ''' <summary>
    ''' Prefix of the posted names of controls in the page's content area; joined with a control id
    ''' it gives the form key, as in F &amp; "ddlLibrary".
    ''' </summary>
    Private Const F As String = "ctl00$contentMain$"
    ''' <summary>
    ''' Rows filed under this number share the test's name prefix, so any search that is not held to
    ''' library 1 would show them; only the all-library search (PageType=3) is expected to list
    ''' them.
    ''' </summary>
    Private Const OtherLib As Integer = 999999

    ''' <summary>
    ''' Inserts the labour row with unit 1, then writes its Tree_Id, which needs the key the insert
    ''' generated. A top-level row gets the library number, a dot, its own number and a dot; a child
    ''' gets its parent's Tree_Id plus its own number and a dot. Example: row 57 at the top of
    ''' library 1 gets "1.57.", and row 58 under it gets "1.57.58.". intGroup goes to Lib_Child_No,
    ''' where 1 marks a group that the labour searches leave out.
    ''' </summary>
    Private Shared Function AddLabour(ByVal strName As String, ByVal intLibNo As Integer, Optional ByVal intParent As Integer = 0, Optional ByVal intGroup As Integer = 0) As Integer
        Dim intNo As Integer = CInt(Query("INSERT INTO Labour_Lib (Lib_No, Labour_Name, Parent, Lib_Child_No, Unit_No) VALUES (@l, @n, @p, @g, 1); SELECT LAST_INSERT_ID()",
                                          "@l", intLibNo, "@n", strName, "@p", intParent, "@g", intGroup).Rows(0)(0))
        ' The parent must already have its Tree_Id written, as AddLabour does for each row it
        ' adds; a parent number with no row makes Rows(0) throw.
        Dim strParentTree As String = If(intParent = 0, intLibNo & ".", CStr(Query("SELECT Tree_Id FROM Labour_Lib WHERE Labour_No = @p", "@p", intParent).Rows(0)(0)))
        Query("UPDATE Labour_Lib SET Tree_Id = @t WHERE Labour_No = @no", "@t", strParentTree & intNo & ".", "@no", intNo)
        Return intNo
    End Function

    ''' <summary>Opens search.aspx with the query, searches for the text and returns the names of the rows listed.</summary>
    Private Shared Function Search(ByVal objBrowser As Browser, ByVal strQuery As String, ByVal strText As String) As List(Of String)
        ' The page must answer 200 before the form is posted. The post sends imgSearch.x and
        ' imgSearch.y, the click point an image button submits, so the server raises the search
        ' button's click.
        objBrowser.Open("Master%20Library/search.aspx?" & strQuery)
        Assert.Equal(200, objBrowser.Status)
        objBrowser.Post("txtSearch", strText, "imgSearch.x", "1", "imgSearch.y", "1")
        Return Listed(objBrowser)
    End Function

    Private Shared Function Listed(ByVal objBrowser As Browser) As List(Of String)
        Dim lstNames As New List(Of String)
        ' Each listed row is a button named ...btnGridName whose value is the shown name. Matches
        ' come in page order and are HTML-decoded, so names holding & or quotes compare equal to
        ' the inserted text; an empty grid gives an empty list.
        For Each objMatch As Match In Regex.Matches(objBrowser.Body, "name=""[^""]*btnGridName"" value=""([^""]*)""")
            lstNames.Add(HttpUtility.HtmlDecode(objMatch.Groups(1).Value))
        Next
        Return lstNames
    End Function

    ''' <summary>Picks the listed row showing strName and checks the id handed back to the opener.</summary>
    Private Shared Sub Pick(ByVal objBrowser As Browser, ByVal strName As String, ByVal intId As Integer)
        ' The name is regex-escaped so dots or brackets in it match literally; group 1 captures
        ' the button's full name, which is then posted as the clicked button.
        Dim objButton As Match = Regex.Match(objBrowser.Body, "name=""([^""]*btnGridName)"" value=""" & Regex.Escape(strName) & """")
        Assert.True(objButton.Success, "no row " & strName)
        objBrowser.Post(objButton.Groups(1).Value, strName)
        ' The pop-up hands the pick back to its opener through window.returnValue, with the row's
        ' key as a quoted string, so this ties the clicked row to its database id.
        Assert.Contains("window.returnValue='" & intId & "'", objBrowser.Body)
    End Sub

    ''' <summary>
    ''' Forty library-1 rows, zero-padded with D2 so text order equals number order ("01" to "40"),
    ''' fill the first page; the 41st lives in the other library and must sit alone on page two. The
    ''' group named " 00 group" would sort first, so finding " 01" at index 0 also shows that groups
    ''' are left out.
    ''' </summary>
    <Fact>
    Public Sub LabourMasterSearchListsEveryLibrarysLabourPageByPage()
        Dim strPrefix As String = Unique("Mlab")
        For i As Integer = 1 To 40
            AddLabour(strPrefix & " " & i.ToString("D2"), 1)
        Next
        Dim intOther As Integer = AddLabour(strPrefix & " 41", OtherLib)
        AddLabour(strPrefix & " 00 group", 1, 0, 1)
        Dim objBrowser As Browser = EnterModule()
        Dim lstPage1 As List(Of String) = Search(objBrowser, "PageType=3", strPrefix)
        Assert.Equal(40, lstPage1.Count)
        Assert.Equal(strPrefix & " 01", lstPage1(0))
        Assert.DoesNotContain(strPrefix & " 00 group", lstPage1)

        ' The pager link's postback target is read from its __doPostBack call, whose quotes come
        ' HTML-encoded as &#39;; ctl01 is the pager repeater's second item.
        objBrowser.PostBack(Regex.Match(objBrowser.Body, "__doPostBack\(&#39;(GridViewPager1\$rptPager\$ctl01\$lnkPage)&#39;").Groups(1).Value, "")
        Assert.Equal({strPrefix & " 41"}, Listed(objBrowser).ToArray())
        ' The row from the other library can be picked like any other, and its own key comes back.
        Pick(objBrowser, strPrefix & " 41", intOther)
    End Sub

    <Fact>
    Public Sub LabourLibrarySearchListsOnlyThatLibrarysLabour()
        Dim strName As String = Unique("Bar bender")
        Dim intNo As Integer = AddLabour(strName, 1)
        ' This row starts with the same name but sits in the other library, so a search that
        ' ignored LibNo=1 would list two names; the last search, with text no row holds, must list
        ' nothing.
        AddLabour(strName & " other", OtherLib)
        Dim objBrowser As Browser = EnterModule()
        Assert.Equal({strName}, Search(objBrowser, "PageType=4&LibNo=1", strName).ToArray())
        Pick(objBrowser, strName, intNo)
        Assert.Empty(Search(objBrowser, "PageType=4&LibNo=1", "no such labour " & strName))
    End Sub

    <Fact>
    Public Sub EquipmentLibrarySearchListsTheLibrarysEquipmentButNotItsGroups()
        Dim strName As String = Unique("Concrete mixer")
        Dim intNo As Integer = CInt(Query("INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Lib_Child_No) VALUES (1, @n, 0); SELECT LAST_INSERT_ID()", "@n", strName).Rows(0)(0))
        ' Two more rows named strName plus " group": a group (Lib_Child_No 1) in library 1 and a
        ' plain row in the other library. Both contain the search text, and neither may be listed.
        Query("INSERT INTO Equipment_Lib (Lib_No, Equip_Name, Lib_Child_No) VALUES (1, @n, 1), (@o, @n, 0)", "@n", strName & " group", "@o", OtherLib)
        Dim objBrowser As Browser = EnterModule()
        Assert.Equal({strName}, Search(objBrowser, "PageType=6&LibNo=1", strName).ToArray())
        Pick(objBrowser, strName, intNo)
    End Sub

    <Fact>
    Public Sub WbsTaskSearchListsTheProjectsTasksOrGroupsByTaskType()
        Dim strName As String = Unique("Footing")
        Dim intProjNo As Integer = CInt(Query("INSERT INTO Project_Master (Projnm, Lib_No, GUID) VALUES (@n, 1, 1); SELECT LAST_INSERT_ID()", "@n", strName).Rows(0)(0))
        ' Task_Type 31 is the group and 4 the task; the query's TaskType=1 lists groups and
        ' TaskType=2 lists tasks.
        Dim intGroup As Integer = CInt(Query("INSERT INTO Project_Task (Projno, Tree_Id, TaskNm, Task_Type) VALUES (@p, '', @n, 31); SELECT LAST_INSERT_ID()",
                                             "@p", intProjNo, "@n", strName & " works").Rows(0)(0))
        Dim intTask As Integer = CInt(Query("INSERT INTO Project_Task (Projno, Parent, Tree_Id, TaskNm, Task_Type) VALUES (@p, @g, '', @n, 4); SELECT LAST_INSERT_ID()",
                                            "@p", intProjNo, "@g", intGroup, "@n", strName & " F1").Rows(0)(0))
        ' This task is filed under a project number 100000 above the test's project, which has no
        ' Project_Master row, so the ProjNo filter must keep it out.
        Query("INSERT INTO Project_Task (Projno, Tree_Id, TaskNm, Task_Type) VALUES (@p, '', @n, 4)", "@p", intProjNo + 100000, "@n", strName & " F2")
        Dim objBrowser As Browser = EnterModule()
        Assert.Equal({strName & " F1"}, Search(objBrowser, "PageType=7&TaskType=2&ProjNo=" & intProjNo, strName).ToArray())
        Pick(objBrowser, strName & " F1", intTask)
        Assert.Equal({strName & " works"}, Search(objBrowser, "PageType=7&TaskType=1&ProjNo=" & intProjNo, strName).ToArray())
    End Sub

    <Fact>
    Public Sub TaskLibrarySearchListsTheLibrarysTasksOrGroupsByTaskType()
        Dim strName As String = Unique("Plastering")
        ' The group and the other library's task share the name prefix, so TaskType=2 with LibNo=1
        ' leaves only the 12mm task, and TaskType=1 leaves only the group.
        Query("INSERT INTO Task_Lib (Lib_No, Task_Name, Task_Type) VALUES (1, @g, 31), (@o, @t, 4)", "@g", strName & " group", "@o", OtherLib, "@t", strName & " other")
        Dim intTask As Integer = CInt(Query("INSERT INTO Task_Lib (Lib_No, Task_Name, Task_Type) VALUES (1, @n, 4); SELECT LAST_INSERT_ID()", "@n", strName & " 12mm").Rows(0)(0))
        Dim objBrowser As Browser = EnterModule()
        Assert.Equal({strName & " 12mm"}, Search(objBrowser, "PageType=8&LibNo=1&TaskType=2", strName).ToArray())
        Pick(objBrowser, strName & " 12mm", intTask)
        Assert.Equal({strName & " group"}, Search(objBrowser, "PageType=8&LibNo=1&TaskType=1", strName).ToArray())
    End Sub

    <Fact>
    Public Sub LabourPopupOnTheLabourPageFindsALabourAndOpensItInTheTree()
        ' A group with a child in library 1, plus a row of the same name in the other library.
        ' Before the search the child's tree text (name plus " - Nos") is not on the page; after a
        ' result is picked the grid empties, the tree shows the child, and its name fills
        ' txtLabourName.
        Dim strGroup As String = Unique("Carpenters")
        Dim intGroup As Integer = AddLabour(strGroup, 1, 0, 1)
        AddLabour(strGroup & " shuttering", 1, intGroup)
        AddLabour(strGroup & " shuttering other", OtherLib)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/LabourLibrary.aspx")
        ' Library 1 is chosen as the dropdown's autopostback would choose it: the dropdown as
        ' event target, with its new value in the form.
        objBrowser.PostBack(F & "ddlLibrary", "", F & "ddlLibrary", "1")
        Assert.DoesNotContain(strGroup & " shuttering - Nos", objBrowser.Body)

        ' Controls inside the search user control carry its id as an extra prefix on their posted
        ' names.
        Dim S As String = F & "SearchLabourPopUp$"
        objBrowser.Post(S & "txtSearch", strGroup & " shuttering", S & "imgSearch.x", "1", S & "imgSearch.y", "1")
        Assert.Contains(strGroup & " shuttering", Listed(objBrowser))
        Assert.DoesNotContain(strGroup & " shuttering other", Listed(objBrowser))

        Dim objButton As Match = Regex.Match(objBrowser.Body, "name=""([^""]*btnGridName)"" value=""" & Regex.Escape(strGroup & " shuttering") & """")
        objBrowser.Post(objButton.Groups(1).Value, strGroup & " shuttering")
        Assert.Empty(Listed(objBrowser))
        Assert.Contains(strGroup & " shuttering - Nos", objBrowser.Body)
        ' The whole input tag is taken first and then searched for the value attribute, so the
        ' check does not depend on attribute order.
        Dim strInput As String = Regex.Match(objBrowser.Body, "<input[^>]*name=""" & Regex.Escape(F & "txtLabourName") & """[^>]*>").Value
        Assert.Contains("value=""" & strGroup & " shuttering""", strInput)
    End Sub
End Class
