' Passes quality-check library calls from callers to QCDL and returns its results unchanged.
' Insert, update, delete, remove, the duplicate-name check and the detail lookup each create a new
' QCDL for one call. GetQCLibrary is the one method with logic of its own: it turns the DataTable
' from QCDL.GetQCLibraryDetails into a list of QualityCheck objects. No state is kept between
' calls, so the methods can be called in any order.
Imports DataAccessLayer
Public Class QCBL

#Region "QCLibrary"

    Public Function QCInsert(ByVal objQCLib As HighriseEntityFramework.QualityCheck, ByVal UserName As String, ByVal GUID As Integer) As Integer
        Dim objQCDL As New QCDL
        Return objQCDL.QCInsert(objQCLib, UserName, GUID)
    End Function

    Public Function QCUpdate(ByVal objQCLib As HighriseEntityFramework.QualityCheck, ByVal UserName As String) As Integer
        Dim objQCDL As New QCDL
        Return objQCDL.QCUpdate(objQCLib, UserName)
    End Function

    Public Function QCDelete(ByVal intQCLibId As Integer, ByVal UserName As String) As Integer
        Dim objQCDL As New QCDL
        Return objQCDL.QCDelete(intQCLibId, UserName)
    End Function
    ''' <summary>
    ''' Function to Get QC library List on left of Screen by GUID
    ''' </summary>
    ''' <param name="intGUID">Current Selected QCLib GUID</param>
    ''' <returns>QCList Data</returns>
    Public Function GetQCLibrary(ByVal intGUID As Integer, Optional ByVal intParentNodeNo As Integer = 0) As List(Of HighriseEntityFramework.QualityCheck)
        Dim dt As New DataTable
        Dim objQCDL As New QCDL
        Dim lstQCLib As New List(Of HighriseEntityFramework.QualityCheck)

        Dim objQCLibrary As HighriseEntityFramework.QualityCheck

        ' intParentNodeNo defaults to 0 and is passed on as given. If the table is Nothing or has
        ' zero rows, the caller gets an empty list, never Nothing.
        dt = objQCDL.GetQCLibraryDetails(intGUID, intParentNodeNo)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    objQCLibrary = New HighriseEntityFramework.QualityCheck
                    ' Convert.ToInt32 throws on a DBNull QC_Lib_Id or QC_Parent_No. ToString turns
                    ' a DBNull QC_Name into an empty string.
                    objQCLibrary.QCLibId = Convert.ToInt32(dr("QC_Lib_Id"))
                    objQCLibrary.QCName = dr("QC_Name").ToString.Trim
                    ' QC_Type_Id is read as trimmed text before CInt, so " 3 " becomes 3, while
                    ' empty or non-numeric text makes CInt throw.
                    objQCLibrary.QCTypeId = CInt(dr("QC_Type_Id").ToString.Trim)

                    objQCLibrary.QCParentNo = Convert.ToInt32(dr("QC_Parent_No"))
                    ' Every entry gets TreeId "0"; no column is read for it.
                    objQCLibrary.TreeId = "0"
                    lstQCLib.Add(objQCLibrary)
                Next
            End If
        End If

        Return lstQCLib

    End Function

    ''' <summary>
    ''' Function to Get QC Information
    ''' </summary>
    ''' <param name="intQCLibId">QC id</param>
    ''' <returns>data table</returns>
    Public Function GetQualityCheck(ByVal intQCLibId As Integer) As DataTable

        Dim objQCDL As New QCDL

        Return objQCDL.GetQualityCheck(intQCLibId)

    End Function
#End Region

    'QC check for already exist
    Public Function CheckQualityAlreadyExists(ByVal strQualityName As String, ByVal GUID As Integer) As DataTable
        Dim objQCDL As New QCDL
        Return objQCDL.CheckQualityAlreadyExists(strQualityName, GUID)
    End Function
#Region "QC"

    'remove quality check from library
    Public Function QCRemove(ByVal intQCId As Integer, ByVal UserName As String) As Integer
        Dim objQCDL As New QCDL
        Return objQCDL.QCRemove(intQCId, UserName)
    End Function

#End Region

End Class
