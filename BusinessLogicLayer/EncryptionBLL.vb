''' <summary>
''' Query-string decryption. AdminToolSpace references this project, so its
''' EncryptDecryptQueryString is reached late-bound, by name, at run time.
''' </summary>
Public Class EncryptionBLL

    Public Function Decryptdata(ByVal strData As String) As String
        Dim objDecrypter As Object = Activator.CreateInstance(Type.GetType("AdminToolSpace.EncryptDecryptQueryString, AdminToolSpace", True))
        Return objDecrypter.Decrypt(strData)
    End Function

End Class
