Imports System.Data
Imports System.Linq

Public Class MaterialQualityCheckDL
    ''' <summary>
    ''' Each instance owns its SQLHelper and makes one stored-procedure call per method.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetMaterialQualityCheck(ByVal Lib_No As Integer, ByVal Material_No As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialQualityCheck_GetMaterialQualityCheck", SQLHelper.Param("@LibNo", Lib_No), SQLHelper.Param("@MaterialNo", Material_No))
    End Function

    Public Function GetMaterialQualityCheck_Deleted(ByVal Lib_No As Integer, ByVal Material_No As Integer) As DataTable
        ' Same library and material keys as GetMaterialQualityCheck, sent to the procedure for
        ' deleted checks.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialQualityCheck_GetMaterialQualityCheck_Deleted", SQLHelper.Param("@LibNo", Lib_No), SQLHelper.Param("@MaterialNo", Material_No))
    End Function

    Public Function GetMaterialQualSelected(ByVal Lib_No As Integer, ByVal Material_No As Integer, ByVal Test_Id As Integer) As DataTable
        ' Adds the test id to the library and material keys used by the two methods above.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialQualityCheck_GetMaterialQualSelected", SQLHelper.Param("@LibNo", Lib_No), SQLHelper.Param("@MaterialNo", Material_No),
                                             SQLHelper.Param("@TestId", Test_Id))
    End Function

    ''' <summary>
    ''' The caller's keys are the parameter names (@Test_Id ... @Comp_Name).
    ''' </summary>
    Public Function MaterialLibChkDelete(ByVal param As Dictionary(Of String, Object)) As Integer
        ' Turns each dictionary entry into one parameter, using the key verbatim as the name and
        ' the value as its value. For example, {"@Test_Id": 4} yields one parameter. An empty
        ' dictionary sends none.
        Return objSQLHelper.ExecuteInteger("SP_Web_MaterialQualityCheck_MaterialLibChkDelete", param.Select(Function(objPair) SQLHelper.Param(objPair.Key, objPair.Value)).ToArray())
    End Function

    Public Function CheckMaterialTestNameAvailable(ByVal TestName As String, ByVal TestId As Integer, ByVal GUID As Integer) As DataTable
        ' Sends the test id along with the name and GUID.
        Return objSQLHelper.ExecuteDataTable("SP_Web_MaterialQualityCheck_CheckMaterialTestNameAvailable", SQLHelper.Param("@TestName", TestName), SQLHelper.Param("@TestId", TestId),
                                             SQLHelper.Param("@GUID", GUID))
    End Function
End Class
