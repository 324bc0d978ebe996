' Stand-in for the DataServiceProxy web-service client: auto-complete lists (value, text) of a library's
' materials, labour, equipment and tasks, read from the site's database.
Imports System.Data
Imports ServiceStandIns

Namespace DataServiceProxy

    Public Class DataService

        Public Function GetMaterialList(ByVal prefixText As String, ByVal contextKey As String) As DataSet
            Return GetDataSet("SP_Web_DataService_GetMaterialList", "@PrefixText", prefixText, "@LibNo", CInt(Val(contextKey)))
        End Function

        Public Function GetLabourList(ByVal prefixText As String, ByVal contextKey As String) As DataSet
            Return GetDataSet("SP_Web_DataService_GetLabourList", "@PrefixText", prefixText, "@LibNo", CInt(Val(contextKey)))
        End Function

        Public Function GetEquipmentList(ByVal prefixText As String, ByVal contextKey As String) As DataSet
            Return GetDataSet("SP_Web_DataService_GetEquipmentList", "@PrefixText", prefixText, "@LibNo", CInt(Val(contextKey)))
        End Function

        Public Function GetTaskList(ByVal prefixText As String, ByVal contextKey As String) As DataSet
            Return GetDataSet("SP_Web_DataService_GetTaskList", "@PrefixText", prefixText, "@LibNo", CInt(Val(contextKey)))
        End Function

    End Class

End Namespace
