Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Runs the data layer's stored-procedure calls. The connection string is Shared and is set by
''' LoginBL / DBConnectionBL; each SQLHelper keeps the string it found when it was created, so a
''' data-layer object is built with whatever connection string was set at that time.
''' </summary>
Public Class SQLHelper

    Public Shared strConnectionString As String

    Private ReadOnly strConnection As String

    Public Sub New()
        strConnection = strConnectionString
    End Sub

    ''' <summary>
    ''' An input parameter; Nothing goes to the procedure as NULL.
    ''' </summary>
    Public Shared Function Param(ByVal strName As String, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, If(objValue Is Nothing, DBNull.Value, objValue))
    End Function

    ''' <summary>
    ''' An output parameter, read back by ExecuteOutput under its name.
    ''' </summary>
    Public Shared Function OutParam(ByVal strName As String, ByVal dbType As SqlDbType, Optional ByVal intSize As Integer = 0) As SqlParameter
        Dim objParameter As New SqlParameter(strName, dbType)
        If intSize > 0 Then objParameter.Size = intSize
        objParameter.Direction = ParameterDirection.Output
        Return objParameter
    End Function

    Private Function CreateCommand(ByVal objConnection As SqlConnection, ByVal strProcedure As String, ByVal arrParameters() As SqlParameter) As SqlCommand
        Dim objCommand As New SqlCommand(strProcedure, objConnection)
        objCommand.CommandType = CommandType.StoredProcedure
        If arrParameters IsNot Nothing Then
            objCommand.Parameters.AddRange(arrParameters)
        End If
        Return objCommand
    End Function

    ''' <summary>
    ''' Every result set of the procedure, in order.
    ''' </summary>
    Public Function ExecuteDataset(ByVal strProcedure As String, ByVal ParamArray arrParameters() As SqlParameter) As DataSet
        Dim dsResult As New DataSet()
        Using objConnection As New SqlConnection(strConnection)
            Using objAdapter As New SqlDataAdapter(CreateCommand(objConnection, strProcedure, arrParameters))
                objAdapter.Fill(dsResult)
            End Using
        End Using
        Return dsResult
    End Function

    ''' <summary>
    ''' The first result set of the procedure (an empty table when it returns none).
    ''' </summary>
    Public Function ExecuteDataTable(ByVal strProcedure As String, ByVal ParamArray arrParameters() As SqlParameter) As DataTable
        Dim dsResult As DataSet = ExecuteDataset(strProcedure, arrParameters)
        If dsResult.Tables.Count = 0 Then Return New DataTable()
        Return dsResult.Tables(0)
    End Function

    ''' <summary>
    ''' The first cell of the procedure's first result set, or Nothing.
    ''' </summary>
    Public Function ExecuteScalar(ByVal strProcedure As String, ByVal ParamArray arrParameters() As SqlParameter) As Object
        Using objConnection As New SqlConnection(strConnection)
            objConnection.Open()
            Dim objValue As Object = CreateCommand(objConnection, strProcedure, arrParameters).ExecuteScalar()
            If objValue Is DBNull.Value Then Return Nothing
            Return objValue
        End Using
    End Function

    ''' <summary>
    ''' The integer the procedure selects last (rows changed, a new number or a status); 0 when none.
    ''' </summary>
    Public Function ExecuteInteger(ByVal strProcedure As String, ByVal ParamArray arrParameters() As SqlParameter) As Integer
        Dim objValue As Object = ExecuteScalar(strProcedure, arrParameters)
        If objValue Is Nothing Then Return 0
        Return Convert.ToInt32(objValue)
    End Function

    ''' <summary>
    ''' Runs the procedure and returns its output parameters by name (for example "@Labour_No").
    ''' </summary>
    Public Function ExecuteOutput(ByVal strProcedure As String, ByVal ParamArray arrParameters() As SqlParameter) As Dictionary(Of String, Object)
        Dim dicOutput As New Dictionary(Of String, Object)
        Using objConnection As New SqlConnection(strConnection)
            objConnection.Open()
            CreateCommand(objConnection, strProcedure, arrParameters).ExecuteNonQuery()
        End Using
        For Each objParameter As SqlParameter In arrParameters
            If objParameter.Direction <> ParameterDirection.Input Then
                dicOutput(objParameter.ParameterName) = objParameter.Value
            End If
        Next
        Return dicOutput
    End Function

End Class
