' Passes material quality check reads, a delete and a test name check to a new
' MaterialQualityCheckDL per call, and returns its tables or count unchanged. The reads are keyed
' by library number and material number. GetMaterialQualSelected adds a test ID, and a separate
' _Deleted read takes the same pair.
Imports System.Data
Imports System.Data.SqlClient
Public Class MaterialQualityCheckBL

    'Used To Show Material Quality Checks
    Public Function GetMaterialQualityCheck(ByVal Lib_No As Integer, ByVal Material_No As Integer) As DataTable
        Dim objMaterialQualityCheckDL As New DataAccessLayer.MaterialQualityCheckDL()
        Return objMaterialQualityCheckDL.GetMaterialQualityCheck(Lib_No, Material_No)
    End Function
    Public Function GetMaterialQualityCheck_Deleted(ByVal Lib_No As Integer, ByVal Material_No As Integer) As DataTable
        Dim objMaterialQualityCheckDL As New DataAccessLayer.MaterialQualityCheckDL()
        Return objMaterialQualityCheckDL.GetMaterialQualityCheck_Deleted(Lib_No, Material_No)
    End Function
    Public Function GetMaterialQualSelected(ByVal Lib_No As Integer, ByVal Material_No As Integer, ByVal Test_Id As Integer) As DataTable
        Dim objMaterialQualityCheckDL As New DataAccessLayer.MaterialQualityCheckDL()
        Return objMaterialQualityCheckDL.GetMaterialQualSelected(Lib_No, Material_No, Test_Id)
    End Function
    'Used To Delete Quality Check

    Public Function MaterialLibChkDelete(param As System.Collections.Generic.Dictionary(Of String, Object)) As Integer
        Dim objMaterialQualityCheckDL As New DataAccessLayer.MaterialQualityCheckDL()
        Return objMaterialQualityCheckDL.MaterialLibChkDelete(param)
    End Function

    ''' <summary>
    ''' Passes the test name with its ID and GUID. Availability is read by the caller from the
    ''' returned table.
    ''' </summary>
    Public Function CheckMaterialTestNameAvailable(ByVal TestName As String, ByVal TestId As Integer, ByVal GUID As Integer) As DataTable
        Dim objMaterialQualityCheckDL As New DataAccessLayer.MaterialQualityCheckDL()
        Return objMaterialQualityCheckDL.CheckMaterialTestNameAvailable(TestName, TestId, GUID)
    End Function
End Class
