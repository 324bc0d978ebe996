' Forwards report calls to ReportsDL, creating a new data-layer object for every call. These
' update estimated cost for a project, list categories by library, insert task variance rows, read
' the on-apply table by type and read a task's name. Results are returned as the data layer gives
' them.
Imports DataAccessLayer
Imports HighriseEntityFramework

Public Class ReportBL
    Public Function UpdateEstimatedCost(ByVal intProjectId As Integer) As Integer
        Dim objReportsDL As New ReportsDL
        ' Takes only a project id and returns the data layer's Integer result.
        Return objReportsDL.UpdateEstimatedCost(intProjectId)
    End Function
    Public Function GetCategoryListLibraryWise(ByVal intLibno As Integer) As DataTable
        Dim objReportsDL As New ReportsDL
        Return objReportsDL.GetCategoryListLibraryWise(intLibno)
    End Function
    Public Function TaskVaraince_Insert(ByVal intTaskNo As Integer, ByVal strLoginname As String, ByVal intTypeid As Integer, ByVal intProjectId As Integer, ByVal HostName As String, ByVal Status As String, ByVal DateType As Integer,
                                        ByVal From_date As DateTime, ByVal To_date As DateTime, ByVal GUID As Integer, ByVal AmtWithoutTax As Integer) As Integer
        Dim objReportsDL As New ReportsDL
        ' Eleven values go to the data layer in the order received. The amount without tax is an
        ' Integer, so callers must round any fractional amount before calling.
        Return objReportsDL.TaskVaraince_Insert(intTaskNo, strLoginname, intTypeid, intProjectId, HostName, Status, DateType, From_date, To_date, GUID, AmtWithoutTax)

    End Function
    Public Function GetOnApply(ByVal type As Integer) As DataTable
        Dim objReportsDL As New ReportsDL


        ' The type value is forwarded unchecked.
        Return objReportsDL.GetOnApply(type)

    End Function
    Public Function GetTaskName(intTaskno As Integer) As DataTable
        Dim objReportsDL As New ReportsDL
        Return objReportsDL.GetTaskName(intTaskno)
    End Function

End Class
