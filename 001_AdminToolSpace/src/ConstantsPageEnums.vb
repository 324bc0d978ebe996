''' <summary>
''' Modes and ids the library pages pass: RecordState and CommonFunctions.LibraryMode are
''' SetLibraryMode modes (0 add under a group, 1 edit an item, 2 add at the root, 3 new item, 4 root).
''' </summary>
Namespace Global
Partial Public Class Constants
    Public Enum RecordState
        AddNew = 0
        Edit = 1
        Disable = 4
    End Enum

    Public Enum PageTypeEnum
        EquipmentLibrary = PageType.Equipment_Library
    End Enum

    Public Enum SearchForEnum
        Equipment = SearchType.EquipmentList
    End Enum
End Class
End Namespace

Partial Public Class CommonFunctions
    Public Enum LibraryMode
        GroupDetails = 0
        ITEMDetails = 1
        GroupVisible = 2
        ITEMVisible = 3
    End Enum
End Class

Namespace Global
Partial Public Class Services
    Public Enum PageTypes
        MSP_InterFace = 9
    End Enum
End Class
End Namespace
