''' <summary>
''' Modes and ids the library pages pass: RecordState and CommonFunctions.LibraryMode are
''' SetLibraryMode modes (0 a group or the root chosen, 1 an item chosen, 2 add at the root, 3 a new item).
''' </summary>
Namespace Global
Partial Public Class Constants
    Public Enum RecordState
        AddNew = 2
        Edit = 3
        Disable = 0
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
