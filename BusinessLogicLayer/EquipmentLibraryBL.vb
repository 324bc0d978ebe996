Imports System.Data
Imports HighriseEntityFramework
Imports DataAccessLayer

''' <summary>
''' Equipment library tree, details and edits. Each method creates a new EquipmentLibraryDL for
''' the call.
''' </summary>
Public Class EquipmentLibraryBL

    ''' <summary>
    ''' Children of node intParentNodeNo (0 = top) in the library. A Lib_Child_No above 0 marks a
    ''' group. A Nothing or empty table gives an empty list.
    ''' </summary>
    Public Function GetEquipmentsFromLibrary(ByVal intLibraryNo As Integer, ByVal intParentNodeNo As Integer) As List(Of EquipmentLibrary)
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        Dim lstEquipments As New List(Of EquipmentLibrary)
        ' The table holds one row per child of intParentNodeNo in library intLibraryNo, and its
        ' row order becomes the list order.
        Dim objDT As DataTable = objEquipmentLibraryDL.GetEquipmentsFromLibrary(intLibraryNo, intParentNodeNo)
        If objDT IsNot Nothing Then
            For Each objRow As DataRow In objDT.Rows
                Dim objEquipment As New EquipmentLibrary
                ' Convert.ToInt32 throws InvalidCastException on DBNull, so Equip_No and
                ' Lib_Child_No must not be NULL in the result. The text columns turn DBNull into
                ' an empty string through ToString instead.
                objEquipment.EquipNo = Convert.ToInt32(objRow("Equip_No"))
                ' Trim removes padding, so a stored "  Pump  " is listed as "Pump".
                objEquipment.EquipName = objRow("Equip_Name").ToString().Trim()
                objEquipment.LibChildNo = Convert.ToInt32(objRow("Lib_Child_No"))
                ' Tree_Id stays text rather than a number, matching CutPasteTreeNode, which also
                ' names its source node by a string tree id.
                objEquipment.TreeId = objRow("Tree_Id").ToString().Trim()
                lstEquipments.Add(objEquipment)
            Next
        End If
        ' An empty result still yields a list object, never Nothing, so callers can loop without a
        ' check.
        Return lstEquipments
    End Function

    Public Function GetEquipmentDetailsFromLibrary(ByVal intEquipNo As Integer) As DataTable
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        Return objEquipmentLibraryDL.GetEquipmentDetailsFromLibrary(intEquipNo)
    End Function

    Public Function GetEquipmentUnits(ByVal intLibraryNo As Integer) As DataTable
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        Return objEquipmentLibraryDL.GetEquipmentUnits(intLibraryNo)
    End Function

    Public Function CheckEquipmentAlreadyExists(ByVal strEquipName As String, ByVal GUID As Integer) As DataTable
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        Return objEquipmentLibraryDL.CheckEquipmentAlreadyExists(strEquipName, GUID)
    End Function

    ''' <summary>
    ''' Returns the data layer's values under the keys "NewEquipID" and "NewTreeId".
    ''' </summary>
    Public Function AddEquipmentDetails(ByVal objEquipment As EquipmentLibrary, ByVal UserName As String) As Dictionary(Of String, Object)
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        ' The dictionary comes back exactly as the data layer built it. Reading a key it did not
        ' add throws KeyNotFoundException from the indexer.
        Return objEquipmentLibraryDL.AddEquipmentDetails(objEquipment, UserName)
    End Function

    ''' <summary>
    ''' The whole EquipmentLibrary object goes down together with the user name; which of its fields
    ''' are written is decided in the data layer.
    ''' </summary>
    Public Function UpdateEquipmentLibrary(ByVal objEquipment As EquipmentLibrary, ByVal UserName As String) As Integer
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        Return objEquipmentLibraryDL.UpdateEquipmentLibrary(objEquipment, UserName)
    End Function

    Public Function DeleteEquipmentDetails(ByVal intEquipNo As Integer, ByVal UserName As String) As Integer
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        Return objEquipmentLibraryDL.DeleteEquipmentDetails(intEquipNo, UserName)
    End Function

    ''' <summary>
    ''' The source node goes as tree id text and the destination as a number, along with the target
    ''' library number and user name. The data layer's integer comes back untouched.
    ''' </summary>
    Public Function CutPasteTreeNode(ByVal intDestinationNo As Integer, ByVal strSourceTreeID As String, ByVal intToLibraryNo As Integer, ByVal UserName As String) As Integer
        Dim objEquipmentLibraryDL As New EquipmentLibraryDL
        Return objEquipmentLibraryDL.CutPasteTreeNode(intDestinationNo, strSourceTreeID, intToLibraryNo, UserName)
    End Function

End Class
