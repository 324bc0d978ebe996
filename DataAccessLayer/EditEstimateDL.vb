Imports System.Data

''' <summary>
''' Every method sends named parameters to one stored procedure and returns the table or integer
''' exactly as SQLHelper gives it.
''' </summary>
Public Class EditEstimateDL
    ''' <summary>
    ''' Each EditEstimateDL owns one SQLHelper built with it. EditEstimateBL makes a new instance
    ''' for every call, so each helper serves only one procedure call.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetMaterialRequirement(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_EditEstimate_GetMaterialRequirement", SQLHelper.Param("@MaterialNo", intMaterialNo), SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' Labour counterpart of GetMaterialRequirement; only the first parameter name differs.
    ''' </summary>
    Public Function GetLabourRequirement(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_EditEstimate_GetLabourRequirement", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@TaskNo", intTaskNo))
    End Function

    ''' <summary>
    ''' Equipment counterpart of GetMaterialRequirement; only the first parameter name differs.
    ''' </summary>
    Public Function GetEquipmentRequirement(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_EditEstimate_GetEquipmentRequirement", SQLHelper.Param("@EquipNo", intEquipNo), SQLHelper.Param("@TaskNo", intTaskNo))
    End Function


    ''' <summary>
    ''' The procedure is called with no parameters, so the reason list does not vary with project or
    ''' task.
    ''' </summary>
    Public Function GetReason() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_EditEstimate_GetReason")
    End Function

    Public Function GetVersion(ByVal intProjNo As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_EditEstimate_GetVersion", SQLHelper.Param("@ProjNo", intProjNo))
    End Function

    Public Function MaterialInsert(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intProjNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_MaterialInsert", SQLHelper.Param("@MaterialNo", intMaterialNo), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@Qty", decQty),
                                           SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@CompName", strCompName))
    End Function

    Public Function LabourInsert(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intProjNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_LabourInsert", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@Qty", decQty),
                                           SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@CompName", strCompName))
    End Function

    Public Function EquipmentInsert(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intProjNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_EquipmentInsert", SQLHelper.Param("@EquipNo", intEquipNo), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@Qty", decQty),
                                           SQLHelper.Param("@ProjNo", intProjNo), SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark),
                                           SQLHelper.Param("@UserName", UserName), SQLHelper.Param("@CompName", strCompName))
    End Function

    ''' <summary>
    ''' DateTime.MinValue (no check date) is out of SQL Server's datetime range, so it goes as NULL.
    ''' </summary>
    Public Function QCInsert(ByVal intTaskNo As Integer, ByVal intQCNo As Integer, ByVal strMandatory As String, ByVal strRemark As String, ByVal dtCheckedOn As DateTime, ByVal strChecked As String, ByVal strCheckedBy As String) As Integer
        ' CObj makes both branches of If type Object. Without it the expression would be typed
        ' DateTime, Nothing would turn back into DateTime.MinValue, and no null would ever be
        ' sent. Any other date goes boxed as given. @Mandatory and @Checked take the caller's
        ' strings unchanged, with no conversion to a flag here.
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_QCInsert", SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@QCNo", intQCNo), SQLHelper.Param("@Mandatory", strMandatory),
                                           SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@CheckedOn", If(dtCheckedOn = DateTime.MinValue, Nothing, CObj(dtCheckedOn))),
                                           SQLHelper.Param("@Checked", strChecked), SQLHelper.Param("@CheckedBy", strCheckedBy))
    End Function

    Public Function MaterialUpdate(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_MaterialUpdate", SQLHelper.Param("@MaterialNo", intMaterialNo), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@Qty", decQty),
                                           SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@CompName", strCompName))
    End Function

    Public Function LabourUpdate(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_LabourUpdate", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@Qty", decQty),
                                           SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@CompName", strCompName))
    End Function

    Public Function EquipmentUpdate(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_EquipmentUpdate", SQLHelper.Param("@EquipNo", intEquipNo), SQLHelper.Param("@TaskNo", intTaskNo), SQLHelper.Param("@Qty", decQty),
                                           SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@CompName", strCompName))
    End Function

    Public Function MaterialDelete(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_MaterialDelete", SQLHelper.Param("@MaterialNo", intMaterialNo), SQLHelper.Param("@TaskNo", intTaskNo),
                                           SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@CompName", strCompName))
    End Function

    Public Function LabourDelete(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_LabourDelete", SQLHelper.Param("@LabourNo", intLabourNo), SQLHelper.Param("@TaskNo", intTaskNo),
                                           SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@CompName", strCompName))
    End Function

    Public Function EquipmentDelete(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_EditEstimate_EquipmentDelete", SQLHelper.Param("@EquipNo", intEquipNo), SQLHelper.Param("@TaskNo", intTaskNo),
                                           SQLHelper.Param("@ReasonId", intReasonId), SQLHelper.Param("@Remark", strRemark), SQLHelper.Param("@UserName", UserName),
                                           SQLHelper.Param("@CompName", strCompName))
    End Function
End Class
