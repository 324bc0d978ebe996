' Stands in for the interop enumerations the callers name, with Excel's values.
Public Enum XlSaveAsAccessMode
    xlNoChange = 1
End Enum

Public Enum XlBordersIndex
    xlEdgeLeft = 7
    xlEdgeTop = 8
    xlEdgeBottom = 9
    xlEdgeRight = 10
End Enum

Public Enum XlBorderWeight
    xlHairline = 1
    xlThin = 2
    xlMedium = -4138
    xlThick = 4
End Enum

Public Enum Constants
    xlSingle = 2
End Enum
