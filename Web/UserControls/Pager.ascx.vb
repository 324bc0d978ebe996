' Builds a numbered page-link pager for a host's data list and keeps the current page, page size,
' record count and window bounds in ViewState. On each navigation action (first, previous, next,
' last, a page link, a size change or a typed page number), the control updates those values and
' raises BindDataContainer so the host can rebind its data. Except for a page-link click, it then
' redraws the links with PopulatePager, which derives the page count from PagerRecordCount and the
' selected page size. The links form a window of PagerViewRange pages, and PreviousPage and
' NextPage hold the first page of that window and the first page after it. PopulatePager sets
' button visibility first, and the *ButtonSetting helpers adjust it afterwards.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Pager
    Inherits System.Web.UI.UserControl

    Dim intPagSize As Integer
    Dim intPagNumber As Integer
    Dim intPagIndex As Integer
    Dim strMessage As String
    Dim intPagerRecordCount As Integer
    Dim intPreviousPage As Integer
    Dim intNextPage As Integer
    Dim intPagercount As Integer
    Dim intPagerMaxPageIndex As Integer
    Dim intPagerViewRange As Integer = 3
    Dim str As String
    Dim TableDimension As String
    Dim ControlNm As String
    ''' <summary>
    ''' This value lives in a field, not ViewState: 3 on every request unless the host sets it.
    ''' </summary>
    Public Property PagerViewRange() As Integer
        Get
            Return intPagerViewRange
        End Get
        Set(ByVal Value As Integer)
            intPagerViewRange = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of links after the first one in a window; with the range of 3, a window starting at
    ''' page 4 ends at 4 + 2 = 6.
    ''' </summary>
    Public ReadOnly Property NonActivePageCount() As Integer
        Get
            Return PagerViewRange - 1
        End Get
    End Property
    Public ReadOnly Property FirstPage() As Integer
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property DataContainerPageIndexPageNumberDifference() As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property PagerInitialDataContainerSize() As Integer
        Get
            Return 40
        End Get
    End Property
    ''' <summary>
    ''' Sentinel page number; passing -1 to PopulatePager hides the whole pager instead of drawing
    ''' links.
    ''' </summary>
    Public ReadOnly Property PagerHide() As Integer
        Get
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' This and the other ViewState-backed properties read 0 until first written, since CInt of
    ''' Nothing is 0.
    ''' </summary>
    Public Property PagerCurrentPage() As Integer
        Get
            Return CInt(ViewState("PagerCurrentPage"))
        End Get
        Set(ByVal value As Integer)
            ViewState("PagerCurrentPage") = value
        End Set
    End Property
    Public Property PagerDataContainerSize() As Integer
        Get
            Return CInt(ViewState("PagerDataContainerSize"))

        End Get
        Set(ByVal value As Integer)
            ViewState("PagerDataContainerSize") = value
        End Set
    End Property
    Public Property PagerMaxPageIndex() As Integer
        Get
            Return CInt(ViewState("PagerMaxPageIndex"))
        End Get
        Set(ByVal value As Integer)
            ViewState("PagerMaxPageIndex") = value
        End Set
    End Property
    ''' <summary>
    ''' PopulatePager reads this to count pages, so it has to be current when PopulatePager runs; a
    ''' BindDataContainer handler runs just before and can set it.
    ''' </summary>
    Public Property PagerRecordCount() As Integer
        Get
            Return CInt(ViewState("PagerRecordCount"))
        End Get
        Set(ByVal value As Integer)
            ViewState("PagerRecordCount") = value
        End Set
    End Property
    ''' <summary>
    ''' First page of the window now shown; btnPrev steps back from it and btnNext replaces it.
    ''' </summary>
    Public Property PreviousPage() As Integer
        Get
            Return CInt(ViewState("PreviousPage"))
        End Get
        Set(ByVal value As Integer)
            ViewState("PreviousPage") = value
        End Set
    End Property
    ''' <summary>
    ''' First page after the current window, which btnNext jumps to; a window of 4 to 6 gives 7.
    ''' </summary>
    Public Property NextPage() As Integer
        Get
            Return CInt(ViewState("NextPage"))
        End Get
        Set(ByVal value As Integer)
            ViewState("NextPage") = value
        End Set
    End Property
    ''' <summary>
    ''' Set by PopulatePager to currentPage + PagerViewRange, one past the window, even when that
    ''' passes the last page.
    ''' </summary>
    Public Property Pagercount() As Integer
        Get
            Return CInt(ViewState("Pagercount"))
        End Get
        Set(ByVal value As Integer)
            ViewState("Pagercount") = value
        End Set
    End Property
    Public Event GridViewPagerbtnFirst_Click()
    Public Event GridViewPagerbtnPrev_Click()
    Public Event GridViewPagerbtnNex_Click()
    Public Event GridViewPagerbtnLast_Click()
    Public Event ViewStateCount(ByVal count As Integer)
    Public Event PrevNextCount(ByVal prev As Integer, ByVal nxt As Integer)
    Public Event GridViewrptPager_ItemCommand_Click(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs)
    Public Event ddlPagerGridSize_SelectedValueChanged()
    Public Event btnSearchPage_Click()
    ''' <summary>
    ''' Raised after PagerCurrentPage and PagerDataContainerSize are updated, so a handler can read
    ''' them to fetch and bind the matching rows.
    ''' </summary>
    Public Event BindDataContainer()
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Defaults are written only on the first request; afterwards ViewState and the controls
        ' carry page and size across postbacks.
        If Not IsPostBack Then
            PagerDataContainerSize = 40
            PagerCurrentPage = FirstPage
            PagerViewRange = 3
            txtPageNumber.Text = CStr(PagerCurrentPage)
            ddlPagerGridSize.SelectedValue = CStr(PagerDataContainerSize)
        End If


    End Sub
    Protected Sub ddlPagerGridSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlPagerGridSize.SelectedIndexChanged


        ' A new page size changes the page count, so paging restarts at page 1 before the host
        ' rebinds.
        txtPageNumber.Text = FirstPage
        SetPagerPropertiesforDataContainerBinding()
        RaiseEvent BindDataContainer()
        PopulatePager(txtPageNumber.Text)
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), Guid.NewGuid().ToString("N"), "$('table').fixMe();", True)

    End Sub
    Protected Sub BtnSerchPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSerchPage.Click

        ' Clamps the typed page: above the total it becomes the last page and 0 becomes page 1, so
        ' 12 with 10 pages shows page 10.
        If (Convert.ToInt32(txtPageNumber.Text)) > Convert.ToInt32(lblTotalPages.Text) Then
            txtPageNumber.Text = lblTotalPages.Text
            PagerCurrentPage = CInt(txtPageNumber.Text)
        End If
        If (Convert.ToInt32(txtPageNumber.Text)) = 0 Then
            txtPageNumber.Text = FirstPage
            PagerCurrentPage = FirstPage

        End If


        PagerCurrentPage = CInt(txtPageNumber.Text)
        RaiseEvent BindDataContainer()
        PopulatePager(txtPageNumber.Text)
        ' The typed page starts the new window: page 5 with a range of 3 gives PreviousPage 5 and
        ' NextPage 8.
        PreviousPage = txtPageNumber.Text
        NextPage = Convert.ToInt32(txtPageNumber.Text) + PagerViewRange


    End Sub
    Protected Sub btnFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Any exception from binding or redrawing is caught and discarded.
        Try
            txtPageNumber.Text = FirstPage
            PagerCurrentPage = CInt(txtPageNumber.Text)
            RaiseEvent BindDataContainer()
            PopulatePager(txtPageNumber.Text)

        Catch ex As Exception

        End Try

    End Sub
    Protected Sub btnPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try


            ' This steps back by PagerViewRange pages, a window, and never goes below page 1.
            If PreviousPage - PagerViewRange < 1 Then
                txtPageNumber.Text = FirstPage

            Else

                txtPageNumber.Text = PreviousPage - PagerViewRange
            End If
            SetPagerPropertiesforDataContainerBinding()
            RaiseEvent BindDataContainer()
            PopulatePager(txtPageNumber.Text)
            ' Pagercount is the new window start plus PagerViewRange, the next Next target;
            ' PreviousButtonSetting gets the old window start and returns the new one, so 7
            ' becomes 4 with a range of 3.
            NextPage = Pagercount
            PreviousPage = PreviousButtonSetting(PreviousPage)

        Catch ex As Exception

        End Try




    End Sub
    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Draws the window from the first page after the current one; NextPage 4 with range 3
        ' shows 4 to 6, then PreviousPage becomes 4 and NextPage 7.
        txtPageNumber.Text = CStr(NextPage)
        SetPagerPropertiesforDataContainerBinding()
        RaiseEvent BindDataContainer()
        Me.PopulatePager(NextPage)
        PreviousPage = NextPage
        NextPage = Pagercount
        ' Moving forward leaves pages before the window, so First and Prev are shown over what
        ' PopulatePager set.
        NextButtonSetting()


    End Sub
    Protected Sub btnLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLast.Click
        txtPageNumber.Text = CStr(PagerMaxPageIndex)
        SetPagerPropertiesforDataContainerBinding()
        RaiseEvent BindDataContainer()
        ' Recomputes the last page as ceiling(records / size), so 95 rows at 40 per page give
        ' 2.375 and thus page 3; the window starts there unless all pages fit in one window.
        Dim TotalPages As Double = Convert.ToDouble(PagerRecordCount) / CDbl(ddlPagerGridSize.SelectedValue)
        Dim intNextPage As Integer = (CInt(Math.Ceiling(TotalPages)))
        PopulatePager(intNextPage)
        PreviousPage = intNextPage
        LastButtonSetting()


    End Sub

    Protected Sub rptPager_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptPager.ItemCommand


        Dim lb As LinkButton
        ' Resets every link to enabled and inactive; the window is not redrawn here, so only the
        ' clicked link's style changes.
        For Each ri As RepeaterItem In rptPager.Items
            lb = CType(ri.FindControl("lnkPage"), LinkButton)
            lb.Enabled = True
            lb.CssClass = "pageinactive"
        Next

        ' The clicked item's CommandArgument becomes the current page before the host rebinds.
        txtPageNumber.Text = e.CommandArgument
        SetPagerPropertiesforDataContainerBinding()
        RaiseEvent BindDataContainer()
        Dim lbtn As LinkButton = CType(e.Item.FindControl("lnkPage"), LinkButton)
        lbtn.CssClass = "pageactive"


    End Sub
    ''' <summary>
    ''' Copies the typed page and chosen size into ViewState so BindDataContainer handlers see what
    ''' the user picked.
    ''' </summary>
    Private Sub SetPagerPropertiesforDataContainerBinding()
        PagerCurrentPage = CInt(txtPageNumber.Text)
        PagerDataContainerSize = CInt(ddlPagerGridSize.SelectedValue)
    End Sub
    ''' <summary>
    ''' Restores page 1 and the initial size of 40 in both ViewState and the controls.
    ''' </summary>
    Public Sub SetPagerFirstPage()
        PagerDataContainerSize = PagerInitialDataContainerSize
        PagerCurrentPage = FirstPage
        txtPageNumber.Text = CStr(PagerCurrentPage)
        ddlPagerGridSize.SelectedValue = PagerInitialDataContainerSize
    End Sub
    Public Sub PopulatePager(ByVal currentPage As Integer)


        ' Any value other than -1 is the page the window starts from.
        If currentPage = PagerHide Then
            divPager.Visible = False
        Else

            divPager.Visible = True


            Dim recordCount As Integer = Me.PagerRecordCount
            ' Decimal division keeps the fraction for rounding up: 95 records at 40 per page give
            ' 2.375, so 3 pages, and 0 records give 0.
            Dim totalPages As Double = CDbl(Decimal.Divide(recordCount, Decimal.Parse(ddlPagerGridSize.SelectedValue)))
            Dim pageCount As Integer = CInt(Math.Ceiling(totalPages))

            Dim tempList As List(Of ListItem) = New List(Of ListItem)()
            Dim start As Integer = 0
            Dim selectedPage As Integer = FirstPage
            lblTotalPages.Text = pageCount

            ' With one page or none, the else branch hides the links and all buttons.
            If pageCount > FirstPage Then
                selectedPage = currentPage
                ' When every page fits in one window, the window starts at page 1 whatever page
                ' was asked for; selectedPage keeps the asked-for page.
                If pageCount <= PagerViewRange Then
                    currentPage = FirstPage
                End If
                ' The window spans currentPage to currentPage + PagerViewRange - 1, filtered to
                ' 1..pageCount; 10 pages from page 9 list 9 and 10, leaving start at 12.
                Dim end1 As Integer = currentPage + Me.NonActivePageCount
                start = currentPage
                While (start <= end1)
                    If start <= pageCount AndAlso start >= FirstPage Then
                        ' The third ListItem argument is Enabled, false only for the selected
                        ' page.
                        tempList.Add(New ListItem(start.ToString(), start.ToString(), Not start = selectedPage))
                    End If
                    start = start + 1
                End While
                Pagercount = start
                rptPager.DataSource = tempList
                rptPager.DataBind()
                rptPager.Visible = True
                Dim count As Integer = 0
                For Each itmp As RepeaterItem In rptPager.Items
                    Dim lkb As LinkButton = CType(itmp.FindControl("lnkPage"), LinkButton)
                    ' Only the first link in the window gets the active style.
                    If count < 1 Then
                        lkb.CssClass = "pageactive"
                        count = count + 1
                    Else
                        lkb.CssClass = "pageinactive"
                    End If
                Next

                btnFirst.Visible = True
                btnPrev.Visible = True
                btnNext.Visible = True
                btnLast.Visible = True


                ' A window starting at page 1 resets PreviousPage and NextPage and hides First and
                ' Prev, since nothing lies before it.
                If currentPage = FirstPage Then
                    PreviousPage = FirstPage
                    NextPage = start
                    btnFirst.Visible = False
                    btnPrev.Visible = False

                    If (pageCount > start) Then

                        btnNext.Visible = True
                        btnLast.Visible = True


                    End If
                End If
                ' start > pageCount means the window reaches the last page, so Next and Last are
                ' hidden; with 10 pages, a window of 8 to 10 leaves start at 11.
                If start > pageCount Then

                    btnNext.Visible = False
                    btnLast.Visible = False

                End If

            Else
                rptPager.Visible = False
                btnFirst.Visible = False
                btnPrev.Visible = False
                btnNext.Visible = False
                btnLast.Visible = False
            End If

            ' When all pages fit in one window the links suffice, so every nav button is hidden,
            ' overriding the settings above.
            If pageCount <= PagerViewRange Then
                btnFirst.Visible = False
                btnPrev.Visible = False
                btnNext.Visible = False
                btnLast.Visible = False
            Else


                If currentPage <> FirstPage Then
                    btnFirst.Visible = True
                    btnPrev.Visible = True
                End If

                ' tempList.Count is at most PagerViewRange, so with range 3 and size 40 this test
                ' is false and Next/Last keep their earlier visibility.
                If Not (tempList.Count < CDbl(ddlPagerGridSize.SelectedValue) + 1) Then

                    btnNext.Visible = True
                    btnLast.Visible = True
                End If
            End If
        End If


    End Sub
    Public Sub NextButtonSetting()
        btnFirst.Visible = True
        btnPrev.Visible = True
    End Sub
    ''' <summary>
    ''' After jumping to the last page nothing follows, so Next and Last are hidden and First and
    ''' Prev are shown.
    ''' </summary>
    Public Sub LastButtonSetting()
        btnFirst.Visible = True
        btnPrev.Visible = True
        btnNext.Visible = False
        btnLast.Visible = False
    End Sub
    ''' <summary>
    ''' Returns the old window start minus PagerViewRange, or 1 if that would go below 1, so 7 gives
    ''' 4 and 3 gives 1; First and Prev are hidden only in the clamped or already-first case, and
    ''' Next and Last are always shown.
    ''' </summary>
    Public Function PreviousButtonSetting(ByVal prev As String) As String
        If Convert.ToInt32(prev) = FirstPage Then
            btnFirst.Visible = False
            btnPrev.Visible = False
        Else

            If Convert.ToInt32(prev) - PagerViewRange < FirstPage Then
                prev = FirstPage
                btnFirst.Visible = False
                btnPrev.Visible = False
            Else
                prev = Convert.ToInt32(prev) - PagerViewRange
                btnFirst.Visible = True
                btnPrev.Visible = True

            End If
        End If
        btnNext.Visible = True
        btnLast.Visible = True
        Return prev

    End Function

End Class
