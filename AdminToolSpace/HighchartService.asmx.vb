Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Script.Services
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration


''' <summary>
''' ASMX service whose ScriptService attribute lets page script call its methods and receive JSON.
''' Both methods read the current task from the session key TaskNo, run a stored procedure for it,
''' and map each returned row to a TASK with three cost figures.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<ScriptService()> _
<ToolboxItem(False)> _
Public Class HighchartService
    Inherits System.Web.Services.WebService
    ''' <summary>
    ''' Row shape returned to callers: a task name plus labour, material and equipment costs.
    ''' </summary>
    Public Class TASK
        Public Property TASKNM As String
        Public Property Labour As Decimal
        Public Property Material As Decimal
        Public Property Equipment As Decimal

    End Class

    ''' <summary>
    ''' EnableSession is needed to read TaskNo; with no task in session the method returns an empty
    ''' list without querying.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function GetEstCostBreakup() As List(Of TASK)
        Dim Result As New List(Of TASK)
        If Session("TaskNo") Is Nothing Then
            Return Result
        End If
        Dim ds As New DataSet
        ' Throws if the connection string entry is missing, since ConnectionStrings returns
        ' Nothing for an unknown name and ToString is then called on it.
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("LorvaNorWebConnectionString").ToString()
        Using con As New SqlConnection(connectionString)
            Using cmd As New SqlCommand
                With cmd
                    .CommandText = "SP_Web_G1_GetEstCostBreakup"
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add("@TaskNo", SqlDbType.VarChar).Value = Session("TaskNo").ToString()

                    .Connection = con
                    Using sda As New SqlDataAdapter(cmd)
                        ' Fill opens and closes the connection itself; only the first result set,
                        ' Tables(0), is read below.
                        sda.Fill(ds, "Estimation")
                    End Using
                End With
            End Using
        End Using
        ' An empty result yields an empty list, which the caller receives as an empty array.
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        Dim objTaskCost As New TASK
                        ' Column names containing spaces must match the procedure's output
                        ' exactly; a NULL cost makes Convert.ToDecimal throw, so the costs must be
                        ' non-null.
                        objTaskCost.TASKNM = row("Task Name").ToString()
                        objTaskCost.Material = Convert.ToDecimal(row("Material Cost"))
                        objTaskCost.Labour = Convert.ToDecimal(row("Labour Cost"))
                        objTaskCost.Equipment = Convert.ToDecimal(row("Equipment Cost"))
                        Result.Add(objTaskCost)
                    Next
                End If
            End If
        End If
        Return Result

    End Function

    ''' <summary>
    ''' Same flow as GetEstCostBreakup but calls the actual-cost procedure; the reused table name
    ''' Estimation only labels the filled table.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function GetActualCostBreakup() As List(Of TASK)
        Dim Result As New List(Of TASK)
        If Session("TaskNo") Is Nothing Then
            Return Result
        End If
        Dim ds As New DataSet
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("LorvaNorWebConnectionString").ToString()
        Using con As New SqlConnection(connectionString)
            Using cmd As New SqlCommand
                With cmd
                    .CommandText = "SP_Web_G2_GetActCostBreakup"
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add("@TaskNo", SqlDbType.VarChar).Value = Session("TaskNo").ToString()

                    .Connection = con
                    Using sda As New SqlDataAdapter(cmd)
                        sda.Fill(ds, "Estimation")
                    End Using
                End With
            End Using
        End Using
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        Dim objTaskCost As New TASK
                        objTaskCost.TASKNM = row("Task Name").ToString()
                        objTaskCost.Material = Convert.ToDecimal(row("Material Cost"))
                        objTaskCost.Labour = Convert.ToDecimal(row("Labour Cost"))
                        objTaskCost.Equipment = Convert.ToDecimal(row("Equipment Cost"))
                        Result.Add(objTaskCost)
                    Next
                End If
            End If
        End If
        Return Result

    End Function

End Class
