Imports System.Data
Imports HighriseEntityFramework

Public Class TaskEstimateApprovalDL
    ''' <summary>
    ''' Each instance creates its own helper for its two procedures.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    ''' <summary>
    ''' The page index and size reach the procedure unchanged.
    ''' </summary>
    Public Function GetTaskEstimateApproval(ByVal ProjNo As Integer, ByVal Treeid As String, ByVal PageIndex As Integer, ByVal PageSize As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_TaskEstimateApproval_GetTaskEstimateApproval", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TreeId", Treeid),
                                             SQLHelper.Param("@PageIndex", PageIndex), SQLHelper.Param("@PageSize", PageSize))
    End Function

    ''' <summary>
    ''' Every value comes from the entity's properties. TaskNos is sent as a single parameter, so a
    ''' batch of tasks travels in one value. Convert.ToString turns a Nothing or DBNull scalar into
    ''' "".
    ''' </summary>
    Public Function ApproveUnapprove(ByVal objTaskEstimateApproval As TaskEstimateApproval) As String
        ' Inside the With block the properties are read from objTaskEstimateApproval, so it must
        ' not be Nothing.
        With objTaskEstimateApproval
            Return Convert.ToString(objSQLHelper.ExecuteScalar("SP_Web_TaskEstimateApproval_ApproveUnapprove", SQLHelper.Param("@TaskNos", .TaskNos), SQLHelper.Param("@ProjNo", .ProjNo),
                                                               SQLHelper.Param("@UserId", .UserId), SQLHelper.Param("@FileName", .FileName), SQLHelper.Param("@Tokenid", .Tokenid),
                                                               SQLHelper.Param("@TransactionId", .TransactionId), SQLHelper.Param("@HostName", .HostName),
                                                               SQLHelper.Param("@EstimateLockStatus", .EstimateLockStatus), SQLHelper.Param("@EstimateAppId", .EstimateAppId)))
        End With
    End Function
End Class
