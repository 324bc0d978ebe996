Imports Microsoft.VisualBasic

''' <summary>
''' Empty class with no members; it adds no behaviour itself.
''' </summary>
Public Class ITextLetterBase

End Class
