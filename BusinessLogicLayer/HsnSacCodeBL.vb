''' <summary>
''' Forwards HSNSAC code lookups and saves to a HsnSacCodeDL held in a field, and returns its
''' DataSet, string or integer results unchanged. GetHSNSAC_Code swaps in a new instance before
''' querying, so later calls to the other methods use whichever instance was created last. Nothing
''' is checked or changed on the way through.
''' </summary>
Public Class HsnSacCodeBL

    Private objHsnSacCodeDL As New DataAccessLayer.HsnSacCodeDL
    Public Function GetHSNSAC_Code(ByVal Code_Type As Int32) As DataSet
        objHsnSacCodeDL = New DataAccessLayer.HsnSacCodeDL
        Dim dsHsn_Sac_Code As New DataSet
        dsHsn_Sac_Code = objHsnSacCodeDL.GetHSNSAC_Code(Code_Type)
        Return dsHsn_Sac_Code
    End Function

    Public Function HSNSACCode_InsertUpdate(ByVal objHsnSacCode As HighriseEntityFramework.HSNSACCode) As String
        Return objHsnSacCodeDL.HSNSACCode_InsertUpdate(objHsnSacCode)
    End Function

    Public Function GetHSNSACCodeMaster(ByVal intType As Integer, ByVal strDescription As String, ByVal strCode As String, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objHsnSacCodeDL.GetHSNSACCodeMaster(intType, strDescription, strCode, intCurrentPageIndex, intPageSize)
    End Function

    Public Function HSNSACCodeMaster_InsertUpdate(ByVal objHsnSacCode As HighriseEntityFramework.HSNSACCode) As Integer
        Return objHsnSacCodeDL.HSNSACCodeMaster_InsertUpdate(objHsnSacCode)
    End Function


End Class
