Imports System.Data
Imports System.Net
Imports System.Text.RegularExpressions
Imports BusinessLogicLayer
Imports Xunit

''' <summary>
''' Through the running site: UnitLibrary, LibraryManager, HsnSacCode and TaxSchemeService.asmx.
''' Names start with "0" and a stamp so that they are the test's own and sort onto the first page.
''' </summary>
Public Class LibraryAdminTests

    ''' <summary>
    ''' Prefix that the site puts on every posted control name in the master page's content area;
    ''' `RowControl`, `FooterControl`'s pattern and the direct `Post` calls all build full field
    ''' names from it.
    ''' </summary>
    Private Const Grid As String = "ctl00$contentMain$"

    ''' <summary>
    ''' Keeps the last 11 digits of the clock ticks, so names differ between runs but stay short.
    ''' For example, ticks 638400000012345678 give 00012345678, which prints as 12345678 because
    ''' leading zeros are dropped.
    ''' </summary>
    Private Shared Function Stamp() As String
        Return (DateTime.Now.Ticks Mod 100000000000L).ToString()
    End Function

    ''' <summary>The name of control strControl in the grid row that shows strText, e.g. ctl00$contentMain$gvX$ctl05$lnkEdit.</summary>
    Private Shared Function RowControl(ByVal objBrowser As Browser, ByVal strGrid As String, ByVal strText As String, ByVal strControl As String) As String
        ' The label's id uses underscores, as in ctl00_contentMain_gvUnitLibrary_ctl05_lblName_3,
        ' and its text must equal `strText` exactly (escaped). Group 1 captures the row container,
        ' ctl05, which every control in that row shares.
        Dim objRow As Match = Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_" & strGrid & "_(ctl\d+)_lblName_\d+"">" & Regex.Escape(strText) & "<")
        ' Fails the test when the row is not on the page as it now stands, for example when it was
        ' pushed to a later grid page.
        Assert.True(objRow.Success, strText & " is not listed")
        ' Turns the id form into the posted form with `$`. For example, ctl05 and lnkEdit in
        ' gvUnitLibrary give ctl00$contentMain$gvUnitLibrary$ctl05$lnkEdit.
        Return Grid & strGrid & "$" & objRow.Groups(1).Value & "$" & strControl
    End Function

    ''' <summary>
    ''' Takes the first control with this name in any `gv` grid, which on these pages is the footer
    ''' row used for adding. A failed match gives an empty string, not an exception.
    ''' </summary>
    Private Shared Function FooterControl(ByVal objBrowser As Browser, ByVal strControl As String) As String
        Return Regex.Match(objBrowser.Body, "(ctl00\$contentMain\$gv\w+\$ctl\d+\$" & strControl & ")").Groups(1).Value
    End Function

    ''' <summary>
    ''' Text of the lblMessage label up to its first tag. This is empty when the label is missing or
    ''' renders other markup.
    ''' </summary>
    Private Shared Function Message(ByVal objBrowser As Browser) As String
        Return Regex.Match(objBrowser.Body, "id=""ctl00_contentMain_lblMessage"">([^<]*)<").Groups(1).Value
    End Function

    ''' <summary>
    ''' Inserts straight into the table under GUID 1 with Created_By 'tester'. `LAST_INSERT_ID()` in
    ''' the same batch returns the new auto key. Rows the pages add are expected to carry 'engineer'
    ''' instead, so the two sources can be told apart.
    ''' </summary>
    Private Shared Function NewUnit(ByVal strName As String) As Integer
        Return CInt(Query("INSERT INTO Unit_Master (Unit_Name, GUID, Created_By) VALUES (@Name, 1, 'tester'); SELECT LAST_INSERT_ID()", "@Name", strName).Rows(0)(0))
    End Function

    Private Shared Function NewLibrary(ByVal strName As String) As Integer
        Return CInt(Query("INSERT INTO Library_Master (Lib_Name, GUID, Created_By) VALUES (@Name, 1, 'tester'); SELECT LAST_INSERT_ID()", "@Name", strName).Rows(0)(0))
    End Function

    ''' <summary>
    ''' First column of the first row as an integer. Used for `COUNT(*)` queries, which return
    ''' exactly one row.
    ''' </summary>
    Private Shared Function Count(ByVal strSql As String, ByVal ParamArray arrParameters() As Object) As Integer
        Return CInt(Query(strSql, arrParameters).Rows(0)(0))
    End Function

    <Fact>
    Public Sub UnitPageListsUnitsTenToAPage()
        ' The prefix starts with "00", so these rows sort ahead of the seeded units.
        Dim strPrefix As String = "00pg" & Stamp() & "-"
        ' Exactly ten rows fill the first grid page, so seeded units such as Sqm must move to page
        ' 2.
        For i As Integer = 1 To 10
            NewUnit(strPrefix & i.ToString("00"))
        Next
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open("Master%20Library/UnitLibrary.aspx")
            Assert.Contains(">" & strPrefix & "10<", objBrowser.Body)
            Assert.DoesNotContain(">Sqm<", objBrowser.Body)
            ' Finds the pager link whose text is 2. The `&#39;,&#39;&#39;\)` part matches the
            ' HTML-encoded end of its `__doPostBack('name','')` call, and group 1 is the link's
            ' posted name.
            Dim strPage2 As String = Regex.Match(objBrowser.Body, "(ctl00\$contentMain\$GridViewPager\$rptPager\$ctl\d+\$lnkPage)&#39;,&#39;&#39;\)"">2<").Groups(1).Value
            objBrowser.PostBack(strPage2, "")
            Assert.Contains(">Sqm<", objBrowser.Body)
            Assert.DoesNotContain(">" & strPrefix & "10<", objBrowser.Body)
        Finally
            ' A single `LIKE` on the prefix removes all ten rows, even when an assertion failed
            ' part way.
            Query("DELETE FROM Unit_Master WHERE Unit_Name LIKE @Prefix", "@Prefix", strPrefix & "%")
        End Try
    End Sub

    <Fact>
    Public Sub UnitPageAddsAUnitAndAsksForAName()
        Dim strName As String = "0add" & Stamp()
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/UnitLibrary.aspx")
        ' A blank name must be rejected with a message. It creates no row, so it sits outside the
        ' `Try`.
        objBrowser.PostBack(FooterControl(objBrowser, "lnkSave"), "", FooterControl(objBrowser, "txtNewName"), "")
        Assert.Equal("Please Enter Some Data", Message(objBrowser))
        Try
            ' The footer control names are read again from the page returned by the previous
            ' postback.
            objBrowser.PostBack(FooterControl(objBrowser, "lnkSave"), "", FooterControl(objBrowser, "txtNewName"), strName)
            Assert.Equal("Record Saved Successfully", Message(objBrowser))
            Assert.Contains(">" & strName & "<", objBrowser.Body)
            ' Checks that the page records the signed-in user as "engineer" and GUID 1, unlike
            ' `NewUnit`'s 'tester'.
            Assert.Equal("engineer", Query("SELECT Created_By FROM Unit_Master WHERE GUID = 1 AND Unit_Name = @Name", "@Name", strName).Rows(0)(0))
        Finally
            Query("DELETE FROM Unit_Master WHERE Unit_Name = @Name", "@Name", strName)
        End Try
    End Sub

    <Fact>
    Public Sub UnitPageRenamesAUnit()
        Dim strName As String = "0ren" & Stamp()
        Dim intUnit As Integer = NewUnit(strName)
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open("Master%20Library/UnitLibrary.aspx")
            Dim strEdit As String = RowControl(objBrowser, "gvUnitLibrary", strName, "lnkEdit")
            ' The first postback switches the row to edit mode. The update link and the name
            ' textbox then appear in the same row container, so their names come from replacing
            ' the control part of `strEdit`. This relies on the row keeping its index between the
            ' two postbacks.
            objBrowser.PostBack(strEdit, "")
            objBrowser.PostBack(strEdit.Replace("lnkEdit", "lnkUpdate"), "", strEdit.Replace("lnkEdit", "txtName"), strName & "b")
            Assert.Equal("Record Updated Successfully", Message(objBrowser))
            Assert.Equal(strName & "b", Query("SELECT Unit_Name FROM Unit_Master WHERE Unit_No = @No", "@No", intUnit).Rows(0)(0))
        Finally
            Query("DELETE FROM Unit_Master WHERE Unit_No = @No", "@No", intUnit)
        End Try
    End Sub

    <Fact>
    Public Sub UnitPageDeletesAFreeUnitAndRefusesOneInUse()
        Dim strName As String = "0del" & Stamp()
        Dim intUnit As Integer = NewUnit(strName)
        Dim intUsed As Integer = NewUnit(strName & "m")
        ' A material row pointing at `intUsed` through Unit_Technical makes that unit count as in
        ' use. `intUnit` stays free.
        Query("INSERT INTO Material_Library (Lib_No, Material_Name, Unit_Technical) VALUES (1, @Name, @No)", "@Name", strName, "@No", intUsed)
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open("Master%20Library/UnitLibrary.aspx")
            ' An in-use row's delete button gets an alert onclick that ends in `return false`, so
            ' clicking it never posts.
            Assert.Matches("name=""" & Regex.Escape(RowControl(objBrowser, "gvUnitLibrary", strName & "m", "ibDelete")) & """[^>]*onclick=""alert\(&#39;Record is Already in Used[^""]*;return false;""", objBrowser.Body)
            Dim strDelete As String = RowControl(objBrowser, "gvUnitLibrary", strName, "ibDelete")
            ' A free row gets a confirm prompt instead, and posts only when the prompt is
            ' accepted.
            Assert.Matches("name=""" & Regex.Escape(strDelete) & """[^>]*onclick=""if \(!confirm\([^""]*\) return false;""", objBrowser.Body)
            ' The seeded unit Kg is also expected to be in use.
            Assert.Matches("name=""" & Regex.Escape(RowControl(objBrowser, "gvUnitLibrary", "Kg", "ibDelete")) & """[^>]*onclick=""alert\(&#39;Record is Already in Used", objBrowser.Body)
            ' An image button posts its click coordinates as `name.x` and `name.y` rather than
            ' going through `__doPostBack`, so a plain `Post` with any coordinates stands for the
            ' click.
            objBrowser.Post(strDelete & ".x", "4", strDelete & ".y", "4")
            Assert.Equal("Record Deleted Successfully", Message(objBrowser))
            Assert.Equal(0, Count("SELECT COUNT(*) FROM Unit_Master WHERE Unit_No = @No", "@No", intUnit))
        Finally
            ' The material row is removed before the units because it references `intUsed`.
            Query("DELETE FROM Material_Library WHERE Material_Name = @Name", "@Name", strName)
            Query("DELETE FROM Unit_Master WHERE Unit_No IN (@No, @Used)", "@No", intUnit, "@Used", intUsed)
        End Try
    End Sub

    <Fact>
    Public Sub DuplicateUnitShowsTheProcedureMessageOnThePage()
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/UnitLibrary.aspx")
        ' Posts "kg" against the seeded "Kg". The asserts expect the duplicate to be caught
        ' regardless of case, the page to stay on the same URL with the message in lblMessage, and
        ' the count of Kg to stay at 1.
        objBrowser.PostBack(FooterControl(objBrowser, "lnkSave"), "", FooterControl(objBrowser, "txtNewName"), "kg")
        Assert.EndsWith("/Master Library/UnitLibrary.aspx", objBrowser.Url)
        Assert.StartsWith("Unit already exists", Message(objBrowser))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM Unit_Master WHERE GUID = 1 AND Unit_Name = 'Kg'"))
    End Sub

    <Fact>
    Public Sub LibraryManagerListsAndAddsFromTheFooter()
        Dim strName As String = "0lib" & Stamp()
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/LibraryManager.aspx")
        Assert.Contains(">Standard Library<", objBrowser.Body)
        Assert.Contains("function swal(", objBrowser.Body)
        objBrowser.PostBack(FooterControl(objBrowser, "lnkSave"), "", FooterControl(objBrowser, "txtNewName"), "")
        ' The wording differs in case from the unit page's message, so each page is checked with
        ' its own text.
        Assert.Equal("Please enter some data", Message(objBrowser))
        Try
            objBrowser.PostBack(FooterControl(objBrowser, "lnkSave"), "", FooterControl(objBrowser, "txtNewName"), strName)
            Assert.Contains("text:'Record saved successfully'", objBrowser.Body)
            Assert.Contains(">" & strName & "<", objBrowser.Body)
            Assert.Equal("engineer", Query("SELECT Created_By FROM Library_Master WHERE GUID = 1 AND Lib_Name = @Name", "@Name", strName).Rows(0)(0))
        Finally
            Query("DELETE FROM Library_Master WHERE Lib_Name = @Name", "@Name", strName)
        End Try
    End Sub

    <Fact>
    Public Sub LibraryManagerAddsFromTheAddTab()
        Dim strName As String = "0tab" & Stamp()
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/LibraryManager.aspx")
        ' The add-tab textbox is not rendered until the second radio item is chosen. The postback
        ' names item `$1` as its target and posts the list's value "1".
        Assert.DoesNotContain("txtAddNewLibrary", objBrowser.Body)
        objBrowser.PostBack(Grid & "RadioButtonList1$1", "", Grid & "RadioButtonList1", "1")
        Assert.Contains("txtAddNewLibrary", objBrowser.Body)
        ' `btnAdd` is an ordinary submit button, so the post carries its name and value "Add"
        ' rather than a postback target.
        objBrowser.Post(Grid & "btnAdd", "Add", Grid & "txtAddNewLibrary", "")
        Assert.Contains("Library Name Can not be Blank !!", objBrowser.Body)
        Try
            objBrowser.Post(Grid & "btnAdd", "Add", Grid & "txtAddNewLibrary", strName)
            Assert.Contains("text:'Record saved successfully'", objBrowser.Body)
            Assert.Equal(1, Count("SELECT COUNT(*) FROM Library_Master WHERE GUID = 1 AND Lib_Name = @Name", "@Name", strName))
        Finally
            Query("DELETE FROM Library_Master WHERE Lib_Name = @Name", "@Name", strName)
        End Try
    End Sub

    <Fact>
    Public Sub LibraryManagerRenamesALibrary()
        Dim strName As String = "0lre" & Stamp()
        Dim intLib As Integer = NewLibrary(strName)
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open("Master%20Library/LibraryManager.aspx")
            Dim strEdit As String = RowControl(objBrowser, "gvLibraryManager", strName, "lnkEdit")
            objBrowser.PostBack(strEdit, "")
            objBrowser.PostBack(strEdit.Replace("lnkEdit", "lnkUpdate"), "", strEdit.Replace("lnkEdit", "txtName"), strName & "b")
            Assert.Contains("text:'Record updated successfully'", objBrowser.Body)
            Assert.Equal(strName & "b", Query("SELECT Lib_Name FROM Library_Master WHERE Lib_No = @No", "@No", intLib).Rows(0)(0))
        Finally
            Query("DELETE FROM Library_Master WHERE Lib_No = @No", "@No", intLib)
        End Try
    End Sub

    <Fact>
    Public Sub LibraryManagerDeletesALibraryWithItsUnits()
        Dim strName As String = "0ldl" & Stamp()
        Dim intLib As Integer = NewLibrary(strName)
        ' Seeds one unit row and, in the loop, one row in each of the four item tables. All of
        ' them get Tree_Id "<lib>.1.", for example "57.1." for library 57. Task_Lib also needs
        ' Task_Type, set to 4.
        Query("INSERT INTO Unit_Lib (Unit_Name, Lib_No, Master_No) VALUES ('Nos', @Lib, 0)", "@Lib", intLib)
        For Each strTable As String In {"Material_Library (Lib_No, Material_Name, Tree_Id", "Labour_Lib (Lib_No, Labour_Name, Tree_Id", "Equipment_Lib (Lib_No, Equip_Name, Tree_Id", "Task_Lib (Lib_No, Task_Name, Task_Type, Tree_Id"}
            Query("INSERT INTO " & strTable & If(strTable.StartsWith("Task"), ") VALUES (@Lib, 'Item', 4, ", ") VALUES (@Lib, 'Item', ") & "CONCAT(@Lib, '.1.'))", "@Lib", intLib)
        Next
        ' The brand row is tied only through that tree id, not the library number. It checks that
        ' the delete also follows tree ids.
        Query("INSERT INTO Material_Brand (Mat_Tree_Id, Brand_Id) VALUES (CONCAT(@Lib, '.1.'), 1)", "@Lib", intLib)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Master%20Library/LibraryManager.aspx")
        objBrowser.PostBack(RowControl(objBrowser, "gvLibraryManager", strName, "lnkDelete"), "")
        Assert.Contains("text:'Record deleted successfully'", objBrowser.Body)
        ' Matches on the grid label so the name appearing elsewhere on the page, such as in the
        ' success text, does not count.
        Assert.DoesNotMatch("lblName_\d+"">" & strName & "<", objBrowser.Body)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM Library_Master WHERE Lib_No = @No", "@No", intLib))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM Unit_Lib WHERE Lib_No = @No", "@No", intLib))
        ' Sums five counts in one query. Any leftover child row makes the result nonzero.
        Assert.Equal(0, Count("SELECT (SELECT COUNT(*) FROM Material_Library WHERE Lib_No = @No) + (SELECT COUNT(*) FROM Labour_Lib WHERE Lib_No = @No) + (SELECT COUNT(*) FROM Equipment_Lib WHERE Lib_No = @No) + (SELECT COUNT(*) FROM Task_Lib WHERE Lib_No = @No) + (SELECT COUNT(*) FROM Material_Brand WHERE Mat_Tree_Id = CONCAT(@No, '.1.'))", "@No", intLib))
    End Sub

    <Fact>
    Public Sub LibraryManagerCopiesALibraryWithItsUnits()
        Dim strName As String = "0lcp" & Stamp()
        Dim intLib As Integer = NewLibrary(strName)
        Query("INSERT INTO Unit_Lib (Unit_Name, Lib_No, Master_No) VALUES ('Bag', @Lib, 0), ('Drum', @Lib, 0)", "@Lib", intLib)
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open("Master%20Library/LibraryManager.aspx")
            ' Copying without a library chosen in `ddlLibrary` must give a validation message.
            objBrowser.Post(Grid & "btnCopy", "Copy", Grid & "txtNewLibrary", strName & "c")
            Assert.Contains("Please select Library to copy", objBrowser.Body)
            ' The drop-down's posted value is the library number.
            objBrowser.Post(Grid & "btnCopy", "Copy", Grid & "ddlLibrary", intLib.ToString(), Grid & "txtNewLibrary", strName & "c")
            Assert.Contains("text:'Library Copied successfully'", objBrowser.Body)
            Assert.Contains(">" & strName & "c<", objBrowser.Body)
            ' Finds the copy by its new name under GUID 1 and lists its units by name.
            Dim dtUnits As DataTable = Query("SELECT u.Unit_Name FROM Unit_Lib u JOIN Library_Master l ON l.Lib_No = u.Lib_No WHERE l.GUID = 1 AND l.Lib_Name = @Name ORDER BY u.Unit_Name", "@Name", strName & "c")
            ' Two rows mean both seeded units were copied.
            Assert.Equal(2, dtUnits.Rows.Count)
            ' Sorted by name, the order is Bag then Drum, so row 1 must be Drum.
            Assert.Equal("Drum", dtUnits.Rows(1)(0))
        Finally
            ' Units go before libraries. `LIKE name%` covers both the original and the copy ending
            ' in "c".
            Query("DELETE u FROM Unit_Lib u JOIN Library_Master l ON l.Lib_No = u.Lib_No WHERE l.Lib_Name LIKE @Name", "@Name", strName & "%")
            Query("DELETE FROM Library_Master WHERE Lib_Name LIKE @Name", "@Name", strName & "%")
        End Try
    End Sub

    <Fact>
    Public Sub HsnSacCodePageListsAndAddsCodes()
        ' A "1" followed by the stamp from its fifth character gives a numeric code that differs
        ' between runs.
        Dim strCode As String = "1" & Stamp().Substring(4)
        Dim objBrowser As Browser = EnterModule()
        objBrowser.Open("Transactions/HsnSacCode.aspx")
        Assert.Contains("'InsertUpdateHsnSacCode'", objBrowser.Body)
        Assert.Contains("\u003cCode\u003e9954\u003c/Code\u003e", PostJson(objBrowser, "Transactions/HsnSacCode.aspx/GetHsnSacCode", "{}"))
        ' `{0}` is filled with `String.Replace`, not `String.Format`, because the JSON's own
        ' braces would break `Format`. Mode 1 is used for adding here and Mode 2 for updating.
        Dim strAdd As String = "{""HSNSACCode"":""" & strCode & """,""Description"":""{0}"",""HSNSACType"":""1"",""Mode"":1,""PreHSNSACCode"":0}"
        Try
            Assert.Contains("Please enter the code and its description", PostJson(objBrowser, "Transactions/HsnSacCode.aspx/InsertUpdateHsnSacCode", strAdd.Replace("{0}", "")))
            Assert.Contains("Record saved successfully", PostJson(objBrowser, "Transactions/HsnSacCode.aspx/InsertUpdateHsnSacCode", strAdd.Replace("{0}", "Sand")))
            ' Posting the same code a second time must be refused as a duplicate.
            Assert.Contains("HSN/SAC Code already exists", PostJson(objBrowser, "Transactions/HsnSacCode.aspx/InsertUpdateHsnSacCode", strAdd.Replace("{0}", "Sand")))
            Assert.Equal("Sand", Query("SELECT Description FROM HSN_SAC_Code WHERE Code = @Code", "@Code", strCode).Rows(0)(0))
        Finally
            Query("DELETE FROM HSN_SAC_Code WHERE Code = @Code", "@Code", strCode)
        End Try
    End Sub

    <Fact>
    Public Sub HsnSacCodePageUpdatesACode()
        Dim strCode As String = "1" & Stamp().Substring(4)
        Query("INSERT INTO HSN_SAC_Code (Code, Description, Code_Type) VALUES (@Code, 'Gravel', 1)", "@Code", strCode)
        Try
            Dim objBrowser As Browser = EnterModule()
            objBrowser.Open("Transactions/HsnSacCode.aspx")
            Dim strJson As String = "{""HSNSACCode"":""" & strCode & "1"",""Description"":""Crushed gravel"",""HSNSACType"":""2"",""Mode"":2,""PreHSNSACCode"":""" & strCode & """}"
            Assert.Contains("Record updated successfully", PostJson(objBrowser, "Transactions/HsnSacCode.aspx/InsertUpdateHsnSacCode", strJson))
            Dim dtCode As DataTable = Query("SELECT Description, Code_Type FROM HSN_SAC_Code WHERE Code = @Code", "@Code", strCode & "1")
            Assert.Equal("Crushed gravel", dtCode.Rows(0)(0))
            ' Code_Type follows HSNSACType "2" from the JSON.
            Assert.Equal(2, CInt(dtCode.Rows(0)(1)))
            Assert.Equal(0, Count("SELECT COUNT(*) FROM HSN_SAC_Code WHERE Code = @Code", "@Code", strCode))
        Finally
            ' Removes both the old and the new code, whichever one exists.
            Query("DELETE FROM HSN_SAC_Code WHERE Code IN (@Code, @Code1)", "@Code", strCode, "@Code1", strCode & "1")
        End Try
    End Sub

    <Fact>
    Public Sub TaxServiceReturnsTheTaxOfAnAmountUnderAScheme()
        Dim objBrowser As Browser = EnterModule()
        Dim strUrl As String = "TaxSchemeService.asmx/GetTaxSchemelist"
        ' The ASMX service wraps its result in `d`. Scheme 4 on 1000 gives 180.00, that is 18
        ' percent, and scheme 1 gives 0.00.
        Assert.Equal("{""d"":180.00}", PostJson(objBrowser, strUrl, "{""TaxSchemeId"":4,""Amt"":1000}"))
        Assert.Equal("{""d"":0.00}", PostJson(objBrowser, strUrl, "{""TaxSchemeId"":1,""Amt"":1000}"))
    End Sub

End Class
