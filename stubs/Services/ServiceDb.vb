' Stand-in support: runs the stand-ins' stored procedures on the site's database (connection string
' "ApplicationServices"), with parameters given as name/value pairs.
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient

Namespace ServiceStandIns

    Friend Module ServiceDb

        Friend Function GetDataSet(ByVal strProcedure As String, ByVal ParamArray arrNameValues() As Object) As DataSet
            Dim dsResult As New DataSet()
            Using objConnection As New SqlConnection(ConfigurationManager.ConnectionStrings("ApplicationServices").ConnectionString)
                Dim objCommand As New SqlCommand(strProcedure, objConnection)
                objCommand.CommandType = CommandType.StoredProcedure
                For intIndex As Integer = 0 To arrNameValues.Length - 1 Step 2
                    objCommand.Parameters.AddWithValue(arrNameValues(intIndex), If(arrNameValues(intIndex + 1) Is Nothing, DBNull.Value, arrNameValues(intIndex + 1)))
                Next
                Using objAdapter As New SqlDataAdapter(objCommand)
                    objAdapter.Fill(dsResult)
                End Using
            End Using
            Return dsResult
        End Function

        Friend Function GetTable(ByVal strProcedure As String, ByVal ParamArray arrNameValues() As Object) As DataTable
            Dim dsResult As DataSet = GetDataSet(strProcedure, arrNameValues)
            If dsResult.Tables.Count = 0 Then Return New DataTable()
            Return dsResult.Tables(0)
        End Function

        Friend Function GetValue(ByVal strProcedure As String, ByVal ParamArray arrNameValues() As Object) As Object
            Dim dtResult As DataTable = GetTable(strProcedure, arrNameValues)
            If dtResult.Rows.Count = 0 OrElse dtResult.Columns.Count = 0 Then Return Nothing
            Return dtResult.Rows(0)(0)
        End Function

    End Module

End Namespace
