Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Generic

''' <summary>
''' Builds jQuery script text on the server and registers it with the page's ScriptManager so that,
''' in the browser, a fixed-position copy of a grid's header rows stays at the top of the window
''' while the grid scrolls past. The three shared properties are concatenated into that text when it
''' is built, so they must be set before FreezeTableHeader runs; being Shared, their values persist
''' across requests in the application domain.
''' </summary>
Public Class GridHelper
    ''' <summary>
    ''' Image shown in the frozen header; if left empty, InitFreezingParameters sets a relative
    ''' default path.
    ''' </summary>
    Private Shared m_FreezeIconURL As String
    Public Shared Property FreezeIconURL() As String
        Get
            Return m_FreezeIconURL
        End Get
        Set(value As String)
            m_FreezeIconURL = value
        End Set
    End Property

    ''' <summary>
    ''' Used for both the alt and title of the freeze icon; it lands inside single-quoted JavaScript
    ''' strings, so it must not contain a single quote or a line break.
    ''' </summary>
    Private Shared _freezeTooltip As String = "Header Row is freezing on top...Click on this icon to stop freezing grid if it is not convenient to you"
    Public Shared Property FreezeTooltip() As String
        Get
            Return _freezeTooltip
        End Get
        Set(value As String)
            _freezeTooltip = value
        End Set
    End Property

    ''' <summary>
    ''' Image swapped in on mouseover of the freeze icon; mouseout restores FreezeIconURL.
    ''' </summary>
    Private Shared m_HighlightFreezeIconURL As String
    Public Shared Property HighlightFreezeIconURL() As String
        Get
            Return m_HighlightFreezeIconURL
        End Get
        Set(value As String)
            m_HighlightFreezeIconURL = value
        End Set
    End Property

    ''' <summary>
    ''' Entry point for a page: fills default icon URLs, registers the shared script functions, then
    ''' registers one startup script per grid setting. The order matters because the URLs are read
    ''' while the shared script text is built. An empty list still registers the shared functions
    ''' but binds no grid.
    ''' </summary>
    Public Shared Sub FreezeTableHeader(ByVal objGridHeaderFreezeSettingList As List(Of HeaderFreezeParameters))
        InitFreezingParameters()
        ' The shared script uses a fixed registration key, so calling FreezeTableHeader again
        ' within the same request adds no second copy, because RegisterStartupScript ignores a
        ' repeated type and key.
        InitTableFreezingScript()

        For Each objParameters As HeaderFreezeParameters In objGridHeaderFreezeSettingList
            ' Each grid class gets its own script and handlers, and one setting covers every table
            ' carrying that class on the page.
            ProcessFreezingTable(objParameters)
        Next
    End Sub

    Private Shared Sub InitFreezingParameters()
        Dim curPage As Page = HttpContext.Current.Handler

        ' Only unset values are defaulted, so URLs assigned before the first call are kept;
        ' because the fields are Shared, a default written here stays for later requests.
        If FreezeIconURL Is Nothing OrElse FreezeIconURL = "" Then
            FreezeIconURL = "Images/icon_freeze_inactive.png"
        End If

        If HighlightFreezeIconURL Is Nothing OrElse HighlightFreezeIconURL = "" Then
            HighlightFreezeIconURL = "Images/icon_freeze.png"
        End If
    End Sub

    ''' <summary>
    ''' Registers the JavaScript helpers that each per-grid script calls. CloneTable copies the
    ''' whole table into a fixed-position div whose id is the table's freeze_id plus '_frozen'. It
    ''' hides the copy's data rows to measure the header height, then sizes the div to that height
    ''' plus 1 pixel, so overflow hidden leaves only the header rows visible. SyncTableSize sets the
    ''' copy's width to the table's width plus both border widths, which turns percentage or empty
    ''' widths into pixels.
    ''' </summary>
    Private Shared Sub InitTableFreezingScript()
        ' HttpContext.Current.Handler is taken to be a Page, so this needs a live request served
        ' by a page.
        Dim curPage As Page = HttpContext.Current.Handler
        ' HandleScroll caches the header row's first top offset in the table attribute
        ' gridview_header_top_position, so layout changes above the grid after the first scroll
        ' are not re-measured. It gives each table a freeze_id made of Date.now() plus a page-wide
        ' counter, so tables sharing a CSS class still get distinct frozen copies. The per-table
        ' lastScrollLeft attribute keeps horizontal tracking separate when several grids are on
        ' the page.
        Dim scriptCode As String

        ' The copy is shown only while scrollTop is at least header top plus header row height
        ' minus freezingPosition, and below header top plus table height minus header row height.
        ' With header top 200, row height 30, freezingPosition 0 and table height 500, it shows
        ' for scrollTop 230 up to 669. On first need, CloneTable builds it, data rows are hidden,
        ' and an optional icon is added; clicking the icon sets freezing='stop' and reruns
        ' HandleScroll to hide the copy. The left edge is the table offset minus document
        ' scrollLeft, because fixed positioning is relative to the viewport.
        scriptCode = "
            <script type=""text/javascript"">
                function getInternetExplorerVersion() // Returns the version of Internet Explorer or a -1 (indicating the use of another browser).
                {
                  var rv = -1; // Return value assumes failure.
                  if (navigator.appName == 'Microsoft Internet Explorer')
                  {
                    var ua = navigator.userAgent;
                    var re  = new RegExp('MSIE ([0-9]{1,}[\.0-9]{0,})');
                    if (re.exec(ua) != null)
                      rv = parseFloat( RegExp.$1 );
                  }
                  return rv;
                }

               function CloneTable(objTable, jHeaderRow, freezingPosition, headerRowOutOfSight_CssClass)
                {
                    var clonedTable = objTable.clone();
                    clonedTable.css('margin-top', '0px'); //IMPORTANT: Remove margin-top
                    clonedTable.css('margin-left', '0px'); //Remove margin-left

                    var divFrozenTable = jQuery('<div />');
                    divFrozenTable.attr('id', objTable.attr('freeze_id') + '_frozen');
                    divFrozenTable.append(clonedTable);

                    var tr = clonedTable.find('tr');
                    var totalHeaderRows = 0;
                    tr.each(function(){
                        if($(this).find('th').size() > 0){
                               totalHeaderRows+=1;
                        }
                    });


                    //divFrozenTable.css('border', 'solid 1px blue');
                    divFrozenTable.css('width', 'auto');
                    divFrozenTable.css('overflow', 'hidden');
                    divFrozenTable.css('top', freezingPosition + 'px');
                    divFrozenTable.css('left', objTable.offset().left);

                    divFrozenTable.css('position', 'fixed');
                    jQuery(document.body).append(divFrozenTable);

                    //This block is used to measure the precise height of the header rows container.
                    //First, must turn off Display.
                    tr.each(function(){
                         if($(this).find('td').size() > 0){
                            $(this).css('display','none');
                        }
                    });

                    //Now get the real offset height
                    var realHeaderHeight = clonedTable.css('height');

                    //Restore to the status quo
                    tr.each(function(){
                         if($(this).find('td').size() > 0){
                            $(this).css('display','');
                        }
                    });

                    //Now set the height for the new layer that wraps the cloned table
                    divFrozenTable.css('height', (parseInt(realHeaderHeight.replace('px','')) + 1) + 'px');

                    if(headerRowOutOfSight_CssClass != '')
                    {
                        var th = clonedTable.find('tr th')
                        th.parent().addClass(headerRowOutOfSight_CssClass);
                    }   

                    //Don't forget to sync table's size once again to avoid the auto-resized value set (for example: width='100%' or width='')
                    SyncTableSize(objTable);
                    return divFrozenTable;
                }

                function SyncTableSize(objTable)
                {
                    if(objTable.attr('freeze_id') != null)
                    {
                        var divFrozenTable = $('#' + objTable.attr('freeze_id') + '_frozen');

                        var clonedTable = divFrozenTable.children(0);
                        var tableRenderedWidth = objTable.css('width');

                        //If width contains '%' or just empty value set (like width=''), must sync the width value between actual table and cloned table
                        clonedTable.css('width', (parseInt(objTable.width()) + parseInt(objTable.css('border-left-width')) + parseInt(objTable.css('border-right-width'))) + 'px');
                    }
                } 

                function HandleScroll(curTable, headerRowOnSight_CssClass, headerRowOutOfSight_CssClass, freezingPosition, ShowTableFreezingIcon)
                {
                    try{
                        var jHeaderRow = curTable.find('tr.' + headerRowOnSight_CssClass + ' th');
                        //var jLastRow = curTable.find('tr:last');
                        //var jHeaderRow = $('table.' + tableCssClass + ' tr:first').find('th');
                        var gridview_header_top_position = 0;

                        if(curTable.attr('gridview_header_top_position') == null)
                        {
                              gridview_header_top_position = jHeaderRow.offset().top;
                              curTable.attr('gridview_header_top_position', gridview_header_top_position);
                        }
                        else
                              gridview_header_top_position = curTable.attr('gridview_header_top_position');

                        var tableHeight = parseInt(curTable.height());

                        if(curTable.attr('freeze_id') == null)
                        {
                            window.freezeIdCounter = (window.freezeIdCounter || 0) + 1;
                            curTable.attr('freeze_id', Date.now() + '_' + window.freezeIdCounter);
                        }

                        var divFrozenTable;
                        divFrozenTable = $('#' + curTable.attr('freeze_id') + '_frozen');



                        var stopFreezing = false;
                        if(curTable.attr('freezing') == 'stop') 
                        {       
                            stopFreezing = true;
                            if(jHeaderRow.attr('vertical-scrolling') == 'false') return; //exit at once
                        } 

                        if (!stopFreezing & 
                            $(window).scrollTop() >= parseInt(gridview_header_top_position) + jHeaderRow.parent().height() - freezingPosition & 
                            $(window).scrollTop() < (parseInt(gridview_header_top_position) + tableHeight - jHeaderRow.parent().height())
                            )
                        {
                                if(divFrozenTable != undefined && divFrozenTable.length > 0)
                                {
                                    divFrozenTable.css('display','');
                                }
                                else
                                {
                                    divFrozenTable = CloneTable(curTable, jHeaderRow, freezingPosition, headerRowOutOfSight_CssClass);

                                    var tr = divFrozenTable.find('table tr');
                                    tr.each(function(){
                                         if($(this).find('td').size() > 0){
                                            $(this).css('visibility','hidden');

                                             //Hot fix for FireFox...
                                             //var td = $(this).find('td');
                                             //td.each(function(){
                                                //$(this).css('border-color','transparent'); //Cut off the unwanted vertical cell border
                                             //});
                                             //End of hot fix
                                        }
                                    });

                                    if(ShowTableFreezingIcon)
                                    {
                                        var lastHeaderCells = divFrozenTable.find('table tr th:last-child');
                                        var lastHeaderCell = lastHeaderCells[0];

                                        //if(lastHeaderCell.childNodes.length == 0)
                                        //{
                                        var oImg=document.createElement('img');
                                        oImg.setAttribute('id', 'imgFreezeIcon');
                                        oImg.setAttribute('src', '" & FreezeIconURL & "');
                                        oImg.setAttribute('alt', '" & FreezeTooltip & "');
                                        oImg.setAttribute('title', '" & FreezeTooltip & "');
                                        oImg.setAttribute('onmouseover', ""this.src='" & HighlightFreezeIconURL & "'"");
                                        oImg.setAttribute('onmouseout', ""this.src='" & FreezeIconURL & "'"");
                                        oImg.style.position = 'absolute';
                                        oImg.style.right = oImg.offsetWidth + 'px';

                                        lastHeaderCell.appendChild(oImg);
                                        //}

                                        lastHeaderCells.find('#imgFreezeIcon').each(function() 
                                        {
                                            $(this).click(function() {
                                                curTable.attr('freezing','stop');
                                                alert('Grid Header Row freezing has stopped.');
                                                HandleScroll(curTable, headerRowOnSight_CssClass, headerRowOutOfSight_CssClass, freezingPosition, ShowTableFreezingIcon);
                                            });
                                        });
                                    }

                                    divFrozenTable.css('display','');
                                }
                        }
                        else
                        {
                                if(divFrozenTable != undefined && divFrozenTable.length > 0)
                                    divFrozenTable.css('display','none');
                        }

                        //NOTE: lastScrollLeft must be associated with each table one by one. Otherwise, it is mixed up when there are multiple tables on the same page
                        var left_scrolling = $(document).scrollLeft();
                        if(curTable.attr('lastScrollLeft') == null || curTable.attr('lastScrollLeft') == 'undefined')
                        {
                           curTable.attr('lastScrollLeft', $(document).scrollLeft());
                        }

                        //Re-calculate the Left position of cell when scroll horizontally.
                        var documentScrollLeft = $(document).scrollLeft();
                        if(documentScrollLeft != curTable.attr('lastScrollLeft'))
                        {
                            left_scrolling = documentScrollLeft - curTable.attr('lastScrollLeft');
                            curTable.attr('lastScrollLeft', documentScrollLeft);
                        }

                        if(divFrozenTable != undefined && divFrozenTable.length > 0)
                            divFrozenTable.css('left', (parseInt(curTable.offset().left) - $(document).scrollLeft()) + 'px');
                    } catch(e) {alert(e);}
                }
            </script>
        "

        ' addScriptTags is False because the text already carries its own script element; the
        ' functions it defines are global, so the per-grid scripts registered after it can call
        ' them.
        ScriptManager.RegisterStartupScript(curPage, curPage.GetType(), "script_table_freezing_preSetup", scriptCode, False)
    End Sub

    ''' <summary>
    ''' Emits a grid-specific script that, on document ready, removes frozen copies left over for
    ''' tables of the given CSS class and binds scroll and resize handlers under the namespace
    ''' freeze_ plus that class. Unbinding that namespace before binding means that re-registering
    ''' the same class, for example after the tables are re-created, replaces the handlers instead
    ''' of stacking them, while other grids' handlers stay bound.
    ''' </summary>
    Private Shared Sub ProcessFreezingTable(ByVal objParameters As HeaderFreezeParameters)
        Dim curPage As Page = HttpContext.Current.Handler
        Dim scriptCode As String

        ' Boolean.ToString gives True or False, which is lowered here into a JavaScript boolean
        ' literal; FreezingPosition is inserted as a quoted string that the script uses as a pixel
        ' offset from the top of the window. Values are concatenated directly into the script, so
        ' class names must not contain quotes. The resize handler also calls SyncTableSize so the
        ' copy follows a table whose width depends on the window, and the script uses $, so jQuery
        ' must be loaded on the page.
        scriptCode = "
             <script type=""text/javascript"">
                $(document).ready(function() {
                    var tableCssClass = '" & objParameters.GridCss_Class & "';
                    var ShowTableFreezingIcon = " & objParameters.ShowTableFreezingIcon.ToString.ToLower & ";
                    var headerRowOnSight_CssClass = '" & objParameters.HeaderRowOnSight_CssClass & "';
                    var headerRowOutOfSight_CssClass = '" & objParameters.HeaderRowOutOfSight_CssClass & "';
                    var freezingPosition = '" & objParameters.FreezingPosition & "';

                    //Remove all the cloned tables if the orginal tables are re-created.
                    $('table.' + tableCssClass).each(function(){
                        var objTable = $(this);
                        if(objTable.attr('freeze_id') != null)
                        {
                            var divFrozenTable = $('#' + objTable.attr('freeze_id') + '_frozen');
                            divFrozenTable.remove();
                        }
                    });

                    $(window).unbind('scroll.freeze_' + tableCssClass).bind('scroll.freeze_' + tableCssClass, function a() 
                    {
                        $('table.' + tableCssClass).each(function(){
                            var objTable = $(this);
                            HandleScroll(objTable, headerRowOnSight_CssClass, headerRowOutOfSight_CssClass, freezingPosition, ShowTableFreezingIcon);
                        }); //End of Table traversing loop
                    });

                    $(window).unbind('resize.freeze_' + tableCssClass).bind('resize.freeze_' + tableCssClass, function () { 
                        $('table.' + tableCssClass).each(function(){
                            var objTable = $(this);
                            HandleScroll(objTable, headerRowOnSight_CssClass, headerRowOutOfSight_CssClass, freezingPosition, ShowTableFreezingIcon);

                            var objTable = $(this);
                            //Don't forget to sync table's size to avoid the auto-resized value set (for example: width='100%' or width='')
                            SyncTableSize(objTable);
                        });
                    });
                }); 
            </script>
            "

        ' The key includes the grid's CSS class, so different grids register separately while a
        ' second setting with the same class in one request is ignored.
        ScriptManager.RegisterStartupScript(curPage, curPage.GetType(), "script_table_freezing_" & objParameters.GridCss_Class.ToString, scriptCode, False)
    End Sub
End Class
