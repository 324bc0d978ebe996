' Turns labour requests into calls on a LabourLibraryDL, and every method first puts a new
' instance into the shared field. A library number of 0 picks the master form of a lookup, detail
' read, update or duplicate check, and any other value picks the library form. GetLabourNodeList
' maps rows into Labour objects, and the delete guards turn DL counts or statuses into yes/no
' answers. UpdateLabourDetails and DeleteLabour return True only when the DL reports a positive
' count.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports HighriseEntityFramework
Imports System.Collections.Generic
Imports DataAccessLayer

Public Class LabourLibraryBL

    ''' <summary>
    ''' Holds Nothing until a method runs, and each method replaces it rather than reusing an
    ''' earlier instance.
    ''' </summary>
    Private objLabourLibraryDL As DataAccessLayer.LabourLibraryDL
    ''' <summary>
    ''' Builds one level of the labour tree as a list. A Nothing or empty table gives an empty list,
    ''' never Nothing.
    ''' </summary>
    Public Function GetLabourNodeList(ByVal GUID As Integer, Optional ByVal intLibraryNo As Integer = 0, Optional ByVal intParentNodeNo As Integer = 0) As List(Of Labour)
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL
        Dim objLabourList As New List(Of Labour)
        Dim objDT As DataTable = New DataTable()

        ' Only a nonzero library number runs the query. With 0, objDT stays the empty table made
        ' above and the loop adds nothing.
        If intLibraryNo <> 0 Then
            objDT = objLabourLibraryDL.GetLabourNodeListFromLabourLib(intLibraryNo, intParentNodeNo)

        End If
        Dim objLabour As Labour
        If objDT IsNot Nothing Then
            If objDT.Rows.Count > 0 Then
                ' Labour_No, Lib_Child_No and Parent go through Convert.ToInt32, so a DBNull in
                ' any of them throws InvalidCastException. Text columns use ToString, which turns
                ' DBNull into an empty string before Trim.
                For Each objRow As DataRow In objDT.Rows
                    objLabour = New Labour
                    objLabour.LabourName = objRow("Labour_Name").ToString().Trim()
                    objLabour.LabourNo = Convert.ToInt32(objRow("Labour_No"))
                    objLabour.LabourChildNo = Convert.ToInt32(objRow("Lib_Child_No"))
                    objLabour.UnitName = objRow("Unit_name").ToString().Trim()
                    objLabour.TreeID = objRow("Tree_Id").ToString().Trim()

                    ' Rows whose Lib_Child_No is 0 get their unit appended, so "Mason" with unit
                    ' "Day" becomes "Mason - Day". Other rows keep the trimmed name.
                    If objLabour.LabourChildNo = 0 Then
                        objLabour.LabourName = objLabour.LabourName + " - " + objLabour.UnitName
                    End If

                    objLabour.Parent = Convert.ToInt32(objRow("Parent"))
                    objLabourList.Add(objLabour)

                Next
            End If
        End If
        Return objLabourList
    End Function

    Public Function GetLabourLookupsData(ByVal GUID As Integer, Optional ByVal intLibraryNo As Integer = 0) As DataSet
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Dim objLabourLookupsData As DataSet = New DataSet()

        ' 0 reads the master lookups for GUID. Any other value reads that library's lookups and
        ' also passes GUID.
        If intLibraryNo = 0 Then
            objLabourLookupsData = objLabourLibraryDL.GetLabourMasterLookupsData(GUID)
        Else
            objLabourLookupsData = objLabourLibraryDL.GetLabourLibraryLookupsData(intLibraryNo, GUID)
        End If

        Return objLabourLookupsData
    End Function

    ''' <summary>
    ''' Unlike GetLabourLookupsData, a library number of 0 runs no query here and returns an empty
    ''' DataSet with no tables.
    ''' </summary>
    Public Function GetLabourLookupsDataAsperLib(ByVal intLibraryNo As Integer, ByVal GUID As Integer) As DataSet
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Dim objLabourLookupsData As DataSet = New DataSet()

        If intLibraryNo <> 0 Then
            objLabourLookupsData = objLabourLibraryDL.GetLabourLibraryLookupsData(intLibraryNo, GUID)
        End If

        Return objLabourLookupsData
    End Function

    Public Function GetLabourDetails(ByVal intLabourNo As Integer, Optional ByVal intLibraryNo As Integer = 0) As DataTable
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Dim objDT As DataTable = New DataTable()

        ' 0 reads the master details for the labour number, and any other value reads that
        ' library's details. The table is returned as the DL gives it.
        If intLibraryNo = 0 Then
            objDT = objLabourLibraryDL.GetLabourMasterDetails(intLabourNo)
        Else
            objDT = objLabourLibraryDL.GetLabourLibraryDetails(intLabourNo, intLibraryNo)
        End If

        Return objDT
    End Function

    ''' <summary>
    ''' Routes by objLabour.LibraryNo: 0 updates only the master record, and anything else runs both
    ''' the library update and the category update.
    ''' </summary>
    Public Function UpdateLabourDetails(ByVal objLabour As Labour, ByVal UserName As String) As Boolean
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Dim intReturnVal, intHoursReturnVal As Integer

        If objLabour.LibraryNo = 0 Then
            intReturnVal = objLabourLibraryDL.UpdateLabourMasterDetails(objLabour, UserName)

            If intReturnVal > 0 Then
                Return True

            Else
                Return False
            End If

        Else
            intReturnVal = objLabourLibraryDL.UpdateLabourLibraryDetails(objLabour, UserName)
            intHoursReturnVal = objLabourLibraryDL.UpdateLabourCategoryDetails(objLabour, UserName)

            ' And does not short-circuit, and both calls above have already run anyway. The result
            ' is True only when both counts are positive, so 1 and 0 gives False even though the
            ' first update already ran.
            If intReturnVal > 0 And intHoursReturnVal > 0 Then
                Return True
            Else
                Return False
            End If
        End If


    End Function

    Public Function DeleteLabour(ByVal intLabourNo As Integer, ByVal UserName As String) As Boolean
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()

        Dim blnRetval As Boolean = False

        ' Any positive count gives True. A result of 0 or a negative value gives False.
        If objLabourLibraryDL.DeleteLabour(intLabourNo, UserName) > 0 Then
            blnRetval = True
        Else
            blnRetval = False
        End If
        Return blnRetval
    End Function

    Public Function AllowLabourDelete(ByVal intLabourNo As Integer, ByVal UserName As String) As Boolean
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()

        ' Any nonzero status, positive or negative, blocks deletion. Only 0 allows it.
        If objLabourLibraryDL.GetLabourStatus(intLabourNo, UserName) <> 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Starts from True, so a Nothing result or a table with no rows allows the group delete.
    ''' </summary>
    Public Function AllowLabourGroupDelete(ByVal strGroupNodeTreeID As String) As Boolean
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Dim blnAllowGroupDelete As Boolean
        Dim objDT As DataTable = New DataTable()

        Dim intLikeTreeIDs As Integer = 0

        blnAllowGroupDelete = True


        objDT = objLabourLibraryDL.GetSimilarTreeIDs(strGroupNodeTreeID)

        If objDT IsNot Nothing Then
            If objDT.Rows.Count > 0 Then

                intLikeTreeIDs = Convert.ToInt32(objDT.Rows(0)("NumOfLikeTreeIDs"))

                ' Reads the count from the first row only. A count of 0 or 1 allows deletion, and
                ' 2 or more refuses it.
                If intLikeTreeIDs > 1 Then
                    blnAllowGroupDelete = False
                Else
                    blnAllowGroupDelete = True
                End If

            End If
        End If

        Return blnAllowGroupDelete

    End Function

    ''' <summary>
    ''' With intLibNo 0 the name is checked in the master for GUID, otherwise within that library.
    ''' Any returned row counts as a match, whatever it contains.
    ''' </summary>
    Public Function LabourAlreadyExists(ByVal GUID As Integer, ByVal strLabourName As String, Optional ByVal intLibNo As Integer = 0) As Boolean
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Dim objDT As DataTable = New DataTable()

        If intLibNo = 0 Then
            objDT = objLabourLibraryDL.GetLabourNoForLabourName(GUID, strLabourName)
        Else
            objDT = objLabourLibraryDL.GetLabourNoForLabourNameAndLibNo(strLabourName, intLibNo)
        End If
        If objDT IsNot Nothing Then
            If objDT.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the DL's dictionary unchanged, so its keys and values are whatever the DL fills in.
    ''' </summary>
    Public Function AddNewLabourAndDetails(ByVal objLabour As Labour, ByVal UserName As String) As Dictionary(Of String, Object)
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Return objLabourLibraryDL.AddNewLabourAndDetails(objLabour, UserName)
    End Function

    ''' <summary>
    ''' No return type is declared, so the DL result comes back as Object. The source tree ID is
    ''' trimmed first, and a Nothing tree ID throws NullReferenceException at ToString.
    ''' </summary>
    Public Function CutPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intToLibraryNo As Integer, ByVal UserName As String)
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Return objLabourLibraryDL.CutPasteTreeNode(intDestinationTaskNo, strSourceTaskTreeID.ToString().Trim(), intToLibraryNo, UserName)
    End Function
    Public Function GetPageList(ByVal MODULE_ID As Integer) As DataTable

        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Return objLabourLibraryDL.GetPageList(MODULE_ID)
    End Function
    Public Function GetControlsList(ByVal pageNo As Double, ByVal GUID As Integer) As DataTable
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Return objLabourLibraryDL.GetControlsList(pageNo, GUID)
    End Function
    ''' <summary>
    ''' Passes the whole table along with GUID, and the integer result is the DL's own.
    ''' </summary>
    Public Function SaveControls(ByVal dt As DataTable, ByVal GUID As Integer) As Integer
        objLabourLibraryDL = New DataAccessLayer.LabourLibraryDL()
        Return objLabourLibraryDL.SaveControls(dt, GUID)
    End Function
End Class
