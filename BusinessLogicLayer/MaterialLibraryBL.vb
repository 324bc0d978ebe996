' Material master and library records are inserted, updated, read and deleted through direct calls
' to a new MaterialLibraryDL each time. GetMaterialListLibraryWise and GetMaterialListMasterWise
' instead turn DL rows into MaterialLibrary objects with tree IDs. Master data is scoped by GUID
' and library data by library number. The two list methods share the same row mapping, so a column
' name change must be made in both. Tree moves and merges also pass straight through, and no state
' is kept between calls.
Imports Microsoft.VisualBasic
Public Class MaterialLibraryBL

    ''' <summary>
    ''' The master insert takes GUID as well as the user name. The library and update variants below
    ''' take only the user name.
    ''' </summary>
    Public Function MaterialMasterInsert(ByVal objMaterialMaster As HighriseEntityFramework.MaterialLibrary, UserName As String, GUID As Integer) As Integer
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.MaterialMasterInsert(objMaterialMaster, UserName, GUID)
    End Function

    Public Function OtherMaterialMasterUpdate(ByVal objMaterialMaster As HighriseEntityFramework.MaterialLibrary, UserName As String) As Integer
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.OtherMaterialMasterUpdate(objMaterialMaster, UserName)
    End Function

    ''' <summary>
    ''' Unlike the other writes, this returns the DL's List(Of String) as is.
    ''' </summary>
    Public Function MaterialLibraryInsert(ByVal objMaterialMaster As HighriseEntityFramework.MaterialLibrary, UserName As String) As List(Of String)
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.MaterialLibraryInsert(objMaterialMaster, UserName)
    End Function

    ''' <summary>
    ''' Deletes by material number alone, and no usage check runs here. CheckMaterialIsUsed is a
    ''' separate call.
    ''' </summary>
    Public Function MaterialLibraryDelete(ByVal intMaterialNo As Integer) As Integer
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.MaterialLibraryDelete(intMaterialNo)
    End Function

    Public Function MaterialMasterUpdate(ByVal objMaterialMaster As HighriseEntityFramework.MaterialLibrary, UserName As String) As Integer
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.MaterialMasterUpdate(objMaterialMaster, UserName)
    End Function

    Public Function MaterialLibraryUpdate(ByVal objMaterialMaster As HighriseEntityFramework.MaterialLibrary, UserName As String) As Integer
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.MaterialLibraryUpdate(objMaterialMaster, UserName)
    End Function

    ''' <summary>
    ''' Takes the same material number as GetMaterialLibraryDetails below but uses a different DL
    ''' read.
    ''' </summary>
    Public Function GetMaterialDetails(ByVal intMaterialNo As Integer) As DataTable
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.GetMaterialDetails(intMaterialNo)
    End Function

    Public Function GetMaterialLibraryDetails(ByVal intMaterialNo As Integer) As DataTable
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.GetMaterialLibraryDetails(intMaterialNo)
    End Function

    ''' <summary>
    ''' Reads one library's materials of a type and maps each row to a MaterialLibrary. A Nothing or
    ''' empty table yields an empty list, never Nothing.
    ''' </summary>
    Public Function GetMaterialListLibraryWise(ByVal intLibraryNo As Integer, ByVal intTypeNo As Integer) As List(Of HighriseEntityFramework.MaterialLibrary)

        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Dim objMaterialLibraryList As New List(Of HighriseEntityFramework.MaterialLibrary)
        Dim objDT As DataTable = New DataTable()
        If intTypeNo = 0 Then
            objDT = objMaterialLibraryDL.GetMaterialListLibraryWise(intLibraryNo, intTypeNo)
        Else
            objDT = objMaterialLibraryDL.GetMaterialListLibraryWise(intLibraryNo, intTypeNo)
        End If
        Dim objMaterialLibrary As HighriseEntityFramework.MaterialLibrary
        If objDT IsNot Nothing Then
            If objDT.Rows.Count > 0 Then
                ' Material_no and Lib_childpresent go through Convert.ToInt32, so a DBNull in
                ' either throws InvalidCastException. Text columns use ToString, which turns
                ' DBNull into an empty string before Trim.
                For Each objRow As DataRow In objDT.Rows
                    objMaterialLibrary = New HighriseEntityFramework.MaterialLibrary
                    objMaterialLibrary.MaterialName = objRow("Material_Name").ToString().Trim()
                    objMaterialLibrary.MaterialNo = Convert.ToInt32(objRow("Material_no"))
                    objMaterialLibrary.Librarychildpresent = Convert.ToInt32(objRow("Lib_childpresent"))
                    objMaterialLibrary.UnitName = objRow("Unit_name").ToString().Trim()
                    objMaterialLibrary.TreeId = objRow("Tree_Id").ToString().Trim()
                    ' Rows with Lib_childpresent 0 show the unit after the name, so "Cement" with
                    ' unit "Bag" becomes "Cement - Bag". Other rows keep the trimmed name.
                    If objMaterialLibrary.Librarychildpresent = 0 Then
                        objMaterialLibrary.MaterialName = objMaterialLibrary.MaterialName + " - " + objMaterialLibrary.UnitName
                    End If
                    objMaterialLibraryList.Add(objMaterialLibrary)
                Next
            End If
        End If
        Return objMaterialLibraryList

    End Function
    ''' <summary>
    ''' Uses the same mapping as GetMaterialListLibraryWise, but the rows come from the master list
    ''' for the type and GUID rather than from a library.
    ''' </summary>
    Public Function GetMaterialListMasterWise(ByVal intTypeNo As Integer, ByVal GUID As Integer) As List(Of HighriseEntityFramework.MaterialLibrary)

        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Dim objMaterialLibraryList As New List(Of HighriseEntityFramework.MaterialLibrary)
        Dim objDT As DataTable = New DataTable()
        If intTypeNo = 0 Then
            objDT = objMaterialLibraryDL.GetMaterialListMasterWise(intTypeNo, GUID)
        Else
            objDT = objMaterialLibraryDL.GetMaterialListMasterWise(intTypeNo, GUID)
        End If
        Dim objMaterialLibrary As HighriseEntityFramework.MaterialLibrary
        If objDT IsNot Nothing Then
            If objDT.Rows.Count > 0 Then
                For Each objRow As DataRow In objDT.Rows
                    objMaterialLibrary = New HighriseEntityFramework.MaterialLibrary
                    objMaterialLibrary.MaterialName = objRow("Material_Name").ToString().Trim()
                    objMaterialLibrary.MaterialNo = Convert.ToInt32(objRow("Material_no"))
                    objMaterialLibrary.Librarychildpresent = Convert.ToInt32(objRow("Lib_childpresent"))
                    objMaterialLibrary.UnitName = objRow("Unit_name").ToString().Trim()
                    objMaterialLibrary.TreeId = objRow("Tree_Id").ToString().Trim()
                    ' Applies the same unit-suffix rule as the library-wise list, so both lists
                    ' show leaf names alike.
                    If objMaterialLibrary.Librarychildpresent = 0 Then
                        objMaterialLibrary.MaterialName = objMaterialLibrary.MaterialName + " - " + objMaterialLibrary.UnitName
                    End If
                    objMaterialLibraryList.Add(objMaterialLibrary)
                Next
            End If
        End If
        Return objMaterialLibraryList
    End Function

    ''' <summary>
    ''' Passes the library number together with GUID and returns the DataSet unchanged.
    ''' </summary>
    Public Function GetMaterialMasterData(ByVal intLibraryNo As Integer, GUID As Integer) As DataSet
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()

        Return objMaterialLibraryDL.GetMaterialMasterData(intLibraryNo, GUID)
    End Function

    Public Function CheckMaterialIsUsed(ByVal intMaterialNo As Integer) As DataTable
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.CheckMaterialIsUsed(intMaterialNo)
    End Function
    ''' <summary>
    ''' Passes material_no alongside the name, library number and GUID. What counts as a duplicate
    ''' is decided by the DL's returned rows.
    ''' </summary>
    Public Function CheckMaterialAlreadyExists(ByVal strMaterialName As String, material_no As Integer, ByVal GUID As Integer, ByVal Lib_No As Integer) As DataTable
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.CheckMaterialAlreadyExists(strMaterialName, material_no, GUID, Lib_No)
    End Function
    ''' <summary>
    ''' No return type is declared, so the DL result comes back as Object. The tree ID is trimmed
    ''' first, and a Nothing tree ID throws NullReferenceException at ToString.
    ''' </summary>
    Public Function CutPasteTreeNode(ByVal intDestinationTaskNo As Integer, ByVal strSourceTaskTreeID As String, ByVal intToLibraryNo As Integer)
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.CutPasteTreeNode(intDestinationTaskNo, strSourceTaskTreeID.ToString().Trim(), intToLibraryNo)
    End Function
    ''' <summary>
    ''' nodetype is a string passed unchanged, and the integer result is the DL's.
    ''' </summary>
    Public Function MergeMaterialLabourTask(ByVal intMaterialNo As Integer, ByVal NewNo As Integer, ByVal nodetype As String) As Integer
        Dim objMaterialLibraryDL As New DataAccessLayer.MaterialLibraryDL()
        Return objMaterialLibraryDL.MergeMaterialLabourTask(intMaterialNo, NewNo, nodetype)
    End Function

End Class
