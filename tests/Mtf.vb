''' <summary>
''' Test helper: writes the DBLKs and streams of a backup as shared/mtf.md lays them out.
''' </summary>
Friend Class Mtf
    Public ReadOnly Data As New MemoryStream()
    Private ReadOnly flb As Integer
    Private start As Integer

    ' A TAPE at offset 0, with the media and software names and the FLB.
    Public Sub New(ByVal flb As Integer, ByVal unicode As Boolean, ByVal media As String, ByVal software As String)
        Me.flb = flb
        Block("TAPE", unicode)
        Text(68, media)
        Text(80, software)
        Put(84, BitConverter.GetBytes(CUShort(flb)))
    End Sub

    ' Starts a DBLK at the next FLB boundary; its strings and then its streams follow its fixed part.
    Public Sub Block(ByVal type As String, ByVal unicode As Boolean)
        start = (CInt(Data.Length + flb - 1) \ flb) * flb
        Data.SetLength(start + 100)
        Put(0, Encoding.ASCII.GetBytes(type))
        Put(48, {If(unicode, 2, 1)})
    End Sub

    Public Sub Text(ByVal field As Integer, ByVal value As String)
        Dim bytes() As Byte = If(Data.GetBuffer()(start + 48) = 2, Encoding.Unicode, Encoding.GetEncoding(28591)).GetBytes(value)
        Put(field, BitConverter.GetBytes(CUShort(bytes.Length)))
        Put(field + 2, BitConverter.GetBytes(CUShort(Data.Length - start)))
        Put(CInt(Data.Length) - start, bytes)
    End Sub

    Public Sub Put(ByVal at As Integer, ByVal bytes() As Byte)
        Data.Position = start + at
        Data.Write(bytes, 0, bytes.Length)
    End Sub

    ' A stream at the next multiple of 4; the DBLK's first one sets its offset to first event.
    Public Sub Stream(ByVal id As String, ByVal bytes() As Byte)
        Dim at As Integer = (CInt(Data.Length + 3) \ 4) * 4 - start
        If BitConverter.ToUInt16(Data.GetBuffer(), start + 8) = 0 Then Put(8, BitConverter.GetBytes(CUShort(at)))
        Put(at, Encoding.ASCII.GetBytes(id))
        Put(at + 8, BitConverter.GetBytes(CLng(bytes.Length)))
        Put(at + 22, bytes)
    End Sub

    ' SPAD: padding of 0xFF bytes up to the next FLB boundary.
    Public Sub Pad()
        Dim at As Long = ((Data.Length + 3) \ 4) * 4 + 22
        Stream("SPAD", Enumerable.Repeat(CByte(255), CInt(((at + flb - 1) \ flb) * flb - at)).ToArray())
    End Sub

    Public Function Save(ByVal name As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SQLgzipInfo tests")
        Directory.CreateDirectory(folder)
        File.WriteAllBytes(Path.Combine(folder, name), Data.ToArray())
        Return Path.Combine(folder, name)
    End Function
End Class
