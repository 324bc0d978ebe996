' Passes schedule import and export, file path, queued-task and date-update requests to
' DataAccessLayer.MSPDL and returns that layer's result without reading or changing it. Every
' method creates its own MSPDL instance, so this class keeps no state between calls. Nothing here
' imposes an order on its methods, so any sequence the stored data needs must be kept by the
' caller or the data layer. Exceptions raised by MSPDL reach the caller directly.
Imports Microsoft.VisualBasic

''' <summary>
''' MSPBL has no fields, so a shared instance and a new instance per request behave the same here.
''' </summary>
Public Class MSPBL
    Public Function GetMPDPath(ByVal intProjNo As Integer) As String
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetMPDPath(intProjNo)
    End Function
    ''' <summary>
    ''' The predecessor string is forwarded without being parsed or validated, so it must already be
    ''' in whatever format MSPDL expects.
    ''' </summary>
    Function SP_webgetpredecessorlink(ByVal TaskNo As Integer, ByVal predecessor As String) As DataTable
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.SP_webgetpredecessorlink(TaskNo, predecessor)
    End Function
    Function Export(ByVal strTreeId As String) As String
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.Export(strTreeId)
    End Function
    ''' <summary>
    ''' Takes the same tree id as Export and also forwards GUID, user name and host name unchanged.
    ''' </summary>
    Function ExportToExl(ByVal strTreeId As String, ByVal GUID As Integer, ByVal UserName As String, ByVal HostName As String) As String
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.ExportToExl(strTreeId, GUID, UserName, HostName)
    End Function

    ''' <summary>
    ''' Every identifier arrives as a String; the method does not convert or check it before it
    ''' reaches the data layer.
    ''' </summary>
    Function TaskExportToExl(ByVal ProjectId As String, ByVal TaskId As String, ByVal TreeId As String, ByVal GUID As Integer, ByVal Type As String) As DataTable
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.TaskExportToExl(ProjectId, TaskId, TreeId, GUID, Type)
    End Function

    ''' <summary>
    ''' Takes the same tree id as Export but returns MSPDL's DataSet instead of a String.
    ''' </summary>
    Function MSPExport(ByVal strTreeId As String) As DataSet
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.MSPExport(strTreeId)
    End Function
    ''' <summary>
    ''' Dates, duration and ID are forwarded as given, with no check here that finish_date falls
    ''' after st_date or that the duration matches the two dates.
    ''' </summary>
    Public Function MSPImportInsert(ByVal dblNumber As Double, ByVal st_date As Date, ByVal duration As Long, ByVal finish_date As Date, ByVal predecessors As String, ByVal ID As Long) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.MSPImportInsert(dblNumber, st_date, duration, finish_date, predecessors, ID)
    End Function
    Public Function SetMPDPath(ByVal intProjNo As Integer, ByVal strPath As String) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.SetMPDPath(intProjNo, strPath)
    End Function
    ''' <summary>
    ''' No return type is declared, so callers get the result as Object and must cast it to use it.
    ''' </summary>
    Public Function MSPImport()
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.MSPImport
    End Function
    Public Function GetTaskToHighrise() As DataTable
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetTaskToHighrise
    End Function
    ''' <summary>
    ''' Forwards a single task number and returns MSPDL's integer result.
    ''' </summary>
    Public Function RemoveTaskFromTaskToHighrise(ByVal intTaskNo As Integer) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.RemoveTaskFromTaskToHighrise(intTaskNo)
    End Function
    Public Function GetNumber1FromTaskToHighrise(ByVal intId As Integer) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetNumber1FromTaskToHighrise(intId)
    End Function
    Public Function ScheduleInsert(ByVal intTaskNo As Integer, ByVal intDependency As Integer, ByVal intReference As Integer, ByVal intLag As Integer, ByVal strCritical As String) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.ScheduleInsert(intTaskNo, intDependency, intReference, intLag, strCritical)
    End Function
    ''' <summary>
    ''' Takes no filter arguments, so MSPDL alone decides which rows are affected.
    ''' </summary>
    Public Function RemoveAllFromtasksToHighrise() As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.RemoveAllFromtasksToHighrise()
    End Function
    Public Function RemoveScheduleForUpdateHighrise(ByVal intNumber1 As Integer, ByVal intDependancy As Integer) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.RemoveScheduleForUpdateHighrise(intNumber1, intDependancy)
    End Function
    Public Function GetTaskStatusForUpdateHighrise(ByVal intNumber1 As Integer) As DataTable
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetTaskStatusForUpdateHighrise(intNumber1)
    End Function
    ''' <summary>
    ''' Sends a start date, a finish date and a duration without checking that they agree: a start
    ''' on day 1, a finish on day 5 and a duration of 2 are all forwarded as given.
    ''' </summary>
    Public Function UpdateStartAndFinishDateForMSPUpdateHighrise(ByVal st_date As Date, ByVal finish_date As Date, ByVal intDuration As Integer, ByVal intNumber1 As Integer) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.UpdateStartAndFinishDateForMSPUpdateHighrise(st_date, finish_date, intDuration, intNumber1)
    End Function
    ''' <summary>
    ''' Like the method above but without a start date; the finish date and duration are likewise
    ''' not checked against each other.
    ''' </summary>
    Public Function UpdateFinishDateForMSPUpdateHighrise(ByVal finish_date As Date, ByVal intDuration As Integer, ByVal intNumber1 As Integer) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.UpdateFinishDateForMSPUpdateHighrise(finish_date, intDuration, intNumber1)
    End Function
    ''' <summary>
    ''' No return type is declared, so the result reaches callers as Object.
    ''' </summary>
    Public Function GetScheduleforMSPUpdate(ByVal strTreeID As String)
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetScheduleforMSPUpdate(strTreeID)
    End Function
    Public Function GetMSPDetails(ByVal ProjectId As Integer) As DataTable
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetMSPDetails(ProjectId)
    End Function

    Public Function GetProjectStartAndFinishDate(ByVal projno As Integer) As DataTable
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetProjectStartAndFinishDate(projno)
    End Function

    Function GetDocumentType(ByVal doctypeId As Integer) As DataTable
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.GetDocumentType(doctypeId)
    End Function

    Function TaskEstDate_Update(ByVal Project_Id As Integer, ByVal UserName As String, ByVal HostName As String, ByVal GUID As Integer) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.TaskEstDate_Update(Project_Id, UserName, HostName, GUID)
    End Function

    ''' <summary>
    ''' A DataTable is a reference type, so MSPDL gets the caller's own table object and any change
    ''' it makes to that table is visible to the caller afterward.
    ''' </summary>
    Public Function Insert_TasksToHighrise(ByVal Table As DataTable) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.Insert_TasksToHighrise(Table)
    End Function

    ''' <summary>
    ''' The integer ddltypeTIE is forwarded unchanged; the data layer decides what each of its
    ''' values selects.
    ''' </summary>
    Public Function TaskImportExport(ByVal Table As DataTable, ByVal ddltypeTIE As Integer) As Integer
        Dim objMSPDL As New DataAccessLayer.MSPDL
        Return objMSPDL.TaskImportExport(Table, ddltypeTIE)
    End Function

End Class
