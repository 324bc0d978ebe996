''' <summary>
''' Holds one material row's unit, store, group, number, category, quantity, rate and amount, all as
''' text; callers must parse the numbers before doing arithmetic.
''' </summary>
Public Class MAt_EditDetails
    Public Property unit As String
    Public Property store As String
    Public Property mat_group As String
    Public Property Qty As String
    Public Property Rate As String
    Public Property amt As String
    Public Property material_no As String
    Public Property material_cat As String
End Class
