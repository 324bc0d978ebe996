' Forwards re-estimate requests to ReEstimateDL, creating a new data-layer object for every call.
' It adds fixed reason ids and converts flags into the forms the data layer expects. Quantity
' methods turn the add-missing and remove-extra Booleans into "Y" or "N" and always pass the
' quantity reason id. Cost methods turn the all-tasks Boolean into 1 or 0 and always pass the cost
' reason id. AllowReEstimateCompletedAndStartedTasks reduces a rights lookup to a Boolean.
Imports DataAccessLayer
''' <summary>
''' ReEstimateBL handles ReEstimate Logic layer related to library
''' </summary>
Public Class ReEstimateBL

    ''' <summary>
    ''' Sent with every cost re-estimate call; callers cannot choose another value.
    ''' </summary>
    Const REESTIMATE_COST_REASON_ID As Integer = 5
    ''' <summary>
    ''' Sent with every quantity re-estimate call; callers cannot choose another value.
    ''' </summary>
    Const REESTIMATE_QTY_REASON_ID As Integer = 6
    ''' <summary>
    ''' boolAllTasks True is sent as this value and False as the NOTALLTASKS value, so True gives 1
    ''' and False gives 0.
    ''' </summary>
    Const REESTIMATE_COST_TYPE_ALLTASKS As Integer = 1
    Const REESTIMATE_COST_TYPE_NOTALLTASKS As Integer = 0

    ''' <summary>
    ''' The three library list methods differ only in which data-layer query they call.
    ''' </summary>
    Public Function GetMaterialLibListForReEstimate(ByVal intLibNo As Integer) As DataTable
        Dim objReEstimateDL As New ReEstimateDL

        Return objReEstimateDL.GetMaterialLibListForReEstimate(intLibNo)

    End Function
    Public Function GetLabourLibListForReEstimate(ByVal intLibNo As Integer) As DataTable
        Dim objReEstimateDL As New ReEstimateDL

        Return objReEstimateDL.GetLabourLibListForReEstimate(intLibNo)

    End Function
    Public Function GetEquipmentLibListForReEstimate(ByVal intLibNo As Integer) As DataTable
        Dim objReEstimateDL As New ReEstimateDL

        Return objReEstimateDL.GetEquipmentLibListForReEstimate(intLibNo)

    End Function


    Public Function ReEstimateAllQty(strTreeID As String, ByVal boolAddMissing As Boolean, ByVal boolRemoveExtra As Boolean, _
                                         strRemark As String, strUserName As String, strCompName As String, LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        Dim addMissing As Char
        Dim removeExtra As Char
        Dim objReEstimateDL As New ReEstimateDL
        ' Each Boolean flag becomes one Char. For example, boolAddMissing True with
        ' boolRemoveExtra False sends "Y" and "N".
        If boolAddMissing = True Then addMissing = "Y"c Else addMissing = "N"c
        If boolRemoveExtra = True Then removeExtra = "Y"c Else removeExtra = "N"c
        ' The Char flags go after strTreeID, then the fixed quantity reason id, then the caller's
        ' remark, user, computer name, library task and type, in that order.
        Return objReEstimateDL.ReEstimateAllQty(strTreeID, addMissing, removeExtra,
                                                   REESTIMATE_QTY_REASON_ID, strRemark, strUserName, strCompName, LibTaskNo, typeNo)

    End Function

    ''' <summary>
    ''' Same flag conversion as ReEstimateAllQty, limited to one material number.
    ''' </summary>
    Public Function ReEstimateMaterialQty(ByVal strTreeID As String, ByVal intMaterialNo As Integer, ByVal boolAddMissing As Boolean,
                                     ByVal boolRemoveExtra As Boolean, ByVal strRemark As String, ByVal strUserName As String, ByVal strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        Dim addMissing As Char
        Dim removeExtra As Char
        Dim objReEstimateDL As New ReEstimateDL

        If boolAddMissing = True Then addMissing = "Y"c Else addMissing = "N"c
        If boolRemoveExtra = True Then removeExtra = "Y"c Else removeExtra = "N"c

        Return objReEstimateDL.ReEstimateMaterialQty(strTreeID, intMaterialNo, addMissing, removeExtra,
                                                     REESTIMATE_QTY_REASON_ID, strRemark, strUserName, strCompName, LibTaskNo, typeNo)

    End Function

    ''' <summary>
    ''' Same flag conversion as ReEstimateAllQty, limited to one labour number.
    ''' </summary>
    Public Function ReEstimateLabourQty(ByVal strTreeID As String, ByVal intLabourNo As Integer, ByVal boolAddMissing As Boolean, _
                                     ByVal boolRemoveExtra As Boolean, ByVal strRemark As String, ByVal strUserName As String, strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        Dim addMissing As Char
        Dim removeExtra As Char
        Dim objReEstimateDL As New ReEstimateDL
        If boolAddMissing = True Then addMissing = "Y"c Else addMissing = "N"c
        If boolRemoveExtra = True Then removeExtra = "Y"c Else removeExtra = "N"c


        Return objReEstimateDL.ReEstimateLabourQty(strTreeID, intLabourNo, addMissing, removeExtra, _
                                                   REESTIMATE_QTY_REASON_ID, strRemark, strUserName, strCompName, LibTaskNo, typeNo)
    End Function

    ''' <summary>
    ''' Same flag conversion as ReEstimateAllQty, limited to one equipment number.
    ''' </summary>
    Public Function ReEstimateEquipmentQty(ByVal strTreeID As String, ByVal intEquipmentNo As Integer, ByVal boolAddMissing As Boolean, _
                                     ByVal boolRemoveExtra As Boolean, ByVal strRemark As String, ByVal strUserName As String, strCompName As String, ByVal LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        Dim addMissing As Char
        Dim removeExtra As Char
        Dim objReEstimateDL As New ReEstimateDL
        If boolAddMissing = True Then addMissing = "Y"c Else addMissing = "N"c
        If boolRemoveExtra = True Then removeExtra = "Y"c Else removeExtra = "N"c

        Return objReEstimateDL.ReEstimateEquipmentQty(strTreeID, intEquipmentNo, addMissing, removeExtra, _
                                                   REESTIMATE_QTY_REASON_ID, strRemark, strUserName, strCompName, LibTaskNo, typeNo)
    End Function

    ''' <summary>
    ''' There are no add or remove flags here. The single Boolean selects all tasks (1) or not (0),
    ''' and it is sent after the remark, not before it.
    ''' </summary>
    Public Function ReEstimateMaterialCost(strTreeID As String, intMaterialNo As Integer, strRemark As String, _
                                           boolAllTasks As Boolean, strUserName As String, strCompName As String, LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        Dim intAllTasks As Integer
        Dim objReEstimateDL As New ReEstimateDL
        ' For example, boolAllTasks False sends 0 along with reason id 5.
        If boolAllTasks = True Then intAllTasks = REESTIMATE_COST_TYPE_ALLTASKS Else intAllTasks = REESTIMATE_COST_TYPE_NOTALLTASKS

        Return objReEstimateDL.ReEstimateMaterialCost(strTreeID, intMaterialNo, REESTIMATE_COST_REASON_ID, strRemark, _
                                                intAllTasks, strUserName, strCompName, LibTaskNo, typeNo)

    End Function

    ''' <summary>
    ''' Same mapping as ReEstimateMaterialCost, applied to one labour number.
    ''' </summary>
    Public Function ReEstimateLabourCost(strTreeID As String, intLabourNo As Integer, strRemark As String, _
                                          boolAllTasks As Boolean, strUserName As String, strCompName As String, LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        Dim intAllTasks As Integer
        Dim objReEstimateDL As New ReEstimateDL
        If boolAllTasks = True Then intAllTasks = REESTIMATE_COST_TYPE_ALLTASKS Else intAllTasks = REESTIMATE_COST_TYPE_NOTALLTASKS

        Return objReEstimateDL.ReEstimateLabourCost(strTreeID, intLabourNo, REESTIMATE_COST_REASON_ID, strRemark, _
                                                intAllTasks, strUserName, strCompName, LibTaskNo, typeNo)

    End Function

    ''' <summary>
    ''' Same mapping as ReEstimateMaterialCost, applied to one equipment number.
    ''' </summary>
    Public Function ReEstimateEquipmentCost(strTreeID As String, intEquipmentNo As Integer, strRemark As String, _
                                          boolAllTasks As Boolean, strUserName As String, strCompName As String, LibTaskNo As Integer, ByVal typeNo As Integer) As Integer
        Dim intAllTasks As Integer
        Dim objReEstimateDL As New ReEstimateDL
        If boolAllTasks = True Then intAllTasks = REESTIMATE_COST_TYPE_ALLTASKS Else intAllTasks = REESTIMATE_COST_TYPE_NOTALLTASKS

        Return objReEstimateDL.ReEstimateEquipmentCost(strTreeID, intEquipmentNo, REESTIMATE_COST_REASON_ID, strRemark, _
                                                intAllTasks, strUserName, strCompName, LibTaskNo, typeNo)

    End Function

    ''' <summary>
    ''' The result depends only on whether the rights query returns rows. The column values are
    ''' never read.
    ''' </summary>
    Public Function AllowReEstimateCompletedAndStartedTasks(strUserName As String, UserId As String) As Boolean
        Dim dt As DataTable
        Dim bAllow As Boolean = False
        Dim objReEstimateDL As New ReEstimateDL
        dt = objReEstimateDL.GetUserRightsForReEstimateCompletedAndStartedTasks(strUserName, UserId)

        ' A Nothing table or zero rows leaves bAllow False; one or more rows make it True. For
        ' example, two rows still give just True.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                bAllow = True
            End If
        End If

        Return bAllow
    End Function

    ''' <summary>
    ''' Get TaskLibraryList
    ''' </summary>
    ''' <returns>TaskLibraryList</returns>
    Public Function GetTaskLibraryList(PROJNO As Integer) As DataTable
        Dim objReEstimateDL As New ReEstimateDL
        Return objReEstimateDL.GetTaskLibraryList(PROJNO)
    End Function


    Public Function GetProjectWiseRate(PROJNO As Integer) As DataTable
        Dim objReEstimateDL As New ReEstimateDL
        Return objReEstimateDL.GetProjectWiseRate(PROJNO)
    End Function
End Class
