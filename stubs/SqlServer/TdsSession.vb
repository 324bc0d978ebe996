' Part of the SQL Server stand-in: one client connection. Answers PRELOGIN (no encryption) and LOGIN7, then runs
' each RPC (stored procedure) and SQL batch on the connection's own MariaDB session and sends back its result sets,
' row counts, output values and errors as TDS tokens.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports MySqlConnector

Public Class TdsSession
    Private Const DoneMore As Integer = &H1
    Private Const DoneError As Integer = &H2
    Private Const DoneCount As Integer = &H10

    Private Class RpcParameter
        Public Name As String
        Public IsOutput As Boolean
        Public Type As TdsType
        Public Value As Object
    End Class

    Private ReadOnly objClient As TcpClient
    Private ReadOnly objStream As NetworkStream
    Private ReadOnly strMariaDb As String
    Private objDb As MySqlConnection
    Private intPacketSize As Integer = 4096
    Private ReadOnly objReply As New MemoryStream()
    Private ReadOnly objWriter As BinaryWriter

    Public Sub New(ByVal objTcpClient As TcpClient, ByVal strConnection As String)
        objClient = objTcpClient
        objStream = objTcpClient.GetStream()
        strMariaDb = strConnection
        objWriter = New BinaryWriter(objReply, Encoding.Unicode)
    End Sub

    Public Sub Run()
        Try
            Do
                Dim bytType As Byte
                Dim arrMessage As Byte() = ReadMessage(bytType)
                If arrMessage Is Nothing Then Exit Do
                Select Case bytType
                    Case &H12
                        PreLogin()
                    Case &H10
                        Login(arrMessage)
                    Case &H1
                        Batch(arrMessage)
                    Case &H3
                        Rpc(arrMessage)
                    Case &H6 ' attention: acknowledged, nothing is running
                        Done(&HFD, &H20, 0, 0)
                    Case Else
                        ErrorToken(0, "TDS request type 0x" & bytType.ToString("X2") & " is not handled", "")
                        Done(&HFD, DoneError, 0, 0)
                End Select
                SendReply()
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine("connection dropped: " & ex.ToString())
        Finally
            If objDb IsNot Nothing Then objDb.Dispose()
            objClient.Close()
        End Try
    End Sub

#Region "Packets"
    Private Function ReadExactly(ByVal intCount As Integer) As Byte()
        Dim arrBuffer(intCount - 1) As Byte
        Dim intRead As Integer = 0
        While intRead < intCount
            Dim intGot As Integer = objStream.Read(arrBuffer, intRead, intCount - intRead)
            If intGot = 0 Then Return Nothing
            intRead += intGot
        End While
        Return arrBuffer
    End Function

    ''' <summary>
    ''' One message: the payloads of its packets up to the one marked end-of-message; Nothing when the client has gone.
    ''' </summary>
    Private Function ReadMessage(ByRef bytType As Byte) As Byte()
        Dim objMessage As New MemoryStream()
        Do
            Dim arrHeader As Byte() = ReadExactly(8)
            If arrHeader Is Nothing Then Return Nothing
            bytType = arrHeader(0)
            Dim intLength As Integer = (CInt(arrHeader(2)) << 8) Or arrHeader(3)
            If intLength > 8 Then
                Dim arrPayload As Byte() = ReadExactly(intLength - 8)
                If arrPayload Is Nothing Then Return Nothing
                objMessage.Write(arrPayload)
            End If
            If (arrHeader(1) And &H1) <> 0 Then Return objMessage.ToArray()
        Loop
    End Function

    ''' <summary>
    ''' Sends the reply built so far as tabular-result packets (type 0x04) of the agreed packet size.
    ''' </summary>
    Private Sub SendReply()
        Dim arrReply As Byte() = objReply.ToArray()
        objReply.SetLength(0)
        Dim intOffset As Integer = 0
        Dim bytPacket As Byte = 1
        Do
            Dim intCount As Integer = Math.Min(intPacketSize - 8, arrReply.Length - intOffset)
            Dim blnLast As Boolean = intOffset + intCount >= arrReply.Length
            Dim intLength As Integer = intCount + 8
            Dim arrHeader As Byte() = {&H4, CByte(If(blnLast, 1, 0)), CByte(intLength >> 8), CByte(intLength And &HFF), 0, &H33, bytPacket, 0}
            objStream.Write(arrHeader, 0, 8)
            objStream.Write(arrReply, intOffset, intCount)
            intOffset += intCount
            bytPacket = CByte((bytPacket + 1) And &HFF)
            If blnLast Then Exit Do
        Loop
    End Sub
#End Region

#Region "Tokens"
    Private Sub BVarChar(ByVal strValue As String)
        objWriter.Write(CByte(strValue.Length))
        objWriter.Write(Encoding.Unicode.GetBytes(strValue))
    End Sub

    Private Sub UsVarChar(ByVal strValue As String)
        objWriter.Write(CUShort(strValue.Length))
        objWriter.Write(Encoding.Unicode.GetBytes(strValue))
    End Sub

    ''' <summary>
    ''' Writes a token whose body starts with its own two-byte length.
    ''' </summary>
    Private Sub LengthToken(ByVal bytToken As Byte, ByVal objBody As Action)
        objWriter.Write(bytToken)
        Dim lngAt As Long = objReply.Position
        objWriter.Write(CUShort(0))
        objBody()
        Dim lngEnd As Long = objReply.Position
        objReply.Position = lngAt
        objWriter.Write(CUShort(lngEnd - lngAt - 2))
        objReply.Position = lngEnd
    End Sub

    Private Sub Done(ByVal bytToken As Byte, ByVal intStatus As Integer, ByVal intCommand As Integer, ByVal lngRows As Long)
        objWriter.Write(bytToken)
        objWriter.Write(CUShort(intStatus))
        objWriter.Write(CUShort(intCommand))
        objWriter.Write(lngRows)
    End Sub

    Private Sub EnvChange(ByVal bytType As Byte, ByVal strNew As String, ByVal strOld As String)
        LengthToken(&HE3, Sub()
                              objWriter.Write(bytType)
                              BVarChar(strNew)
                              BVarChar(strOld)
                          End Sub)
    End Sub

    Private Sub ErrorToken(ByVal intNumber As Integer, ByVal strMessage As String, ByVal strProcedure As String, Optional ByVal bytClass As Byte = 16)
        LengthToken(&HAA, Sub()
                              objWriter.Write(intNumber)
                              objWriter.Write(CByte(1))
                              objWriter.Write(bytClass)
                              UsVarChar(strMessage)
                              BVarChar("127.0.0.1")
                              BVarChar(strProcedure)
                              objWriter.Write(1)
                          End Sub)
    End Sub

    ''' <summary>
    ''' A MariaDB error as a SQL Server error: SIGNAL SQLSTATE '45000' becomes the business error 50000 with its
    ''' message text; any other error keeps its MariaDB number (all below 50000).
    ''' </summary>
    Private Sub MariaDbError(ByVal ex As Exception, ByVal strProcedure As String)
        Dim objMySqlEx As MySqlException = TryCast(ex, MySqlException)
        Dim intNumber As Integer = 0
        If objMySqlEx IsNot Nothing Then intNumber = If(objMySqlEx.SqlState = "45000", 50000, CInt(objMySqlEx.ErrorCode))
        ErrorToken(intNumber, ex.Message, strProcedure)
    End Sub

    ''' <summary>
    ''' Each result set of the reader as COLMETADATA, ROW tokens and a DONE (or DONEINPROC) with its row count.
    ''' </summary>
    Private Sub ResultSets(ByVal objReader As MySqlDataReader, ByVal bytDone As Byte)
        Do
            If objReader.FieldCount > 0 Then
                Dim lstColumns = objReader.GetColumnSchema()
                Dim arrTypes(lstColumns.Count - 1) As TdsType
                ' Each column goes out with flags 1 (nullable) and user type 0, whatever MariaDB
                ' reports for it, whereas SQL Server sends each column's real nullability and
                ' other flags.
                objWriter.Write(CByte(&H81))
                objWriter.Write(CUShort(lstColumns.Count))
                For intColumn As Integer = 0 To lstColumns.Count - 1
                    arrTypes(intColumn) = TdsType.ForColumn(lstColumns(intColumn))
                    objWriter.Write(0UI)
                    objWriter.Write(CUShort(1))
                    arrTypes(intColumn).WriteInfo(objWriter)
                    BVarChar(lstColumns(intColumn).ColumnName)
                Next
                Dim lngRows As Long = 0
                While objReader.Read()
                    Dim lngRowAt As Long = objReply.Position
                    Try
                        objWriter.Write(CByte(&HD1))
                        For intColumn As Integer = 0 To arrTypes.Length - 1
                            arrTypes(intColumn).WriteValue(objWriter, objReader.GetValue(intColumn))
                        Next
                    Catch
                        objReply.SetLength(lngRowAt) ' no half row before the ERROR token
                        Throw
                    End Try
                    lngRows += 1
                End While
                Done(bytDone, DoneMore Or DoneCount, &HC1, lngRows)
            End If
        Loop While objReader.NextResult()
    End Sub
#End Region

#Region "Requests"
    ''' <summary>
    ''' The PRELOGIN reply never offers encryption, so the client's login and every later packet
    ''' travel as plain TDS, whereas SQL Server can encrypt the login or the whole connection with
    ''' TLS.
    ''' </summary>
    Private Sub PreLogin()
        ' Options VERSION, ENCRYPTION (0x02: not supported), INSTOPT, MARS, then their data from offset 21.
        Dim arrOptions As Byte() = {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                                    11, 0, 0, 0, 0, 0, 2, 0, 0}
        objWriter.Write(arrOptions)
    End Sub

    ''' <summary>
    ''' The user name and password in LOGIN7 are never read, so any login succeeds once MariaDB
    ''' opens the requested database, whereas SQL Server checks them and refuses a bad login with
    ''' error 18456.
    ''' </summary>
    Private Sub Login(ByVal arrMessage As Byte())
        Dim intRequested As Integer = BitConverter.ToInt32(arrMessage, 8)
        If intRequested >= 512 AndAlso intRequested <= 32767 Then intPacketSize = intRequested
        Dim strDatabase As String = Encoding.Unicode.GetString(arrMessage, BitConverter.ToUInt16(arrMessage, 68), BitConverter.ToUInt16(arrMessage, 70) * 2)
        Try
            Dim objBuilder As New MySqlConnectionStringBuilder(strMariaDb)
            objBuilder.Database = strDatabase
            objDb = New MySqlConnection(objBuilder.ConnectionString)
            objDb.Open()
        Catch ex As Exception
            ErrorToken(4060, "Cannot open database """ & strDatabase & """ requested by the login. " & ex.Message, "", 11)
            Done(&HFD, DoneError, 0, 0)
            Return
        End Try
        EnvChange(1, strDatabase, "master")
        ' LOGINACK always carries the fixed TDS version, program name and version bytes written
        ' here, whereas SQL Server reports its own program name and build.
        LengthToken(&HAD, Sub()
                              objWriter.Write(CByte(1))
                              objWriter.Write(New Byte() {&H74, 0, 0, 4})
                              BVarChar("SQL Server stand-in")
                              objWriter.Write(New Byte() {11, 0, 0, 0})
                          End Sub)
        LengthToken(&HE3, Sub()
                              objWriter.Write(CByte(7))
                              objWriter.Write(CByte(5))
                              objWriter.Write(New TdsType().Collation)
                              objWriter.Write(CByte(0))
                          End Sub)
        EnvChange(4, intPacketSize.ToString(), "4096")
        Done(&HFD, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' A reader over the request after its ALL_HEADERS block.
    ''' </summary>
    Private Shared Function RequestReader(ByVal arrMessage As Byte()) As BinaryReader
        Dim objRequest As New BinaryReader(New MemoryStream(arrMessage), Encoding.Unicode)
        objRequest.BaseStream.Position = objRequest.ReadInt32()
        Return objRequest
    End Function

    ''' <summary>
    ''' The batch text reaches MariaDB unchanged, so only SQL that MariaDB accepts will run, whereas
    ''' SQL Server parses the batch as T-SQL.
    ''' </summary>
    Private Sub Batch(ByVal arrMessage As Byte())
        Dim objRequest As BinaryReader = RequestReader(arrMessage)
        Dim strSql As String = Encoding.Unicode.GetString(objRequest.ReadBytes(CInt(objRequest.BaseStream.Length - objRequest.BaseStream.Position)))
        Try
            Using objCommand As New MySqlCommand(strSql, objDb)
                Using objReader As MySqlDataReader = objCommand.ExecuteReader()
                    ResultSets(objReader, &HFD)
                    objReader.Close()
                    Done(&HFD, DoneCount, 0, Math.Max(objReader.RecordsAffected, 0))
                End Using
            End Using
        Catch ex As Exception
            MariaDbError(ex, "")
            Done(&HFD, DoneError, 0, 0)
        End Try
    End Sub

    Private Sub Rpc(ByVal arrMessage As Byte())
        Dim objRequest As BinaryReader = RequestReader(arrMessage)
        Dim intNameLength As Integer = objRequest.ReadUInt16()
        Dim strProcedure As String = "sp_executesql"
        If intNameLength <> &HFFFF Then
            strProcedure = Encoding.Unicode.GetString(objRequest.ReadBytes(intNameLength * 2))
            strProcedure = strProcedure.Substring(strProcedure.LastIndexOf("."c) + 1).Trim("["c, "]"c)
        ElseIf objRequest.ReadUInt16() <> 10 Then
            ErrorToken(2812, "Only named stored procedures and sp_executesql are handled", "")
            Done(&HFE, DoneError, 0, 0)
            Return
        End If
        objRequest.ReadUInt16() ' option flags
        Dim lstParameters As New List(Of RpcParameter)
        Try
            While objRequest.BaseStream.Position < objRequest.BaseStream.Length
                Dim bytNameLength As Byte = objRequest.ReadByte()
                If bytNameLength = &H80 OrElse bytNameLength = &HFF Then Exit While ' a second RPC in the batch is not handled
                Dim objParameter As New RpcParameter With {.Name = Encoding.Unicode.GetString(objRequest.ReadBytes(bytNameLength * 2))}
                objParameter.IsOutput = (objRequest.ReadByte() And &H1) <> 0
                objParameter.Type = TdsType.Read(objRequest)
                objParameter.Value = objParameter.Type.ReadValue(objRequest)
                lstParameters.Add(objParameter)
            End While
            If intNameLength = &HFFFF Then
                ExecuteSql(lstParameters)
            Else
                CallProcedure(strProcedure, lstParameters)
            End If
        Catch ex As Exception
            MariaDbError(ex, strProcedure)
            Done(&HFE, DoneError, 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' sp_executesql (a text command with parameters): the statement runs as it is, each @Name bound by name.
    ''' </summary>
    Private Sub ExecuteSql(ByVal lstParameters As List(Of RpcParameter))
        ' The second sp_executesql parameter, the @params declaration, is skipped and never
        ' checked against the values bound, whereas SQL Server rejects a value that is not
        ' declared there. The return status sent below is always 0.
        Using objCommand As New MySqlCommand(CStr(lstParameters(0).Value), objDb)
            For intIndex As Integer = 2 To lstParameters.Count - 1
                objCommand.Parameters.AddWithValue(lstParameters(intIndex).Name, lstParameters(intIndex).Value)
            Next
            Using objReader As MySqlDataReader = objCommand.ExecuteReader()
                ResultSets(objReader, &HFF)
            End Using
        End Using
        objWriter.Write(CByte(&H79))
        objWriter.Write(0)
        Done(&HFE, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' CALLs the MariaDB procedure with each @Name bound to its parameter p_Name (a parameter left out gets NULL);
    ''' OUT and INOUT parameters go through session variables that are read back for the RETURNVALUE tokens.
    ''' </summary>
    Private Sub CallProcedure(ByVal strProcedure As String, ByVal lstParameters As List(Of RpcParameter))
        If objDb.State <> Data.ConnectionState.Open Then
            objDb.Close()
            objDb.Open()
        End If
        Dim lstNames As New List(Of String)
        Dim lstModes As New List(Of String)
        Using objCommand As New MySqlCommand("SELECT PARAMETER_NAME, PARAMETER_MODE FROM information_schema.PARAMETERS WHERE SPECIFIC_SCHEMA = DATABASE() " &
                                             "AND SPECIFIC_NAME = @name AND ROUTINE_TYPE = 'PROCEDURE' AND ORDINAL_POSITION > 0 ORDER BY ORDINAL_POSITION", objDb)
            objCommand.Parameters.AddWithValue("@name", strProcedure)
            Using objReader As MySqlDataReader = objCommand.ExecuteReader()
                While objReader.Read()
                    lstNames.Add(objReader.GetString(0))
                    lstModes.Add(objReader.GetString(1))
                End While
            End Using
        End Using

        Dim arrBound(lstNames.Count - 1) As RpcParameter
        For Each objParameter As RpcParameter In lstParameters
            Dim intIndex As Integer = lstNames.FindIndex(Function(strName) String.Equals(strName, "p_" & objParameter.Name.TrimStart("@"c), StringComparison.OrdinalIgnoreCase))
            If intIndex < 0 Then
                ErrorToken(8145, objParameter.Name & " is not a parameter for procedure " & strProcedure & ".", strProcedure)
                Done(&HFE, DoneError, 0, 0)
                Return
            End If
            arrBound(intIndex) = objParameter
        Next

        Dim objCall As New MySqlCommand() With {.Connection = objDb}
        Dim sbSql As New StringBuilder()
        Dim lstArguments As New List(Of String)
        Dim lstOutputs As New List(Of String)
        For intPosition As Integer = 0 To lstNames.Count - 1
            ' A procedure parameter that the client leaves out is bound as NULL even when the
            ' procedure gives it no default, whereas SQL Server fails such a call with error 201.
            objCall.Parameters.AddWithValue("@a" & intPosition, If(arrBound(intPosition) Is Nothing, DBNull.Value, arrBound(intPosition).Value))
            If lstModes(intPosition) = "IN" Then
                lstArguments.Add("@a" & intPosition)
            Else
                sbSql.Append("SET @_o" & intPosition & " = @a" & intPosition & "; ")
                lstArguments.Add("@_o" & intPosition)
                lstOutputs.Add("@_o" & intPosition)
            End If
        Next
        sbSql.Append("CALL `" & strProcedure.Replace("`", "``") & "`(" & String.Join(", ", lstArguments) & ")")
        objCall.CommandText = sbSql.ToString()
        Using objReader As MySqlDataReader = objCall.ExecuteReader()
            ResultSets(objReader, &HFF)
        End Using

        Dim dicOutputs As New Dictionary(Of Integer, Object)
        If lstOutputs.Count > 0 Then
            Using objSelect As New MySqlCommand("SELECT " & String.Join(", ", lstOutputs), objDb)
                Using objReader As MySqlDataReader = objSelect.ExecuteReader()
                    objReader.Read()
                    For intOutput As Integer = 0 To lstOutputs.Count - 1
                        dicOutputs(CInt(lstOutputs(intOutput).Substring(3))) = objReader.GetValue(intOutput)
                    Next
                End Using
            End Using
        End If

        Dim intReturn As Integer = lstNames.FindIndex(Function(strName) String.Equals(strName, "p_ReturnValue", StringComparison.OrdinalIgnoreCase))
        objWriter.Write(CByte(&H79))
        objWriter.Write(If(dicOutputs.ContainsKey(intReturn) AndAlso dicOutputs(intReturn) IsNot DBNull.Value, Convert.ToInt32(dicOutputs(intReturn)), 0))
        For intOrdinal As Integer = 0 To lstParameters.Count - 1
            Dim objParameter As RpcParameter = lstParameters(intOrdinal)
            If Not objParameter.IsOutput Then Continue For
            Dim intIndex As Integer = Array.IndexOf(arrBound, objParameter)
            objWriter.Write(CByte(&HAC))
            objWriter.Write(CUShort(intOrdinal))
            BVarChar(objParameter.Name)
            objWriter.Write(CByte(1))
            objWriter.Write(0UI)
            objWriter.Write(CUShort(0))
            objParameter.Type.WriteInfo(objWriter)
            objParameter.Type.WriteValue(objWriter, If(dicOutputs.ContainsKey(intIndex), dicOutputs(intIndex), objParameter.Value))
        Next
        Done(&HFE, 0, 0, 0)
    End Sub
#End Region

End Class
