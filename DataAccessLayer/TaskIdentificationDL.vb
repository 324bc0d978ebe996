Imports System.Data

Public Class TaskIdentificationDL
    ''' <summary>
    ''' Each instance creates its own helper for the procedures below.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function TaskIdentificationDelete(ByVal intId As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskIdentification_TaskIdentificationDelete", SQLHelper.Param("@Id", intId))
    End Function

    ''' <summary>
    ''' Unlike TaskCategoriesUpdate, this can rewrite every field, including the type, GUID,
    ''' sequence number, remark and building flag. Only the id stays fixed.
    ''' </summary>
    Public Function TaskIdentificationUpdate(ByVal intId As Integer, ByVal strName As String, ByVal Type As Integer, ByVal GUID As Integer, ByVal Sequence_No As Integer, ByVal Remark As String, ByVal Is_Building As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskIdentification_TaskIdentificationUpdate", SQLHelper.Param("@Id", intId), SQLHelper.Param("@Name", strName),
                                           SQLHelper.Param("@Type", Type), SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@Sequence_No", Sequence_No),
                                           SQLHelper.Param("@Remark", Remark), SQLHelper.Param("@Is_Building", Is_Building))
    End Function

    Public Function TaskIdentificationInsert(ByVal strName As String, ByVal intCatTypeId As Integer, ByVal GUID As Integer, ByVal Sequence_No As Integer, ByVal Remark As String, ByVal Is_Building As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_TaskIdentification_TaskIdentificationInsert", SQLHelper.Param("@Name", strName), SQLHelper.Param("@Type", intCatTypeId),
                                           SQLHelper.Param("@GUID", GUID), SQLHelper.Param("@Sequence_No", Sequence_No), SQLHelper.Param("@Remark", Remark),
                                           SQLHelper.Param("@Is_Building", Is_Building))
    End Function

    ''' <summary>
    ''' This returns a DataSet, so it can carry more than one table. The search string and the page
    ''' values pass through unchanged, with the GUID sent last.
    ''' </summary>
    Public Function GetTaskIdentification(ByVal intType As Integer, ByVal searchstring As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_TaskIdentification_GetTaskIdentification", SQLHelper.Param("@Type", intType), SQLHelper.Param("@SearchString", searchstring),
                                           SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize), SQLHelper.Param("@GUID", GUID))
    End Function
End Class
