Imports System.Data

Public Class MeasurementBookDL
    ''' <summary>
    ''' Each instance owns its SQLHelper and makes one stored-procedure call per method.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetTaskMeasurements(ByVal intTaskNO As Integer) As DataSet
        ' Returns every result set for the task as a DataSet.
        Return objSQLHelper.ExecuteDataset("SP_Web_MeasurementBook_GetTaskMeasurements", SQLHelper.Param("@TaskNo", intTaskNO))
    End Function

    Public Function SaveMeasurements(ByVal intTaskMBId As Integer, ByVal intTaskNo As Integer, ByVal strDescription As String, ByVal intNumber As Decimal, ByVal intLength As Decimal, ByVal intBreadth As Decimal, ByVal intDepth As Decimal, ByVal intQty As Decimal, ByVal strRemark As String, ByVal intStatus As Integer, ByVal strChainageFrom As String, ByVal strChainageTo As String, ByVal strRoadSide As String, ByVal intmaterialid As Integer, ByVal UserName As String, ByVal CompName As String) As Integer
        ' The int-prefixed measures are Decimal, so values such as 2.5 pass through unrounded.
        ' @TaskMBId is sent as an Integer here, while RecordDelete sends it as a String.
        Return objSQLHelper.ExecuteInteger("SP_Web_MeasurementBook_SaveMeasurements", SQLHelper.Param("@TaskMBId", intTaskMBId), SQLHelper.Param("@TaskNo", intTaskNo),
                                           SQLHelper.Param("@Description", strDescription), SQLHelper.Param("@Number", intNumber), SQLHelper.Param("@Length", intLength),
                                           SQLHelper.Param("@Breadth", intBreadth), SQLHelper.Param("@Depth", intDepth), SQLHelper.Param("@Qty", intQty),
                                           SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@Status", intStatus), SQLHelper.Param("@ChainageFrom", strChainageFrom),
                                           SQLHelper.Param("@ChainageTo", strChainageTo), SQLHelper.Param("@RoadSide", strRoadSide), SQLHelper.Param("@MaterialId", intmaterialid),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@CompName", CompName))
    End Function

    Public Function InsertData(ByVal objData As Object) As DataTable
        ' Hands the object straight to SQLHelper.Param as @Data, with no conversion here, and
        ' returns the procedure's table.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MeasurementBook_InsertData", SQLHelper.Param("@Data", objData))
    End Function

    Public Function RecordDelete(ByVal TaskMBId As String, ByVal TaskID As Integer) As String
        ' Returns the procedure's scalar as text. Convert.ToString gives String.Empty for Nothing
        ' or DBNull.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_MeasurementBook_RecordDelete", SQLHelper.Param("@TaskMBId", TaskMBId), SQLHelper.Param("@TaskNo", TaskID)))
    End Function

    Public Function GetSide() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MeasurementBook_GetSide")
    End Function

    Public Function GetMaterial() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MeasurementBook_GetMaterial")
    End Function

    Public Function GetMBSteelData(ByVal MaterialId As Integer) As DataTable
        ' Filters steel data by one material id. GetMeasurmentBook_Steel_Data takes no filter.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MeasurementBook_GetMBSteelData", SQLHelper.Param("@MaterialId", MaterialId))
    End Function

    Public Function GetMeasurmentBook_Steel_Data() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MeasurementBook_GetMeasurmentBook_Steel_Data")
    End Function
End Class
