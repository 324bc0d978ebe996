Imports System.Data
Imports Newtonsoft.Json

Public Class MSPDL
    ''' <summary>
    ''' Each MSPDL instance builds its own SQLHelper, and every method below sends its call through
    ''' it. The class keeps no other state, so calls here do not depend on each other except through
    ''' what the stored procedures keep in the database.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetMPDPath(ByVal intProjNo As Integer) As String
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_MSP_GetMPDPath", SQLHelper.Param("@ProjNo", intProjNo)))
    End Function

    ''' <summary>
    ''' Passes the predecessor text through unchanged. Any parsing of it into task numbers happens
    ''' in the procedure, not here.
    ''' </summary>
    Public Function SP_webgetpredecessorlink(ByVal TaskNo As Integer, ByVal predecessor As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MSP_SP_webgetpredecessorlink", SQLHelper.Param("@TaskNo", TaskNo), SQLHelper.Param("@Predecessor", predecessor))
    End Function

    ''' <summary>
    ''' Returns the procedure's single scalar result as text, with the same Nothing/DBNull-to-empty
    ''' conversion as GetMPDPath.
    ''' </summary>
    Public Function Export(ByVal strTreeId As String) As String
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_MSP_Export", SQLHelper.Param("@TreeId", strTreeId)))
    End Function

    ''' <summary>
    ''' Same scalar-to-string result as Export, but the call also carries a GUID and the calling
    ''' user's name and host.
    ''' </summary>
    Public Function ExportToExl(ByVal strTreeId As String, ByVal GUID As Integer, ByVal UserName As String, ByVal HostName As String) As String
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_MSP_ExportToExl", SQLHelper.Param("@TreeId", strTreeId), SQLHelper.Param("@GUID", GUID),
                                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@HostName", HostName)))
    End Function

    ''' <summary>
    ''' ProjectId, TaskId and TreeId all travel as strings. Only GUID is numeric, and Type is a free
    ''' string that the procedure interprets.
    ''' </summary>
    Public Function TaskExportToExl(ByVal ProjectId As String, ByVal TaskId As String, ByVal TreeId As String, ByVal GUID As Integer, ByVal Type As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MSP_TaskExportToExl", SQLHelper.Param("@ProjectId", ProjectId), SQLHelper.Param("@TaskId", TaskId),
                                             SQLHelper.Param("@TreeId", TreeId), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@Type", Type))
    End Function

    ''' <summary>
    ''' Uses ExecuteDataset rather than ExecuteDataTable, so every result set the procedure returns
    ''' reaches the caller as a separate table.
    ''' </summary>
    Public Function MSPExport(ByVal strTreeId As String) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_MSP_MSPExport", SQLHelper.Param("@TreeId", strTreeId))
    End Function

    Public Function MSPImportInsert(ByVal dblNumber As Double, ByVal st_date As Date, ByVal duration As Long, ByVal finish_date As Date, ByVal predecessors As String, ByVal ID As Long) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_MSPImportInsert", SQLHelper.Param("@Number1", dblNumber), SQLHelper.Param("@StartDate", st_date),
                                           SQLHelper.Param("@Duration", duration), SQLHelper.Param("@FinishDate", finish_date), SQLHelper.Param("@Predecessors", predecessors),
                                           SQLHelper.Param("@Id", ID))
    End Function

    Public Function SetMPDPath(ByVal intProjNo As Integer, ByVal strPath As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_SetMPDPath", SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@Path", strPath))
    End Function

    ''' <summary>
    ''' Sends no parameters, so which rows it processes is decided inside the procedure, not by this
    ''' call.
    ''' </summary>
    Public Function MSPImport() As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_MSPImport")
    End Function

    Public Function GetTaskToHighrise() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MSP_GetTaskToHighrise")
    End Function

    ''' <summary>
    ''' Removes by task number. RemoveAllFromtasksToHighrise clears without any key.
    ''' </summary>
    Public Function RemoveTaskFromTaskToHighrise(ByVal intTaskNo As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_RemoveTaskFromTaskToHighrise", SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    Public Function GetNumber1FromTaskToHighrise(ByVal intId As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_GetNumber1FromTaskToHighrise", SQLHelper.Param("@Id", intId))
    End Function

    ''' <summary>
    ''' Sends one schedule link per call: the task, its dependency and reference numbers, an integer
    ''' lag, and the critical flag as a string.
    ''' </summary>
    Public Function ScheduleInsert(ByVal intTaskNo As Integer, ByVal intDependency As Integer, ByVal intReference As Integer, ByVal intLag As Integer, ByVal strCritical As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_ScheduleInsert", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@Dependency", intDependency),
                                           SQLHelper.Param("@Reference", intReference), SQLHelper.Param("@Lag", intLag), SQLHelper.Param("@Critical", strCritical))
    End Function

    Public Function RemoveAllFromtasksToHighrise() As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_RemoveAllFromtasksToHighrise")
    End Function

    Public Function RemoveScheduleForUpdateHighrise(ByVal intNumber1 As Integer, ByVal intDependancy As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_RemoveScheduleForUpdateHighrise", SQLHelper.Param("@Number1", intNumber1), SQLHelper.Param("@Dependency", intDependancy))
    End Function

    Public Function GetTaskStatusForUpdateHighrise(ByVal intNumber1 As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MSP_GetTaskStatusForUpdateHighrise", SQLHelper.Param("@Number1", intNumber1))
    End Function

    ''' <summary>
    ''' The procedure called is SP_Web_MSP_UpdateStartAndFinishDateForMSPUpdate. It has no Highrise
    ''' suffix, unlike this method's name, so search for that exact name when tracing it.
    ''' </summary>
    Public Function UpdateStartAndFinishDateForMSPUpdateHighrise(ByVal st_date As Date, ByVal finish_date As Date, ByVal intDuration As Integer, ByVal intNumber1 As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_UpdateStartAndFinishDateForMSPUpdate", SQLHelper.Param("@StartDate", st_date), SQLHelper.Param("@FinishDate", finish_date),
                                           SQLHelper.Param("@Duration", intDuration), SQLHelper.Param("@Number1", intNumber1))
    End Function

    ''' <summary>
    ''' Unlike the method above, only the finish date and duration change here; no start date is
    ''' sent.
    ''' </summary>
    Public Function UpdateFinishDateForMSPUpdateHighrise(ByVal finish_date As Date, ByVal intDuration As Integer, ByVal intNumber1 As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_UpdateFinishDateForMSPUpdateHighrise", SQLHelper.Param("@FinishDate", finish_date), SQLHelper.Param("@Duration", intDuration),
                                           SQLHelper.Param("@Number1", intNumber1))
    End Function

    ''' <summary>
    ''' Schedule rows for one tree id.
    ''' </summary>
    Public Function GetScheduleforMSPUpdate(ByVal strTreeID As String) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MSP_GetScheduleforMSPUpdate", SQLHelper.Param("@TreeId", strTreeID))
    End Function

    Public Function GetMSPDetails(ByVal ProjectId As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MSP_GetMSPDetails", SQLHelper.Param("@ProjectId", ProjectId))
    End Function

    Public Function GetProjectStartAndFinishDate(ByVal projno As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MSP_GetProjectStartAndFinishDate", SQLHelper.Param("@ProjNo", projno))
    End Function

    ' Default_Location is a folder under the site (as the DocumentManagementService stand-in reads it); the page appends file names to it.
    Public Function GetDocumentType(ByVal doctypeId As Integer) As DataTable
        ' The procedure's table is changed in place before it is returned, so each row the caller
        ' sees already holds a full folder path instead of the stored relative text.
        Dim dt As DataTable = objSQLHelper.ExecuteDataTable("SP_Web_MSP_GetDocumentType", SQLHelper.Param("@DocTypeId", doctypeId))
        For Each dr As DataRow In dt.Rows
            ' The stored value is trimmed, joined to the application base directory, and given a
            ' trailing separator. For example, base C:\site\ and " Docs\Plans " become
            ' C:\site\Docs\Plans\. If the stored value is rooted, Path.Combine returns it
            ' unchanged and the base is ignored. The row must have a Default_Location column, or
            ' the indexer throws.
            dr("Default_Location") = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, dr("Default_Location").ToString().Trim()) & IO.Path.DirectorySeparatorChar
        Next
        ' Returns the same DataTable object the helper produced, now holding the rewritten paths.
        Return dt
    End Function

    ''' <summary>
    ''' Sends the project, caller identity and GUID. The estimated dates are recalculated inside the
    ''' procedure.
    ''' </summary>
    Public Function TaskEstDate_Update(ByVal Project_Id As Integer, ByVal UserName As String, ByVal HostName As String, ByVal GUID As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_TaskEstDate_Update", SQLHelper.Param("@ProjectId", Project_Id), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@HostName", HostName), SQLHelper.Param("@GUID", GUID))
    End Function

    ''' <summary>
    ''' Newtonsoft serialises the DataTable as a JSON array with one object per row, keyed by column
    ''' name. For example, one row with TaskNo 5 and Name "Slab" becomes
    ''' [{"TaskNo":5,"Name":"Slab"}]. Renaming a column changes the keys the procedure receives.
    ''' </summary>
    Public Function Insert_TasksToHighrise(ByVal Table As DataTable) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_Insert_TasksToHighrise", SQLHelper.Param("@Tasks", JsonConvert.SerializeObject(Table)))
    End Function

    Public Function TaskImportExport(ByVal Table As DataTable, ByVal ddltypeTIE As Integer) As Integer
        ' Same JSON row-array encoding as Insert_TasksToHighrise, plus the selected type sent as
        ' @Type.
        Return objSQLHelper.ExecuteInteger("SP_Web_MSP_TaskImportExport", SQLHelper.Param("@Tasks", JsonConvert.SerializeObject(Table)), SQLHelper.Param("@Type", ddltypeTIE))
    End Function
End Class
