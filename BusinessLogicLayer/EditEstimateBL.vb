Imports System.Data
Imports DataAccessLayer

''' <summary>
''' Estimate edits of a task's material, labour, equipment and quality-check requirements. Each
''' method creates a new EditEstimateDL for the call.
''' </summary>
Public Class EditEstimateBL

    ''' <summary>
    ''' Takes no input and hands back the table from SP_Web_EditEstimate_GetReason as the data layer
    ''' returns it, with no filtering or reshaping here.
    ''' </summary>
    Public Function GetReason() As DataTable
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.GetReason()
    End Function

    Public Function GetVersion(ByVal intProjNo As Integer) As DataTable
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.GetVersion(intProjNo)
    End Function

    Public Function GetMaterialRequirement(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer) As DataTable
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.GetMaterialRequirement(intMaterialNo, intTaskNo)
    End Function

    Public Function GetLabourRequirement(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer) As DataTable
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.GetLabourRequirement(intLabourNo, intTaskNo)
    End Function

    Public Function GetEquipmentRequirement(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer) As DataTable
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.GetEquipmentRequirement(intEquipNo, intTaskNo)
    End Function

    Public Function MaterialInsert(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intProjNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        ' The Integer comes straight from SQLHelper.ExecuteInteger, and this layer never
        ' interprets it.
        Return objEditEstimateDL.MaterialInsert(intMaterialNo, intTaskNo, decQty, intProjNo, intReasonId, strRemark, UserName, strCompName)
    End Function

    Public Function LabourInsert(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intProjNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.LabourInsert(intLabourNo, intTaskNo, decQty, intProjNo, intReasonId, strRemark, UserName, strCompName)
    End Function

    Public Function EquipmentInsert(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intProjNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.EquipmentInsert(intEquipNo, intTaskNo, decQty, intProjNo, intReasonId, strRemark, UserName, strCompName)
    End Function

    ''' <summary>
    ''' A caller records "no check date" by passing DateTime.MinValue as dtCheckedOn. The data layer
    ''' turns only that value into a null parameter and sends every other date as given.
    ''' </summary>
    Public Function QCInsert(ByVal intTaskNo As Integer, ByVal intQCNo As Integer, ByVal strMandatory As String, ByVal strRemark As String, ByVal dtCheckedOn As DateTime, ByVal strChecked As String, ByVal strCheckedBy As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.QCInsert(intTaskNo, intQCNo, strMandatory, strRemark, dtCheckedOn, strChecked, strCheckedBy)
    End Function

    Public Function MaterialUpdate(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.MaterialUpdate(intMaterialNo, intTaskNo, decQty, intReasonId, strRemark, UserName, strCompName)
    End Function

    Public Function LabourUpdate(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.LabourUpdate(intLabourNo, intTaskNo, decQty, intReasonId, strRemark, UserName, strCompName)
    End Function

    Public Function EquipmentUpdate(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer, ByVal decQty As Decimal, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.EquipmentUpdate(intEquipNo, intTaskNo, decQty, intReasonId, strRemark, UserName, strCompName)
    End Function

    ''' <summary>
    ''' Delete takes no quantity. Besides the material and task numbers, it sends only the reason
    ''' id, remark, user name and strCompName that every insert, update and delete in this class
    ''' carries, QCInsert aside.
    ''' </summary>
    Public Function MaterialDelete(ByVal intMaterialNo As Integer, ByVal intTaskNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.MaterialDelete(intMaterialNo, intTaskNo, intReasonId, strRemark, UserName, strCompName)
    End Function

    ''' <summary>
    ''' Same six values as MaterialDelete, keyed by the labour number.
    ''' </summary>
    Public Function LabourDelete(ByVal intLabourNo As Integer, ByVal intTaskNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.LabourDelete(intLabourNo, intTaskNo, intReasonId, strRemark, UserName, strCompName)
    End Function

    ''' <summary>
    ''' Same six values as MaterialDelete, keyed by the equipment number.
    ''' </summary>
    Public Function EquipmentDelete(ByVal intEquipNo As Integer, ByVal intTaskNo As Integer, ByVal intReasonId As Integer, ByVal strRemark As String, ByVal UserName As String, ByVal strCompName As String) As Integer
        Dim objEditEstimateDL As New EditEstimateDL
        Return objEditEstimateDL.EquipmentDelete(intEquipNo, intTaskNo, intReasonId, strRemark, UserName, strCompName)
    End Function

End Class
