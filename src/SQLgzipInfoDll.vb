''' <summary>
''' The program's own reader of SQL Server backups, written in the Microsoft Tape Format as
''' shared/mtf.md lays it out: the header of a backup, and the log streams of a log backup.
''' </summary>
Module SQLgzipInfoDll
    ' How much of a backup's start is read for its header: TAPE, SSET and VOLB lie in the first blocks.
    Private Const HeaderBytes As Integer = 1048576

    ''' <summary>
    ''' Fills the ByRef string with the header text, and backupType is set to "L" for a log
    ''' backup.
    ''' </summary>
    Public Function ExtractBakInfo(ByVal FileName As String, ByRef szString As String, ByRef backupType As Char) As Long
        Try
            Using input As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                Return HeaderInfo(ReadStart(input), FileName, szString, backupType)
            End Using
        Catch ex As Exception
            Return CannotRead(FileName, ex, szString)
        End Try
    End Function

    ''' <summary>
    ''' The header of the backup inside a .gz file, or inside the first entry of a .zip file.
    ''' </summary>
    Public Function ExtractInfoOnly(ByVal FileName As String, ByRef szString As String) As Long
        Dim backupType As Char = " "c
        Try
            Using input As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                If FileName.ToLower().EndsWith(".zip") Then
                    Using archive As New ZipArchive(input), entry As Stream = archive.Entries(0).Open()
                        Return HeaderInfo(ReadStart(entry), FileName, szString, backupType)
                    End Using
                End If
                Using unzipped As New GZipStream(input, CompressionMode.Decompress)
                    Return HeaderInfo(ReadStart(unzipped), FileName, szString, backupType)
                End Using
            End Using
        Catch ex As Exception
            Return CannotRead(FileName, ex, szString)
        End Try
    End Function

    ''' <summary>
    ''' Writes the data of the streams that follow the first backup set's VOLB, up to its ESET,
    ''' without SPAD padding, to FileName & ".log"; szString tells how much was written, and where.
    ''' </summary>
    Public Function ExtractLogTransactions(ByVal FileName As String, ByRef szString As String) As Long
        Dim flb, sset As Integer
        Try
            Using input As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                Dim buf() As Byte = ReadStart(input)
                Dim result As Long = FindSet(buf, FileName, flb, sset, szString)
                If result <> 0 Then Return result
                Dim pos As Long = FindBlock(buf, "VOLB", sset + flb, flb)
                If pos < 0 Then
                    szString = FileName & " holds no volume: its backup set has no VOLB block."
                    Return 4
                End If
                Dim logName As String = FileName & ".log"
                Dim written As Long = 0
                Dim header(21) As Byte, chunk(65535) As Byte
                Dim atBlock As Boolean = True
                Using output As New FileStream(logName, FileMode.Create, FileAccess.Write)
                    Do
                        input.Position = pos
                        If atBlock Then
                            ' A DBLK starts here: its streams begin at its offset to first event.
                            If input.Read(header, 0, 22) < 22 OrElse Encoding.ASCII.GetString(header, 0, 4) = "ESET" Then Exit Do
                            pos += BitConverter.ToUInt16(header, 8)
                            input.Position = pos
                        End If
                        If input.Read(header, 0, 22) < 22 Then Exit Do
                        Dim length As Long = BitConverter.ToInt64(header, 8)
                        ' SPAD pads to the next FLB boundary, where the next DBLK starts.
                        atBlock = Encoding.ASCII.GetString(header, 0, 4) = "SPAD"
                        If atBlock Then
                            pos = RoundUp(pos + 22 + length, flb)
                        Else
                            Dim left As Long = length
                            Do While left > 0
                                Dim n As Integer = input.Read(chunk, 0, CInt(Math.Min(left, chunk.Length)))
                                If n = 0 Then Exit Do
                                output.Write(chunk, 0, n)
                                left -= n
                            Loop
                            written += length - left
                            pos = RoundUp(pos + 22 + length, 4)
                        End If
                    Loop
                End Using
                szString = "Log extracted: " & written & " bytes written to " & logName
                Return 0
            End Using
        Catch ex As Exception
            Return CannotRead(FileName, ex, szString)
        End Try
    End Function

    ' The one line for a file that can't be opened or read.
    Private Function CannotRead(ByVal FileName As String, ByVal ex As Exception, ByRef szString As String) As Long
        szString = "Cannot read " & FileName & ": " & ex.Message
        Return 1
    End Function

    Private Function HeaderInfo(ByVal buf() As Byte, ByVal FileName As String, ByRef szString As String, ByRef backupType As Char) As Long
        Dim flb, sset As Integer
        Dim result As Long = FindSet(buf, FileName, flb, sset, szString)
        If result <> 0 Then Return result
        Dim attributes As UInteger = BitConverter.ToUInt32(buf, sset + 52)
        Dim typeName As String = "Unknown"
        If (attributes And 4) <> 0 Then
            backupType = "D"c
            typeName = "Full"
        ElseIf (attributes And 8) <> 0 Then
            backupType = "I"c
            typeName = "Differential"
        ElseIf (attributes And 16) <> 0 Then
            backupType = "L"c
            typeName = "Log"
        End If
        Dim lines As New List(Of String) From {
            "Media name: " & MtfString(buf, 0, 68),
            "Software name: " & MtfString(buf, 0, 80),
            "Backup set name: " & MtfString(buf, sset, 64),
            "Description: " & MtfString(buf, sset, 68),
            "Backup type: " & typeName,
            "Backup date: " & MtfDate(buf, sset + 88),
            "User name: " & MtfString(buf, sset, 76)}
        Dim volb As Integer = FindBlock(buf, "VOLB", sset + flb, flb)
        If volb >= 0 Then
            lines.Add("Machine name: " & MtfString(buf, volb, 64))
            lines.Add("Volume name: " & MtfString(buf, volb, 60))
        End If
        szString = String.Join(vbCrLf, lines)
        Return 0
    End Function

    ' Checks the TAPE at offset 0 and finds the first SSET; otherwise szString says why there is none.
    Private Function FindSet(ByVal buf() As Byte, ByVal FileName As String, ByRef flb As Integer, ByRef sset As Integer, ByRef szString As String) As Long
        If buf.Length < 88 OrElse Encoding.ASCII.GetString(buf, 0, 4) <> "TAPE" Then
            szString = FileName & " is not a backup: it has no TAPE block at its start."
            Return 2
        End If
        flb = BitConverter.ToUInt16(buf, 84)
        sset = FindBlock(buf, "SSET", flb, flb)
        If sset >= 0 Then Return 0
        szString = FileName & " holds no backup set: it has no SSET block."
        Return 3
    End Function

    Private Function FindBlock(ByVal buf() As Byte, ByVal type As String, ByVal start As Integer, ByVal flb As Integer) As Integer
        For at As Integer = start To buf.Length - 52 Step flb
            If Encoding.ASCII.GetString(buf, at, 4) = type Then Return at
        Next
        Return -1
    End Function

    ' An MTF_TAPE_ADDRESS at a field of the DBLK: size, then offset from the DBLK's start.
    Private Function MtfString(ByVal buf() As Byte, ByVal dblk As Integer, ByVal field As Integer) As String
        Dim size As Integer = BitConverter.ToUInt16(buf, dblk + field)
        Dim offset As Integer = dblk + BitConverter.ToUInt16(buf, dblk + field + 2)
        If buf(dblk + 48) = 2 Then Return Encoding.Unicode.GetString(buf, offset, size)
        Return Encoding.GetEncoding(28591).GetString(buf, offset, size)
    End Function

    ' An MTF_DATE_TIME: 40 bits, big-endian, of year 14, month 4, day 5, hour 5, minute 6, second 6.
    Private Function MtfDate(ByVal buf() As Byte, ByVal at As Integer) As String
        Dim v As Long = 0
        For i As Integer = 0 To 4
            v = (v << 8) Or buf(at + i)
        Next
        If v = 0 Then Return ""
        Return New DateTime(CInt(v >> 26), CInt((v >> 22) And 15), CInt((v >> 17) And 31), CInt((v >> 12) And 31), CInt((v >> 6) And 63), CInt(v And 63)).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function ReadStart(ByVal input As Stream) As Byte()
        Dim buf(HeaderBytes - 1) As Byte
        Dim count, n As Integer
        Do
            n = input.Read(buf, count, buf.Length - count)
            count += n
        Loop While n > 0 AndAlso count < buf.Length
        ReDim Preserve buf(count - 1)
        Return buf
    End Function

    Private Function RoundUp(ByVal value As Long, ByVal multiple As Integer) As Long
        Return ((value + multiple - 1) \ multiple) * multiple
    End Function
End Module
