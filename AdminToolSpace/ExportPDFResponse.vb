Imports Microsoft.VisualBasic

''' <summary>
''' Declares no members, so its instances carry no state.
''' </summary>
Public Class ExportPDFResponse

End Class
