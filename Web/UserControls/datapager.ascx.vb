' Renders a numbered page-link bar for a grid. PopulatePager works out the page count, binds a
' window of up to ten page links into the repeater, marks the selected page and sets the
' visibility of the First/Prev/Next/Last links. Clicks on those links and on page links are not
' acted on here; each is forwarded to the host page as an event. The public ButtonSetting methods
' let the host change link visibility afterwards, and PreviousButtonSetting also computes where
' the previous window starts.
Imports Microsoft.VisualBasic
Imports System.Linq
Imports System.Collections.Generic
Imports System.Web.UI.WebControls

Public Class GridViewPager
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnFirst As LinkButton
    Protected WithEvents btnPrev As LinkButton
    Protected WithEvents rptPager As Repeater
    Protected WithEvents btnNext As LinkButton
    Protected WithEvents btnLast As LinkButton

    Private intPagSize As Integer
    Private intPagNumber As Integer
    Private intPagIndex As Integer
    Private strMessage As String
    Private str As String
    Private TableDimension As String
    Private ControlNm As String

    ''' <summary>
    ''' Width of the page-link window, and the step PreviousButtonSetting moves back by.
    ''' </summary>
    Public ReadOnly Property PagerViewRange() As Integer
        Get
            Return 10
        End Get
    End Property

    ''' <summary>
    ''' Offset from the window's first page to its last, so the loop in PopulatePager spans ten
    ''' pages (start through start+9).
    ''' </summary>
    Public ReadOnly Property NonActivePageCount() As Integer
        Get
            Return 9
        End Get
    End Property

    Public ReadOnly Property FirstPage() As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' PopulatePager takes its page size from its own parameter, not from this property.
    ''' </summary>
    Public Property PageSize() As Integer
        Get
            Return intPagSize
        End Get
        Set(ByVal value As Integer)
            intPagSize = value
        End Set
    End Property

    Public Property PageNumber() As Integer
        Get
            Return intPagNumber
        End Get
        Set(ByVal value As Integer)
            intPagNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Any exception thrown by the host's handler is rethrown here, as Next and Last let it
    ''' propagate.
    ''' </summary>
    Protected Sub btnFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent GridViewPagerbtnFirst_Click()
        Catch ex As Exception
            Throw

        End Try
    End Sub

    Protected Sub btnPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent GridViewPagerbtnPrev_Click()
        Catch ex As Exception
            Throw

        End Try
    End Sub

    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent GridViewPagerbtnNex_Click()
    End Sub

    Public Event GridViewPagerbtnFirst_Click()
    Public Event GridViewPagerbtnPrev_Click()
    Public Event GridViewPagerbtnNex_Click()
    Public Event GridViewPagerbtnLast_Click()
    Protected Sub btnLast_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent GridViewPagerbtnLast_Click()
    End Sub

    ''' <summary>
    ''' Raised by PopulatePager with the page number just past the end of the window.
    ''' </summary>
    Public Event ViewStateCount(ByVal count As Integer)
    ''' <summary>
    ''' Raised only when the window starts at page 1, with 1 and the page just past the window.
    ''' </summary>
    Public Event PrevNextCount(ByVal prev As Integer, ByVal nxt As Integer)

    ''' <summary>
    ''' Every page link is first reset to enabled and inactive, which undoes the disabled state
    ''' PopulatePager gives the selected page. The host handler then runs, and only after it returns
    ''' is the clicked link styled active.
    ''' </summary>
    Protected Sub rptPager_ItemCommand(ByVal source As Object, ByVal e As RepeaterCommandEventArgs) Handles rptPager.ItemCommand
        Dim lnkbtnResult As LinkButton

        For Each ll As RepeaterItem In rptPager.Items
            Dim lnkbtnPaging As LinkButton = CType(ll.FindControl("lnkPage"), LinkButton)
            lnkbtnPaging.Enabled = True
            lnkbtnPaging.CssClass = "pageinactive"
        Next

        RaiseEvent GridViewrptPager_ItemCommand_Click(source, e)
        lnkbtnResult = CType(e.Item.FindControl("lnkPage"), LinkButton)
        lnkbtnResult.CssClass = "pageactive"
    End Sub

    Public Event GridViewrptPager_ItemCommand_Click(ByVal source As Object, ByVal e As RepeaterCommandEventArgs)

    Public Sub PopulatePager(ByVal recordCount As Integer, ByVal currentPage As Integer, ByVal pageSize As String)
        Dim lnkbtnPaging As LinkButton
        Dim intStart As Integer
        ' Integer divided by Decimal gives Decimal division, so 95 records at "10" per page is
        ' 9.5, rounded up to 10 pages. A non-numeric pageSize throws on parsing, and "0" throws on
        ' division.
        Dim dblPageCount As Double = CType(recordCount / Decimal.Parse(pageSize), Double)
        Dim pageCount As Integer = CInt(Math.Ceiling(dblPageCount))
        Dim pages As New List(Of ListItem)()
        intStart = 0
        Dim p As Integer = FirstPage

        Dim i As Integer
        ' With one page or none, the else branch hides the repeater and all four navigation links.
        If (pageCount > FirstPage) Then
            p = CInt(currentPage)

            ' When everything fits in one window, the window is forced to start at page 1 whatever
            ' page was asked for.
            If (pageCount <= PagerViewRange) Then
                currentPage = FirstPage
            End If
            ' After the loop, intStart is one past the window's end (currentPage+10). For 25 pages
            ' and currentPage 21, pages 21–25 are added and intStart ends at 31.
            For intStart = currentPage To currentPage + NonActivePageCount
                If (intStart <= pageCount AndAlso intStart >= FirstPage) Then
                    ' The third argument disables the link for the page being shown.
                    pages.Add(New ListItem(intStart.ToString(), intStart.ToString(), (intStart <> p)))
                End If
            Next

            ' Only the first ten lines of this PopulatePager comment are omitted? No: the window's
            ' page numbers above are skipped when they fall outside 1..pageCount.
            RaiseEvent ViewStateCount(intStart)

            rptPager.DataSource = pages
            rptPager.DataBind()

            rptPager.Visible = True
            i = 0
            For Each ri As RepeaterItem In rptPager.Items
                lnkbtnPaging = CType(ri.FindControl("lnkPage"), LinkButton)
                ' Only the link for the selected page gets the active style.
                If (pages(i).Value = p.ToString()) Then
                    lnkbtnPaging.CssClass = "pageactive"
                Else
                    lnkbtnPaging.CssClass = "pageinactive"
                End If
                i += 1
            Next
            btnFirst.Visible = True
            btnPrev.Visible = True
            btnNext.Visible = True
            btnLast.Visible = True
            If (currentPage = FirstPage) Then
                RaiseEvent PrevNextCount(FirstPage, intStart)
                btnFirst.Visible = False
                btnPrev.Visible = False
                If (pageCount > intStart) Then
                    btnNext.Visible = True
                    btnLast.Visible = True
                End If
            End If
            ' A window that runs past the last page means there is nothing further, so Next and
            ' Last are hidden.
            If (intStart > pageCount) Then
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

        ' This block runs after the branch above and overrides it. With ten pages or fewer, all
        ' navigation links are hidden. Otherwise First/Prev show unless the window starts at page
        ' 1, and Next/Last show while intStart is at most pageCount. For example, with 25 pages
        ' and currentPage 11, intStart is 21, so all four links are shown.
        If (pageCount <= PagerViewRange) Then
            btnFirst.Visible = False
            btnPrev.Visible = False
            btnNext.Visible = False
            btnLast.Visible = False
        Else
            If (Not currentPage = FirstPage) Then
                btnFirst.Visible = True
                btnPrev.Visible = True
            End If
            If (intStart <= pageCount) Then
                btnNext.Visible = True
                btnLast.Visible = True
            End If
        End If
    End Sub

    Public Sub NextButtonSetting()

        btnFirst.Visible = True
        btnPrev.Visible = True
    End Sub

    Public Sub LastButtonSetting()
        btnFirst.Visible = True
        btnPrev.Visible = True
        btnNext.Visible = False
        btnLast.Visible = False
    End Sub

    ''' <summary>
    ''' Takes the current window start and returns the previous one: the start minus 10, clamped to
    ''' page 1. For example, "15" gives "5" with First/Prev shown, while "7" gives "1" with
    ''' First/Prev hidden. Next/Last are always shown, and a non-numeric prev throws on conversion.
    ''' </summary>
    Public Function PreviousButtonSetting(ByVal prev As String) As String
        If (Convert.ToInt32(prev) = FirstPage) Then
            btnFirst.Visible = False
            btnPrev.Visible = False
        Else
            If ((Convert.ToInt32(prev) - PagerViewRange) < FirstPage) Then
                prev = CStr(FirstPage)
                btnFirst.Visible = False
                btnPrev.Visible = False
            Else
                prev = CStr(Convert.ToInt32(prev) - PagerViewRange)
                btnFirst.Visible = True
                btnPrev.Visible = True
            End If
        End If
        btnNext.Visible = True
        btnLast.Visible = True
        Return prev
    End Function

End Class
