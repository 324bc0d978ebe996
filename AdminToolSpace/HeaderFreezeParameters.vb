Imports Microsoft.VisualBasic

''' <summary>
''' Property bag with no logic; each value keeps its type's default until a caller sets it.
''' </summary>
Public Class HeaderFreezeParameters
    Public Property GridCss_Class As String
    Public Property HeaderRowOnSight_CssClass As String
    Public Property HeaderRowOutOfSight_CssClass As String
    Public Property FreezingPosition As Integer
    Public Property ShowTableFreezingIcon As Boolean
End Class
