Imports Microsoft.VisualBasic

Public Class EncryptionVB6
    ''' <summary>
    ''' Adds 73 to each character code, so "A" (65) becomes character 138; an empty input never
    ''' assigns Total and returns Nothing.
    ''' </summary>
    Public Shared Function Encrypt(ByVal Name As String) As String

        Dim X, C As Long
        Dim S As String
        Dim Total As String
        C = 73
        For X = 1 To Len(Name)
            S = Asc(Mid(Name, X, 1))
            S = Chr(CDbl(S) + C)
            Total = Total & S
        Next X
        Encrypt = Total

    End Function
    ''' <summary>
    ''' Reverses Encrypt by subtracting the same 73 from each code, turning character 138 back into
    ''' "A" (65).
    ''' </summary>
    Public Shared Function Decrypt(ByVal Name As String) As String

        Dim X, C As Long
        Dim S As String
        Dim Total As String
        C = 73
        For X = 1 To Len(Name)
            S = Asc(Mid(Name, X, 1))
            S = Chr(CDbl(S) - C)
            Total = Total & S
        Next X
        Decrypt = Total

    End Function

End Class
