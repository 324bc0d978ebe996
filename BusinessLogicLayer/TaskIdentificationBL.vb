' Forwards insert, update, delete and paged search of task identification records to
' TaskIdentificationDL. Each method creates a new data-access object and returns its Integer or
' DataSet result without checking or changing it.
Imports System.Data
Imports HighriseEntityFramework
Imports DataAccessLayer
Public Class TaskIdentificationBL


    Public Function TaskIdentificationDelete(ByVal intId As Integer) As Integer
        Dim objTaskIdentificationDL As New TaskIdentificationDL
        Return objTaskIdentificationDL.TaskIdentificationDelete(intId)
    End Function
    ''' <summary>
    ''' Unlike the insert, the update needs the existing record id first; the other six values go
    ''' through in the same order as the insert's.
    ''' </summary>
    Public Function TaskIdentificationUpdate(ByVal intId As Integer, ByVal strName As String, Type As Integer, ByVal GUID As Integer, ByVal Sequence_No As Integer, Remark As String, ByVal Is_Building As Integer) As Integer
        Dim objTaskIdentificationDL As New TaskIdentificationDL
        Return objTaskIdentificationDL.TaskIdentificationUpdate(intId, strName, Type, GUID, Sequence_No, Remark, Is_Building)
    End Function
    Public Function TaskIdentificationInsert(ByVal strName As String, intCatTypeId As Integer, ByVal GUID As Integer, ByVal Sequence_No As Integer, Remark As String, ByVal Is_Building As Integer) As Integer
        Dim objTaskIdentificationDL As New TaskIdentificationDL
        Return objTaskIdentificationDL.TaskIdentificationInsert(strName, intCatTypeId, GUID, Sequence_No, Remark, Is_Building)
    End Function
    ''' <summary>
    ''' Page index and page size reach the data layer without range checks here, and the DataSet
    ''' comes back exactly as built.
    ''' </summary>
    Public Function GetTaskIdentification(intType As Integer, searchstring As String, intCurrentPageIndex As Integer, intPageSize As Integer, GUID As Integer) As DataSet
        Dim objTaskIdentificationDL As New TaskIdentificationDL
        Dim dt As DataSet
        dt = objTaskIdentificationDL.GetTaskIdentification(intType, searchstring, intCurrentPageIndex, intPageSize, GUID)
        Return dt
    End Function
End Class
