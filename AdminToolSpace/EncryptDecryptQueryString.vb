' Turns strings into DES-encrypted Base64 text that can sit in a query string, and back again. The
' public Encrypt calls the private Encrypt with a fixed key and then swaps characters for
' underscore tokens. The public Decrypt undoes those swaps before calling the private Decrypt with
' the same key. Both private methods write the key bytes into the key field and use the fixed IV,
' so text decrypts only with that same key and IV.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class EncryptDecryptQueryString
    Private key As Byte() = New Byte(-1) {}
    ''' <summary>
    ''' DES works on 8-byte blocks, so the IV has exactly 8 bytes.
    ''' </summary>
    Private IV As Byte() = {18, 52, 86, 120, 144, _
     171, 205, 239}

    ' To Decrypt String/QueryString 
    Private Function Decrypt(ByVal stringToDecrypt As String, ByVal sEncryptionKey As String) As String
        Dim inputByteArray As Byte() = New Byte(stringToDecrypt.Length) {}
        Try
            ' DES takes an 8-byte key; a key whose UTF-8 form has another length makes
            ' CreateDecryptor throw, and the catch then returns the message text.
            key = System.Text.Encoding.UTF8.GetBytes(sEncryptionKey)
            Dim des As New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(stringToDecrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)

            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim textEncoding As System.Text.Encoding = System.Text.Encoding.UTF8
            Return textEncoding.GetString(ms.ToArray())
        Catch e As Exception
            ' A failure comes back as the exception message instead of an exception, so the caller
            ' receives ordinary text.
            Return e.Message
        End Try
    End Function

    ' To Encrypt String/QueryString 
    Private Function Encrypt(ByVal stringToEncrypt As String, ByVal SEncryptionKey As String) As String
        Try
            key = System.Text.Encoding.UTF8.GetBytes(SEncryptionKey)
            Dim des As New DESCryptoServiceProvider()
            Dim inputByteArray As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return Convert.ToBase64String(ms.ToArray())
        Catch e As Exception
            Return e.Message
        End Try
    End Function

    Public Function Encrypt(ByVal aValue As String) As String
        Dim lStr As String = Encrypt(aValue, "CHANGEME")
        ' VB string literals have no escape sequences, so "\n" here is a backslash followed by an
        ' n, not a newline.
        lStr = lStr.Replace("\n", "_sn")
        lStr = lStr.Replace("\b", "_sb")
        lStr = lStr.Replace("\r", "_sr")
        lStr = lStr.Replace("\c", "_sc")
        lStr = lStr.Replace("\\", "_ss")
        lStr = lStr.Replace("\0", "_s0")
        lStr = lStr.Replace("\t", "_st")
        ' Base64 uses only letters, digits, +, / and =, never an underscore, so the _bs, _pp and
        ' _ep tokens cannot collide with real Base64 text and Decrypt can restore it exactly.
        lStr = lStr.Replace("/", "_bs")
        lStr = lStr.Replace("%", "_ps")
        lStr = lStr.Replace("+", "_pp")
        lStr = lStr.Replace("=", "_ep")
        Return lStr
    End Function

    Public Function Decrypt(ByVal aValue As String) As String
        Dim lStr As String = aValue
        lStr = lStr.Replace("_sn", "\n")
        lStr = lStr.Replace("_sb", "\b")
        lStr = lStr.Replace("_sr", "\r")
        lStr = lStr.Replace("_sc", "\c")
        lStr = lStr.Replace("_ss", "\\")
        lStr = lStr.Replace("_s0", "\0")
        lStr = lStr.Replace("_st", "\t")
        lStr = lStr.Replace("_bs", "/")
        lStr = lStr.Replace("_ps", "%")
        lStr = lStr.Replace("_pp", "+")
        lStr = lStr.Replace("_ep", "=")
        Return Decrypt(lStr, "CHANGEME")
    End Function

End Class
