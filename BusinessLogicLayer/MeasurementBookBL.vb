' Forwards measurement book operations for tasks to a new MeasurementBookDL per call: reading a
' task's measurements, saving or inserting rows, deleting, and fetching side, material and steel
' lookup tables. Results come back unchanged. No quantity is computed here, so any relation
' between number, length, breadth, depth and quantity is left to the caller or the DL.
Imports System.lang

Imports Microsoft.VisualBasic

Public Class MeasurementBookBL
    Public Function GetTaskMeasurements(ByVal intTaskNO As Integer) As DataSet
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.GetTaskMeasurements(intTaskNO)

    End Function

    ''' <summary>
    ''' No return type is declared, so the DL result comes back as Object. The Decimal arguments
    ''' carry fractional values through unchanged despite their int-prefixed names.
    ''' </summary>
    Public Function SaveMeasurements(ByVal intTaskMBId As Integer, ByVal intTaskNo As Integer, ByVal strDescription As String, ByVal intNumber As Decimal, ByVal intLength As Decimal, ByVal intBreadth As Decimal, ByVal intDepth As Decimal, ByVal intQty As Decimal, ByVal strRemark As String, ByVal intStatus As Integer, ByVal strChainageFrom As String, ByVal strChainageTo As String, ByVal strRoadSide As String, intmaterialid As Integer, UserName As String, CompName As String)
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.SaveMeasurements(intTaskMBId, intTaskNo, strDescription, intNumber, intLength, intBreadth, intDepth, intQty, strRemark, intStatus, strChainageFrom, strChainageTo, strRoadSide, intmaterialid, UserName, CompName)
    End Function

    ''' <summary>
    ''' Takes an untyped object and returns the DL's table, with no shape check here.
    ''' </summary>
    Public Function InsertData(objData As Object) As DataTable
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.InsertData(objData)
    End Function

    ''' <summary>
    ''' TaskMBId is a String here while SaveMeasurements takes an Integer ID. The string is passed
    ''' on unconverted.
    ''' </summary>
    Public Function RecordDelete(TaskMBId As String, TaskID As Integer) As String
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.RecordDelete(TaskMBId, TaskID)
    End Function

    Public Function GetSide() As DataTable
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.GetSide()
    End Function
    Public Function GetMaterial() As DataTable
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.GetMaterial()
    End Function

    ''' <summary>
    ''' Reads steel data for one material ID. GetMeasurmentBook_Steel_Data below takes no filter.
    ''' </summary>
    Public Function GetMBSteelData(MaterialId As Integer) As DataTable
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.GetMBSteelData(MaterialId)
    End Function

    Public Function GetMeasurmentBook_Steel_Data() As DataTable
        Dim objMeasurementBookDL As New DataAccessLayer.MeasurementBookDL
        Return objMeasurementBookDL.GetMeasurmentBook_Steel_Data()
    End Function
End Class
