Imports System.Data

Public Class SaveVersionDL
    ''' <summary>
    ''' Fixed at construction to the connection string current at that moment. Each call opens and
    ''' closes its own connection.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' The result is the first selected cell run through Convert.ToInt32, which rounds a decimal
    ''' cell to the nearest even integer, so 2.5 becomes 2. A result of 0 means the procedure
    ''' selected nothing or NULL. A Nothing remark, user name or computer name is sent as NULL.
    ''' </summary>
    Public Function ProjectVersionInsert(ByVal intProjId As Integer, ByVal strRemark As String, ByVal strUsername As String, ByVal strCompName As String, ByVal intVersionType As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SaveVersion_ProjectVersionInsert", SQLHelper.Param("@ProjId", intProjId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", strUsername),
                                           SQLHelper.Param("@CompName", strCompName), SQLHelper.Param("@VersionType", intVersionType))
    End Function

    ''' <summary>
    ''' Returns every result set in order. If the procedure selects a page of rows and then a total
    ''' count, they arrive as Tables(0) and Tables(1). The page index and page size pass through
    ''' unchanged, with no range check here.
    ''' </summary>
    Public Function GetProjectVersions(ByVal intProjId As Integer, ByVal intPageIndex As Integer, ByVal intpagesize As Integer, ByVal intVersionType As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_SaveVersion_GetProjectVersions", SQLHelper.Param("@ProjId", intProjId), SQLHelper.Param("@PageIndex", intPageIndex), SQLHelper.Param("@PageSize", intpagesize),
                                           SQLHelper.Param("@VersionType", intVersionType))
    End Function

    Public Function UpdateProjectVersion(ByVal intProjId As Integer, ByVal intVersionId As Integer, ByVal strRemark As String, ByVal strUsername As String, ByVal strCompName As String, ByVal intVersionType As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SaveVersion_UpdateProjectVersion", SQLHelper.Param("@ProjId", intProjId), SQLHelper.Param("@VersionId", intVersionId), SQLHelper.Param("@Remark", strRemark),
                                           SQLHelper.Param("@UserName", strUsername), SQLHelper.Param("@CompName", strCompName), SQLHelper.Param("@VersionType", intVersionType))
    End Function

    ''' <summary>
    ''' No remark is sent; the version is chosen by project id and version id. The result follows
    ''' the same rule as the other integer calls: the first selected cell, or 0.
    ''' </summary>
    Public Function DeleteProjectVersion(ByVal intProjId As Integer, ByVal intVersionId As Integer, ByVal strUsername As String, ByVal strCompName As String, ByVal intVersionType As Integer) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_SaveVersion_DeleteProjectVersion", SQLHelper.Param("@ProjId", intProjId), SQLHelper.Param("@VersionId", intVersionId), SQLHelper.Param("@UserName", strUsername),
                                           SQLHelper.Param("@CompName", strCompName), SQLHelper.Param("@VersionType", intVersionType))
    End Function
End Class
