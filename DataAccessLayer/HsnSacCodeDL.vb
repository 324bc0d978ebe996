Imports System.Data

Public Class HsnSacCodeDL
    ''' <summary>
    ''' One SQLHelper is held per instance and used by all four methods, each of which makes a
    ''' single stored-procedure call.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetHSNSAC_Code(ByVal Code_Type As Int32) As DataSet
        ' Code_Type is an Int32, the same type as Integer. The result is a whole DataSet, so the
        ' procedure may return more than one table.
        Return objSQLHelper.ExecuteDataset("SP_Web_HsnSacCode_GetHSNSAC_Code", SQLHelper.Param("@CodeType", Code_Type))
    End Function

    Public Function HSNSACCode_InsertUpdate(ByVal objHsnSacCode As HighriseEntityFramework.HSNSACCode) As String
        ' The scalar result is passed through Convert.ToString, so a null result comes back as an
        ' empty string rather than Nothing. The same five fields go to
        ' HSNSACCodeMaster_InsertUpdate, which instead returns ExecuteInteger's Integer.
        Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_HsnSacCode_HSNSACCode_InsertUpdate", SQLHelper.Param("@Code", objHsnSacCode.Code),
                                SQLHelper.Param("@Description", objHsnSacCode.Description), SQLHelper.Param("@CodeType", objHsnSacCode.Code_Type),
                                SQLHelper.Param("@Mode", objHsnSacCode.Mode), SQLHelper.Param("@PrevCode", objHsnSacCode.PrevCode)))
    End Function

    Public Function GetHSNSACCodeMaster(ByVal intType As Integer, ByVal strDescription As String, ByVal strCode As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        ' The code type, description and code filters are sent together with the page index and
        ' page size. The procedure does the filtering and paging, and this method returns its
        ' DataSet unchanged.
        Return objSQLHelper.ExecuteDataset("SP_Web_HsnSacCode_GetHSNSACCodeMaster", SQLHelper.Param("@CodeType", intType), SQLHelper.Param("@Description", strDescription),
                                           SQLHelper.Param("@Code", strCode), SQLHelper.Param("@PageIndex", intCurrentPageIndex), SQLHelper.Param("@PageSize", intPageSize))
    End Function

    Public Function HSNSACCodeMaster_InsertUpdate(ByVal objHsnSacCode As HighriseEntityFramework.HSNSACCode) As Integer
        ' This sends the same Code, Description, CodeType, Mode and PrevCode as
        ' HSNSACCode_InsertUpdate but calls the master procedure. Because it goes through
        ' ExecuteInteger, the caller gets a number, not text.
        Return objSQLHelper.ExecuteInteger("SP_Web_HsnSacCode_HSNSACCodeMaster_InsertUpdate", SQLHelper.Param("@Code", objHsnSacCode.Code),
                                           SQLHelper.Param("@Description", objHsnSacCode.Description), SQLHelper.Param("@CodeType", objHsnSacCode.Code_Type),
                                           SQLHelper.Param("@Mode", objHsnSacCode.Mode), SQLHelper.Param("@PrevCode", objHsnSacCode.PrevCode))
    End Function
End Class
