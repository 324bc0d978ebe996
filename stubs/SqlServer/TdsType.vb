' Part of the SQL Server stand-in: a TDS TYPE_INFO (the types SqlClient sends and the stand-in returns) with its
' value encoding.
Imports System.Data.Common
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Text
Imports MySqlConnector

Public Class TdsType
    Public Const PlpSize As Integer = &HFFFF

    Public TypeId As Byte
    Public Size As Integer
    Public Precision As Byte
    Public Scale As Byte
    Public Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private Function IsVariable() As Boolean
        Return TypeId = &HE7 OrElse TypeId = &HA7 OrElse TypeId = &HEF OrElse TypeId = &HAF OrElse TypeId = &HA5 OrElse TypeId = &HAD
    End Function

    Private Function IsText() As Boolean
        Return IsVariable() AndAlso TypeId <> &HA5 AndAlso TypeId <> &HAD
    End Function

    ''' <summary>
    ''' Single-byte text is always decoded and encoded as Latin1, and the collation read with the
    ''' type is ignored, whereas SQL Server uses the code page of that collation.
    ''' </summary>
    Private Function TextEncoding() As Encoding
        Return If(TypeId = &HE7 OrElse TypeId = &HEF, Encoding.Unicode, Encoding.Latin1)
    End Function

    ''' <summary>
    ''' Only the type ids listed here are accepted as RPC parameters; any other, such as datetime2,
    ''' time or money, throws NotSupportedException, whereas SQL Server accepts them.
    ''' </summary>
    Public Shared Function Read(ByVal objReader As BinaryReader) As TdsType
        Dim objType As New TdsType With {.TypeId = objReader.ReadByte()}
        Select Case objType.TypeId
            Case &H26, &H68, &H6D, &H6F, &H24 ' INTN, BITN, FLTN, DATETIMEN, GUID
                objType.Size = objReader.ReadByte()
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                objType.Size = objReader.ReadByte()
                objType.Precision = objReader.ReadByte()
                objType.Scale = objReader.ReadByte()
            Case &H28 ' DATEN
            Case &HE7, &HA7, &HEF, &HAF
                objType.Size = objReader.ReadUInt16()
                objType.Collation = objReader.ReadBytes(5)
            Case &HA5, &HAD
                objType.Size = objReader.ReadUInt16()
            Case Else
                Throw New NotSupportedException("TDS type 0x" & objType.TypeId.ToString("X2") & " is not handled")
        End Select
        Return objType
    End Function

    Public Sub WriteInfo(ByVal objWriter As BinaryWriter)
        objWriter.Write(TypeId)
        Select Case TypeId
            Case &H26, &H68, &H6D, &H6F, &H24
                objWriter.Write(CByte(Size))
            Case &H6A, &H6C
                objWriter.Write(CByte(Size))
                objWriter.Write(Precision)
                objWriter.Write(Scale)
            Case &HE7, &HA7, &HEF, &HAF
                objWriter.Write(CUShort(Size))
                objWriter.Write(Collation)
            Case &HA5, &HAD
                objWriter.Write(CUShort(Size))
        End Select
    End Sub

    ''' <summary>
    ''' The type a MariaDB result column goes out as.
    ''' </summary>
    Public Shared Function ForColumn(ByVal objColumn As DbColumn) As TdsType
        Dim intSize As Integer = If(objColumn.ColumnSize, 0)
        Select Case Type.GetTypeCode(objColumn.DataType)
            Case TypeCode.Boolean
                Return New TdsType With {.TypeId = &H68, .Size = 1}
            Case TypeCode.Byte
                Return New TdsType With {.TypeId = &H26, .Size = 1}
            Case TypeCode.SByte, TypeCode.Int16
                Return New TdsType With {.TypeId = &H26, .Size = 2}
            Case TypeCode.UInt16, TypeCode.Int32
                Return New TdsType With {.TypeId = &H26, .Size = 4}
            Case TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                Return New TdsType With {.TypeId = &H26, .Size = 8}
            Case TypeCode.Single
                Return New TdsType With {.TypeId = &H6D, .Size = 4}
            Case TypeCode.Double
                Return New TdsType With {.TypeId = &H6D, .Size = 8}
            Case TypeCode.Decimal
                ' Precision 38 holds any MariaDB decimal; the scale is kept within what a .NET Decimal can carry.
                Return New TdsType With {.TypeId = &H6A, .Size = 17, .Precision = 38, .Scale = CByte(Math.Min(If(objColumn.NumericScale, 0), 12))}
            Case TypeCode.DateTime
                If String.Equals(objColumn.DataTypeName, "DATE", StringComparison.OrdinalIgnoreCase) Then Return New TdsType With {.TypeId = &H28}
                Return New TdsType With {.TypeId = &H6F, .Size = 8}
        End Select
        If objColumn.DataType Is GetType(Byte()) AndAlso intSize = 16 AndAlso CType(objColumn, MySqlDbColumn).ProviderType = MySqlDbType.Binary Then
            Return New TdsType With {.TypeId = &H24, .Size = 16}
        End If
        If objColumn.DataType Is GetType(Byte()) Then
            Return New TdsType With {.TypeId = &HA5, .Size = If(intSize > 0 AndAlso intSize <= 8000, 8000, PlpSize)}
        End If
        Return New TdsType With {.TypeId = &HE7, .Size = If(intSize > 0 AndAlso intSize <= 4000, 8000, PlpSize)}
    End Function

    Public Function ReadValue(ByVal objReader As BinaryReader) As Object
        If IsVariable() Then
            Dim arrData As Byte()
            If Size = PlpSize Then
                Dim lngLength As ULong = objReader.ReadUInt64()
                If lngLength = ULong.MaxValue Then Return DBNull.Value
                Dim objData As New MemoryStream()
                Do
                    Dim intChunk As Integer = objReader.ReadInt32()
                    If intChunk = 0 Then Exit Do
                    objData.Write(objReader.ReadBytes(intChunk))
                Loop
                arrData = objData.ToArray()
            Else
                Dim intLength As Integer = objReader.ReadUInt16()
                If intLength = &HFFFF Then Return DBNull.Value
                arrData = objReader.ReadBytes(intLength)
            End If
            If IsText() Then Return TextEncoding().GetString(arrData)
            Return arrData
        End If

        Dim intLen As Integer = objReader.ReadByte()
        If intLen = 0 Then Return DBNull.Value
        Dim arrBytes As Byte() = objReader.ReadBytes(intLen)
        Select Case TypeId
            Case &H26
                Select Case intLen
                    Case 1
                        Return arrBytes(0)
                    Case 2
                        Return BitConverter.ToInt16(arrBytes, 0)
                    Case 4
                        Return BitConverter.ToInt32(arrBytes, 0)
                    Case Else
                        Return BitConverter.ToInt64(arrBytes, 0)
                End Select
            Case &H68
                Return arrBytes(0) <> 0
            Case &H6D
                Return If(intLen = 4, CDbl(BitConverter.ToSingle(arrBytes, 0)), BitConverter.ToDouble(arrBytes, 0))
            Case &H6F
                If intLen = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(arrBytes, 0)).AddMinutes(BitConverter.ToUInt16(arrBytes, 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(arrBytes, 0)).AddTicks(CLng(BitConverter.ToUInt32(arrBytes, 4)) * 100000L \ 3L)
            Case &H28
                Return DateTime.MinValue.AddDays(arrBytes(0) Or (CInt(arrBytes(1)) << 8) Or (CInt(arrBytes(2)) << 16))
            Case &H24
                Return New Guid(arrBytes)
            Case Else ' DECIMALN, NUMERICN: sign byte, then the magnitude in 32-bit words
                Dim arrWords(3) As Integer
                For intWord As Integer = 0 To (intLen - 1) \ 4 - 1
                    arrWords(intWord) = BitConverter.ToInt32(arrBytes, 1 + intWord * 4)
                Next
                Return New SqlDecimal(Precision, Scale, arrBytes(0) = 1, arrWords).Value
        End Select
    End Function

    Public Sub WriteValue(ByVal objWriter As BinaryWriter, ByVal objValue As Object)
        Dim blnNull As Boolean = objValue Is Nothing OrElse objValue Is DBNull.Value
        If IsVariable() Then
            If blnNull Then
                If Size = PlpSize Then objWriter.Write(ULong.MaxValue) Else objWriter.Write(UShort.MaxValue)
                Return
            End If
            Dim arrData As Byte() = If(IsText(), TextEncoding().GetBytes(Convert.ToString(objValue)), TryCast(objValue, Byte()))
            If Size = PlpSize Then
                objWriter.Write(CULng(arrData.Length))
                If arrData.Length > 0 Then
                    objWriter.Write(arrData.Length)
                    objWriter.Write(arrData)
                End If
                objWriter.Write(0)
            Else
                objWriter.Write(CUShort(arrData.Length))
                objWriter.Write(arrData)
            End If
            Return
        End If

        If blnNull Then
            objWriter.Write(CByte(0))
            Return
        End If
        Select Case TypeId
            Case &H26
                objWriter.Write(CByte(Size))
                Select Case Size
                    Case 1
                        objWriter.Write(Convert.ToByte(objValue))
                    Case 2
                        objWriter.Write(Convert.ToInt16(objValue))
                    Case 4
                        objWriter.Write(Convert.ToInt32(objValue))
                    Case Else
                        objWriter.Write(Convert.ToInt64(objValue))
                End Select
            Case &H68
                objWriter.Write(CByte(1))
                objWriter.Write(CByte(If(Convert.ToBoolean(objValue), 1, 0)))
            Case &H6D
                objWriter.Write(CByte(Size))
                If Size = 4 Then objWriter.Write(Convert.ToSingle(objValue)) Else objWriter.Write(Convert.ToDouble(objValue))
            Case &H6F
                Dim dtValue As DateTime = Convert.ToDateTime(objValue)
                objWriter.Write(CByte(8))
                objWriter.Write(CInt((dtValue.Date - New DateTime(1900, 1, 1)).TotalDays))
                objWriter.Write(CUInt(Math.Min((dtValue - dtValue.Date).Ticks * 3L \ 100000L, 25919999L)))
            Case &H28
                Dim intDays As Integer = CInt((Convert.ToDateTime(objValue).Date - DateTime.MinValue).TotalDays)
                objWriter.Write(CByte(3))
                objWriter.Write(CByte(intDays And &HFF))
                objWriter.Write(CByte((intDays >> 8) And &HFF))
                objWriter.Write(CByte((intDays >> 16) And &HFF))
            Case &H24
                objWriter.Write(CByte(16))
                objWriter.Write(If(TypeOf objValue Is Byte(), DirectCast(objValue, Byte()), If(TypeOf objValue Is Guid, CType(objValue, Guid), Guid.Parse(Convert.ToString(objValue))).ToByteArray()))
            Case Else
                Dim objDecimal As SqlDecimal = SqlDecimal.ConvertToPrecScale(New SqlDecimal(Convert.ToDecimal(objValue)), Precision, Scale)
                objWriter.Write(CByte(Size))
                objWriter.Write(CByte(If(objDecimal.IsPositive, 1, 0)))
                For intWord As Integer = 0 To (Size - 1) \ 4 - 1
                    objWriter.Write(objDecimal.Data(intWord))
                Next
        End Select
    End Sub

End Class
