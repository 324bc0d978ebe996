' Serves a page whose browser script calls three shared JSON page methods; the page load itself
' only runs the base load and reports errors. GetSubmitionDetailsData reads a project's submission
' rows and returns them with a computed summary row placed in front of each building's rows.
' GetSubmitionTaskDetailsData returns task rows for one project, building and stage without
' reshaping them. RERASubmitHeaderInsert turns a posted object into the nested RERA and
' RERADetails classes. It inserts one header and then a detail record for each non-heading row,
' with each detail tagged by the nearest stage heading above it.
Imports System.Web
Imports System.Web.Services
Imports System.Data
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization

Partial Class Transactions_RERASubmissionDetails
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState
    Dim strRegisterClientScript As String = String.Empty

    ''' <summary>
    ''' Top-level shape of the object posted to RERASubmitHeaderInsert; JavaScriptSerializer fills
    ''' it by matching its property names to the posted keys, so renaming a property changes what
    ''' the client must send.
    ''' </summary>
    Public Class RERA
        ''' <summary>
        ''' Held as text while ProjID is typed Integer, so Visual Basic converts the value on every
        ''' set and get.
        ''' </summary>
        Dim m_ProjID As String
        Dim m_RERADetails As List(Of RERADetails)
        Public Property ProjID() As Integer
            Get
                Return m_ProjID
            End Get
            Set(ByVal value As Integer)
                m_ProjID = value
            End Set
        End Property

        Public Property RERADetails() As List(Of RERADetails)
            Get
                Return m_RERADetails
            End Get
            Set(ByVal value As List(Of RERADetails))
                m_RERADetails = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' One posted row, which is either a stage heading (Stage_ID empty, Nothing or "null", only
    ''' Stage used) or a detail row carrying building, stage, task counts and costs; property names
    ''' must match the client's keys for deserialization.
    ''' </summary>
    Public Class RERADetails

        Dim m_Stage As String
        Dim m_Tasks As String
        Dim m_Total_Tasks As Int32
        Dim m_Complete_Tasks As Int32

        Dim m_Work_Done As Double
        Dim m_Status As String
        Dim m_Planned_start_Date As Date
        Dim m_Planned_Finish_Date As Date
        Dim m_Actual_start_Date As Date
        Dim m_Actual_Finish_Date As Date
        Dim m_Estimated_Cost As Double
        Dim m_Actual_Cost As Double
        Dim m_Stage_ID As String
        Dim m_Building_Id As String
        Dim m_Status_Id As String
        Dim m_Task_No As String
        Public Property Stage() As String
            Get
                Return m_Stage
            End Get
            Set(ByVal value As String)
                m_Stage = value
            End Set
        End Property
        Public Property Tasks() As String
            Get
                Return m_Tasks
            End Get
            Set(ByVal value As String)
                m_Tasks = value
            End Set
        End Property
        Public Property Total_Tasks() As Int32
            Get
                Return m_Total_Tasks
            End Get
            Set(ByVal value As Int32)
                m_Total_Tasks = value
            End Set
        End Property
        Public Property Complete_Tasks() As Int32
            Get
                Return m_Complete_Tasks
            End Get
            Set(ByVal value As Int32)
                m_Complete_Tasks = value
            End Set
        End Property
        Public Property Work_Done() As Double
            Get
                Return m_Work_Done
            End Get
            Set(ByVal value As Double)
                m_Work_Done = value
            End Set
        End Property
        Public Property Status() As String
            Get
                Return m_Status
            End Get
            Set(ByVal value As String)
                m_Status = value
            End Set
        End Property
        Public Property Planned_start_Date() As Date
            Get
                Return m_Planned_start_Date
            End Get
            Set(ByVal value As Date)
                m_Planned_start_Date = value
            End Set
        End Property
        Public Property Planned_Finish_Date() As Date
            Get
                Return m_Planned_Finish_Date
            End Get
            Set(ByVal value As Date)
                m_Planned_Finish_Date = value
            End Set
        End Property
        Public Property Actual_start_Date() As Date
            Get
                Return m_Actual_start_Date
            End Get
            Set(ByVal value As Date)
                m_Actual_start_Date = value
            End Set
        End Property
        Public Property Actual_Finish_Date() As Date
            Get
                Return m_Actual_Finish_Date
            End Get
            Set(ByVal value As Date)
                m_Actual_Finish_Date = value
            End Set
        End Property
        Public Property Estimated_Cost() As Double
            Get
                Return m_Estimated_Cost
            End Get
            Set(ByVal value As Double)
                m_Estimated_Cost = value
            End Set
        End Property
        Public Property Actual_Cost() As Double
            Get
                Return m_Actual_Cost
            End Get
            Set(ByVal value As Double)
                m_Actual_Cost = value
            End Set
        End Property
        Public Property Stage_ID() As String
            Get
                Return m_Stage_ID
            End Get
            Set(ByVal value As String)
                m_Stage_ID = value
            End Set
        End Property
        Public Property Building_Id() As String
            Get
                Return m_Building_Id
            End Get
            Set(ByVal value As String)
                m_Building_Id = value
            End Set
        End Property
        Public Property Status_Id() As String
            Get
                Return m_Status_Id
            End Get
            Set(ByVal value As String)
                m_Status_Id = value
            End Set
        End Property
        Public Property Task_No() As String
            Get
                Return m_Task_No
            End Get
            Set(ByVal value As String)
                m_Task_No = value
            End Set
        End Property

    End Class

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Overrides Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.Page_Load(sender, e)
        Try
            If Not IsPostBack Then

            End If
        Catch ex As Exception
            ' The current session user name is attached as extra text for the error handler.
            Dim strAdditionalInfo As New Text.StringBuilder
            strAdditionalInfo.Append("User=" & Session("username"))
            ExceptionHandler(ex, strAdditionalInfo.ToString())
        End Try
    End Sub
    Private Sub ExceptionHandler(ByVal ex As Exception, Optional ByVal strAdditionalInfo As String = "")
        Try
        Catch exErr As Exception
            Response.Write("<h1 style=""font-family: Arial, Helvetica, sans-serif; font-size: 14px; font-weight: bold; color: #FF0000"">Error in Application</h1> <br />" & exErr.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' DataTable.Compute evaluates the SUM expression over every row because the filter argument is
    ''' empty. A DBNull result, from no rows or only null values, becomes the integer 0. Otherwise
    ''' the boxed sum is returned in the column's type, so each caller converts it with CInt, CDbl
    ''' or CDec.
    ''' </summary>
    Private Shared Function ColumnSum(ByVal dt As DataTable, ByVal strColumn As String) As Object
        Dim objSum As Object = dt.Compute("SUM(" & strColumn & ")", String.Empty)
        If IsDBNull(objSum) Then Return 0
        Return objSum
    End Function

    ''' <summary>
    ''' Builds one flat table for the client in which each building contributes a summary row
    ''' followed by its own detail rows, then serializes it with Json.NET; the summary is written by
    ''' column position, so the source table's first nine columns must keep their order.
    ''' </summary>
    <WebMethod()>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function GetSubmitionDetailsData(ByVal intProjID As Int32) As String
        Try
            Dim objRERASubmissionBL = New BusinessLogicLayer.RERASubmissionBL()
            Dim dsProjectLandDetails As New DataTable
            Dim dtProjectLand As New DataTable

            dsProjectLandDetails.Clear()
            dsProjectLandDetails = objRERASubmissionBL.GetSubmitionDetails(intProjID)
            ' A single-column result is sent back untouched instead of being grouped.
            If dsProjectLandDetails.Columns.Count = 1 Then
                Return Newtonsoft.Json.JsonConvert.SerializeObject(dsProjectLandDetails)
            Else
                ' Clone copies only the schema, so the output table starts empty but accepts both
                ' summary rows and copied source rows.
                dtProjectLand = dsProjectLandDetails.Clone()
                Dim rowNewTable As DataRow

                Dim intCount As Int32
                For intCount = 1 To dsProjectLandDetails.Rows.Count

                    Dim drDataTable As DataTable
                    ' Selects every source row whose Building_Id equals column 1 of the current
                    ' row, so the current row itself is included.
                    drDataTable = dsProjectLandDetails.AsEnumerable().Where(Function(rowBuilding) rowBuilding.Field(Of Integer)("Building_Id") = CInt(dsProjectLandDetails.Rows(intCount - 1).Item(1))).CopyToDataTable
                    Dim intTotalTask As Int32
                    intTotalTask = ColumnSum(drDataTable, "Task_Count")

                    ' Summary row: blank stage text, the building id, no stage id, summed task and
                    ' estimate figures, the building name and a completion percentage.
                    rowNewTable = dtProjectLand.NewRow()
                    rowNewTable(0) = ""
                    rowNewTable(1) = Val(dsProjectLandDetails.Rows(intCount - 1).Item("Building_Id"))
                    rowNewTable(2) = DBNull.Value

                    ' If a column is null in every row of the building, its SUM is null and is
                    ' counted as zero.
                    rowNewTable(3) = CInt(ColumnSum(drDataTable, "Task_Count"))
                    rowNewTable(4) = CInt(ColumnSum(drDataTable, "Task_Completed"))
                    rowNewTable(5) = CDbl(ColumnSum(drDataTable, "Estimation_Total"))


                    rowNewTable(6) = CDbl(ColumnSum(drDataTable, "Estimation_Completed"))


                    rowNewTable(7) = dsProjectLandDetails.Rows(intCount - 1).Item("Building_Name").ToString
                    ' A zero estimate total gives "0.00" to avoid dividing by zero. Otherwise the
                    ' percentage is Estimation_Completed / Estimation_Total * 100 in Decimal,
                    ' formatted with two decimals; for example 250 over 1000 yields "25.00".
                    If CDbl(ColumnSum(drDataTable, "Estimation_Total")) = 0.0 Then
                        rowNewTable(8) = "0.00"
                    Else
                        rowNewTable(8) = ((CDec(ColumnSum(drDataTable, "Estimation_Completed")) / CDec(ColumnSum(drDataTable, "Estimation_Total"))) * 100D).ToString("F")
                    End If
                    dtProjectLand.Rows.Add(rowNewTable)

                    ' The building's rows follow its summary row unchanged, copied through their
                    ' item arrays.
                    For Each rowFd As DataRow In drDataTable.Rows
                        dtProjectLand.Rows.Add(rowFd.ItemArray)
                    Next

                    ' Visual Basic lets the loop variable be changed inside For, so this jumps
                    ' past the building just handled. With rows 1 to 3 for building 7 and rows 4
                    ' to 5 for building 9, intCount goes from 1 to 3 and Next moves it to 4. This
                    ' works only when each building's rows are contiguous in the source; a
                    ' building whose rows are split would be summarized again.
                    intCount = intCount + drDataTable.Rows.Count - 1
                Next
                Return Newtonsoft.Json.JsonConvert.SerializeObject(dtProjectLand)
            End If


        Catch ex As Exception
            ' Any failure reaches the client as an empty string rather than an error response.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Passes the three ids to the business layer and serializes the returned table as is; an empty
    ''' string signals failure.
    ''' </summary>
    <WebMethod()>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)>
    Public Shared Function GetSubmitionTaskDetailsData(ByVal intProjID As Int32, ByVal build_no As Int32, ByVal stageID As Int32) As String
        Try
            Dim objRERASubmissionBL = New BusinessLogicLayer.RERASubmissionBL()
            Dim dsProjectLandDetails As New DataTable
            Dim dtProjectLand As New DataTable

            dsProjectLandDetails = objRERASubmissionBL.GetSubmitionTaskDetails(intProjID, build_no, stageID)
            Return Newtonsoft.Json.JsonConvert.SerializeObject(dsProjectLandDetails)

        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Saves a submission: one header row for the project, then a detail row for each non-heading
    ''' entry, all tied to the header id.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json)> _
    Public Shared Function RERASubmitHeaderInsert(ByVal objReraObject As Object) As String
        Try
            Dim objRet = New BusinessLogicLayer.RERASubmissionBL()
            Dim sMsg As String = ""
            Dim DeptSubId As Integer
            Dim Stage As String
            Dim intID As Integer
            Dim dtblProject As New DataTable
            Dim serializer As New JavaScriptSerializer()
            Dim intCount As Integer = 0
            Dim objRera As RERA
            ' ConvertToType maps the posted key/value object onto RERA, including its list of
            ' RERADetails.
            objRera = serializer.ConvertToType(Of RERA)(objReraObject)
            Dim intProjID As Integer
            intProjID = objRera.ProjID()


            ' The header records the project, the current server time and the session user; its
            ' returned id is passed to every detail insert.
            intID = objRet.RERASubmissionHeaderInsert(intProjID, DateTime.Now, HttpContext.Current.Session("username"))
            For Each objReraDetails As RERADetails In objRera.RERADetails
                ' A heading row only updates Stage, which then tags every later detail row until
                ' the next heading, so headings must come before their details. A detail row
                ' before any heading is sent with Stage still Nothing. In Visual Basic a string
                ' compared with Nothing equals "", and Or evaluates all three tests.
                If objReraDetails.Stage_ID = "" Or objReraDetails.Stage_ID = Nothing Or objReraDetails.Stage_ID = "null" Then
                    Stage = objReraDetails.Stage
                Else
                    ' Val reads the leading number of the text ids, giving 0 when there is none;
                    ' costs are passed on as text through CStr.
                    DeptSubId = objRet.RERASubmissionDetailInsert(intID, Stage, CInt(Val(objReraDetails.Building_Id)), CInt(Val(objReraDetails.Stage_ID)), objReraDetails.Total_Tasks, objReraDetails.Complete_Tasks, CStr(objReraDetails.Estimated_Cost), CStr(objReraDetails.Actual_Cost))
                End If
            Next
            ' Success returns an empty string; a failure is logged through the error service and
            ' returns a fixed message.
            Return sMsg
        Catch ex As Exception
            Services.ErrorHandlingService(ex, "")
            Return "Error in RERA Creation"
        End Try
    End Function

End Class
