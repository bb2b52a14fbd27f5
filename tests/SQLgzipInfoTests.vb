''' <summary>
''' Builds small MTF backups with Mtf, saves them under the temp folder and runs the module's public
''' functions on them, checking header text, backup type, return codes and the extracted log.
''' FullBackup and LogBackup are shared builders, so a test can add streams or compress the bytes
''' before saving; FullText is the header expected from FullBackup.
''' </summary>
Public Class SQLgzipInfoTests

    ' A full backup with Unicode strings, its SSET right after the TAPE.
    Private Shared Function FullBackup() As Mtf
        ' The "é" in the media name comes back intact only through the Unicode branch of
        ' MtfString.
        Dim backup As New Mtf(1024, True, "Média 1", "Microsoft SQL Server")
        backup.Block("SSET", True)
        ' Attribute bit 4 makes HeaderInfo report Full and set backupType to "D".
        backup.Put(52, BitConverter.GetBytes(4UI))
        backup.Text(64, "Sales-Full")
        backup.Text(68, "Nightly backup")
        backup.Text(76, "DOMAIN\sa")
        ' MtfDate reads these five bytes big-endian and splits them 14-4-5-5-6-6 into 2010, 5, 3,
        ' 8, 15 and 0, the date in FullText.
        backup.Put(88, {&H1F, &H69, &H46, &H83, &HC0})
        backup.Block("VOLB", True)
        backup.Text(60, "Sales")
        backup.Text(64, "SRV01")
        Return backup
    End Function

    Private Shared ReadOnly FullText As String = String.Join(vbCrLf, {"Media name: Média 1", "Software name: Microsoft SQL Server",
        "Backup set name: Sales-Full", "Description: Nightly backup", "Backup type: Full",
        "Backup date: 2010-05-03 08:15:00", "User name: DOMAIN\sa", "Machine name: SRV01", "Volume name: Sales"})

    ' A log backup with ANSI strings, whose SSET is not in the first block after the TAPE.
    Private Shared Function LogBackup() As Mtf
        Dim backup As New Mtf(512, False, "LogMedia", "Microsoft SQL Server")
        ' The SFMB takes the block after the TAPE, so FindBlock must step one more FLB of 512 to
        ' reach the SSET.
        backup.Block("SFMB", False)
        backup.Block("SSET", False)
        ' Bit 16 with neither 4 nor 8 set is the log case, giving "L".
        backup.Put(52, BitConverter.GetBytes(16UI))
        backup.Text(64, "Sales-Log")
        backup.Block("VOLB", False)
        backup.Text(64, "SRV02")
        Return backup
    End Function

    <Fact>
    Public Sub StartedWithNoBackupFileShowsUsageHelp()
        Using form As New SQLgzipInfo_main()
            form.Show()
            Assert.StartsWith("Usage: SQLgzipInfo <file name>", form.InfoTextBox.Text)
            Assert.False(form.ViewLog.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub FullBackupHeaderWithUnicodeStrings()
        Dim text As String = "MyText", backupType As Char = " "c
        Assert.Equal(0, ExtractBakInfo(FullBackup().Save("full.bak"), text, backupType))
        Assert.Equal(FullText, text)
        Assert.Equal("D"c, backupType)
    End Sub

    <Fact>
    Public Sub LogBackupHeaderWithAnsiStringsAndLaterSset()
        Dim text As String = "MyText", backupType As Char = " "c
        Assert.Equal(0, ExtractBakInfo(LogBackup().Save("log.trn"), text, backupType))
        ' Fields never given by Text keep size 0 and read back as empty strings, and MtfDate turns
        ' the all-zero date into an empty one.
        Assert.Equal(String.Join(vbCrLf, {"Media name: LogMedia", "Software name: Microsoft SQL Server",
            "Backup set name: Sales-Log", "Description: ", "Backup type: Log", "Backup date: ", "User name: ",
            "Machine name: SRV02", "Volume name: "}), text)
        Assert.Equal("L"c, backupType)
    End Sub

    <Fact>
    Public Sub CompressedHeaderIsTheBackupInside()
        Dim backup As Mtf = FullBackup(), bytes() As Byte = backup.Data.ToArray()
        ' Save only supplies the two paths here; the FileStreams below replace their content with
        ' the gzip and zip forms.
        Dim gz As String = backup.Save("x.bak.gz"), zip As String = backup.Save("x.zip")
        Using output As New FileStream(gz, FileMode.Create), zipped As New GZipStream(output, CompressionMode.Compress)
            zipped.Write(bytes, 0, bytes.Length)
        End Using
        Using output As New FileStream(zip, FileMode.Create), archive As New ZipArchive(output, ZipArchiveMode.Create),
                entry As Stream = archive.CreateEntry("x.bak").Open()
            entry.Write(bytes, 0, bytes.Length)
        End Using
        For Each name As String In {gz, zip}
            Dim text As String = "MyText"
            Assert.Equal(0, ExtractInfoOnly(name, text))
            Assert.Equal(FullText, text)
        Next
    End Sub

    <Fact>
    Public Sub FileThatIsNoBackupGivesTheReason()
        Dim text As String = "MyText", backupType As Char = " "c
        Dim notBackup As String = FullBackup().Save("text.bak")
        ' Overwriting with text removes the TAPE (code 2), noSet has a TAPE but no SSET (code 3),
        ' and the missing file fails to open (code 1).
        File.WriteAllText(notBackup, "no backup here")
        Dim noSet As String = New Mtf(512, False, "Media", "Software").Save("noset.bak")
        Dim missing As String = notBackup & ".missing"
        For Each name As String In {notBackup, noSet, missing}
            Assert.NotEqual(0, ExtractBakInfo(name, text, backupType))
            Assert.Contains(name, text)
            Assert.DoesNotContain(vbCrLf, text)
            Assert.NotEqual(0, ExtractLogTransactions(name, text))
            Assert.Contains(name, text)
        Next
        ' backupType is set only after FindSet succeeds, so none of the failures may change it.
        Assert.Equal(" "c, backupType)
    End Sub

    <Fact>
    Public Sub ExtractLogWritesTheStreamsDataWithoutPadding()
        Dim backup As Mtf = LogBackup()
        backup.Stream("MQDA", Encoding.ASCII.GetBytes("first"))
        backup.Stream("MQDA", Encoding.ASCII.GetBytes("second stream"))
        backup.Pad()
        ' Pad ends at the FLB boundary where this ESET starts, so the extractor stops here and the
        ' stream after it must not reach the .log file.
        backup.Block("ESET", False)
        backup.Stream("MQDA", Encoding.ASCII.GetBytes("after the set"))
        Dim name As String = backup.Save("extract.trn")
        Dim text As String = "MyText"
        Assert.Equal(0, ExtractLogTransactions(name, text))
        Assert.Equal("firstsecond stream", File.ReadAllText(name & ".log"))
        Assert.Contains(name & ".log", text)
    End Sub
End Class
