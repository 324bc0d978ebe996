Imports BusinessLogicLayer
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO

Friend Class CalculateExcel : Implements IDisposable
    Private disposed As Boolean = False

    'Implement IDisposable.
    'Do not make this method Overridable.
    'A derived class should not be able to override this method.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize to
        ' take this object off the finalization queue
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Releases unmanaged and, optionally, managed resources.
    ''' </summary>
    ''' <param name="disposing"><c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.
        If Not Me.disposed Then
            ' If disposing equals true, dispose all managed
            ' and unmanaged resources.
            If disposing Then
                ' Dispose managed resources.
            End If
            ' Call the appropriate methods to clean up
            ' unmanaged resources here.
            ' If disposing is false,
            ' only the following code is executed.
            ' Note that this is not thread safe.
            '' Release unmanaged resources.
        End If
        disposed = True
    End Sub


    Private mspbl As New MSPBL
    Dim docDetails As New DataTable
    Dim objtaskbl As New TaskBL
    Sub Calculate(ByVal fullFilePath As String, ByVal HdTaskID As Integer, ByVal filename As String)
        Dim missing As Object = Type.Missing
        Dim xlApp As New Excel.Application
        Dim xlWorkBook As Excel.Workbook
        Dim xlWorkSheet As Excel.Worksheet


        xlWorkBook = xlApp.Workbooks.Add(missing)
        ' Removing any earlier file leaves SaveAs a fresh path for this task's sheet.
        If System.IO.File.Exists(fullFilePath) Then
            System.IO.File.Delete(fullFilePath)
        End If

        ''-----INSERTING INTO TABLE 
        CommonFunctions.SaveDocument(0, Constants.DocTypeID.Engineering_Task, HdTaskID, filename, "Task Attachment Utility")

        ' The workbook is written to disk while still empty. Cells are filled afterwards and reach
        ' the file only through the Save further down.
        xlWorkBook.SaveAs(fullFilePath, missing, missing, missing, missing, missing, Excel.XlSaveAsAccessMode.xlNoChange, missing, missing, missing, missing, missing)

        ' Dir returns an empty string when no file matches, so nothing is filled and no download
        ' is sent unless SaveAs produced the file.
        If Dir(fullFilePath) <> "" Then


            xlWorkSheet = xlWorkBook.Sheets(1)

            ' Cells on the application address the active sheet of the new workbook. Row 1 holds
            ' the headers and row 2 their values. Rows 3–5 hold labels in column A and values in
            ' column B.
            xlApp.Cells(1, 1).Value = "Task No"
            xlApp.Cells(1, 2).Value = "Task Name"
            xlApp.Cells(1, 3).Value = "UNIT"
            xlApp.Cells(1, 4).Value = "Task Qty"

            xlApp.Cells(2, 1).Value = Val(HdTaskID)

            xlApp.Cells(3, 1).Value = "PROJECT NAME : "
            xlApp.Cells(4, 1).Value = "SUBPROJECT NAME : "
            xlApp.Cells(5, 1).Value = "PAYING COMPANY : "

            Dim strQuery As String = ""
            strQuery = "Select T.Tasknm,T.VOLOFWORK, P.Projnm, C.Name Company_Name, U.Unit_Name"
            strQuery += " From HighriseEngineering..Task T"
            strQuery += " INNER JOIN HighriseEngineering..Project P ON T.PROJNO = P.Projno"
            strQuery += " INNER JOIN accounts..Company C ON P.Company_No = C.Company_No"
            strQuery += " LEFT OUTER JOIN HighriseEngineering..Unit_Lib U ON T.Unit_Code = U.Unit_No"
            strQuery += " Where T.TaskNo = " & Val(HdTaskID) & ""

            Dim dt As DataTable
            dt = objtaskbl.TaskDetailsForExcel(strQuery)

            ' When the task is not found, only the labels and the task number are written.
            If dt.Rows.Count > 0 Then
                xlApp.Cells(2, 2).Value = Trim(dt.Rows(0).Item("tasknm"))
                xlApp.Cells(2, 3).Value = Trim(dt.Rows(0).Item("unit_name").ToString())
                xlApp.Cells(2, 4).Value = Val(dt.Rows(0).Item("VOLOFWORK"))
                xlApp.Cells(3, 2).Value = Trim(dt.Rows(0).Item("ProjNm"))
                ' The query selects no subproject column, so B4 stays empty.
                xlApp.Cells(4, 2).Value = ""
                xlApp.Cells(5, 2).Value = Trim(dt.Rows(0).Item("Company_Name"))
            End If

            With xlApp
                ' The header row A1:D1 gets bold text and a thick bottom border.
                .Range("A1", .Cells(1, 4)).Select()
                With .Selection.Font
                    .FontStyle = "Bold"
                End With
                With .Selection
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThick
                End With

                ' ColumnWidth on a range sets the whole columns, here A through D.
                .Range("A1", .Cells(5, 4)).Select()
                With .Selection
                    .ColumnWidth = 20
                End With

            End With
            ' Save must come before Close so the filled cells reach the file.
            xlWorkBook.Save()
            xlWorkBook.Close()
            xlApp.Quit()

            releaseObject(xlApp)
            releaseObject(xlWorkBook)
            releaseObject(xlWorkSheet)

            ' The file is sent only after Excel has closed it.
            OpenExcelFile(fullFilePath)
        End If
    End Sub
    ''' <summary>
    ''' If the file is missing nothing is sent. Any exception is caught and discarded, so the caller
    ''' gets no signal.
    ''' </summary>
    Private Sub OpenExcelFile(ByVal strFilePath As String)
        Dim FI As New FileInfo(strFilePath)
        Try
            If FI.Exists Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.AddHeader("Content-Disposition", "attachment; filename=\" & FI.Name)
                System.Web.HttpContext.Current.Response.AddHeader("Content-Length", FI.Length.ToString)
                System.Web.HttpContext.Current.Response.ContentType = "application/ms-excel"
                System.Web.HttpContext.Current.Response.TransmitFile(FI.FullName)
            End If
        Catch Exp As Exception
        Finally
        End Try
    End Sub
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub


End Class
