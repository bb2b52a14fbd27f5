''' <summary>
''' Shows information about a backup file named on the command line or picked in a file dialog.
''' Names ending .bak or .trn go to ExtractBakInfo, which also sets a backup-type character; when it
''' is "L" the ViewLog button is shown, and clicking it passes the same path to
''' ExtractLogTransactions. Names ending .gz or .zip go to ExtractInfoOnly, and any other name gets
''' usage help. The FileName box holds the path all handlers read.
''' </summary>
Public Class SQLgzipInfo_main
    Inherits System.Windows.Forms.Form

    Private Sub SQLgzipInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Returns the Command-line arguments
        Dim szText As String
        Dim backupType As Char = " "
        ' szText starts non-empty, is passed to the extract routines and then appended as they
        ' leave it.
        szText = "MyText"
        FileName.Text = Command()
        ' Quotes are stripped so a quoted path with spaces still matches; names of three
        ' characters or fewer, including empty, get help.
        FileName.Text = FileName.Text.Replace("""", "")
        If FileName.Text.Length > 3 Then
            ' ToLower makes the extension test case-insensitive, so "X.BAK" matches.
            If FileName.Text.ToLower().EndsWith(".bak") Or FileName.Text.ToLower().EndsWith(".trn") Then
                ExtractBakInfo(FileName.Text, szText, backupType)
                If backupType = "L" Then
                    ViewLog.Visible = True
                End If
                InfoTextBox.AppendText(szText)
            ElseIf FileName.Text.ToLower().EndsWith(".gz") Or FileName.Text.ToLower().EndsWith(".zip") Then
                ExtractInfoOnly(FileName.Text, szText)
                InfoTextBox.AppendText(szText)
            Else
                AppendHelp()
            End If
        Else
            AppendHelp()
        End If
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        End
    End Sub

    Private Sub FileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileName.Click
        Dim szText As String
        Dim backupType As Char
        szText = "MyText"
        backupType = " "
        ' Hidden on each new pick so it reappears only when the new file's type is "L".
        ViewLog.Visible = False
        OpenFD.Title = "Open a Backup File"
        OpenFD.FileName = ""
        If OpenFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FileName.Text = OpenFD.FileName
            If FileName.Text.ToLower().EndsWith(".bak") Or FileName.Text.ToLower().EndsWith(".trn") Then
                ExtractBakInfo(FileName.Text, szText, backupType)
                If backupType = "L" Then
                    ViewLog.Visible = True
                End If
            ElseIf FileName.Text.ToLower().EndsWith(".gz") Or FileName.Text.ToLower().EndsWith(".zip") Then
                ExtractInfoOnly(FileName.Text, szText)
            Else
                InfoTextBox.Clear()
                InfoTextBox.AppendText("Wrong file name!" & vbCrLf)
                AppendHelp()
                Exit Sub
            End If
            ' Clearing only after a valid pick keeps the old text when the dialog is cancelled.
            InfoTextBox.Clear()
            InfoTextBox.AppendText(szText)
            InfoTextBox.Update()
        End If
    End Sub

    Private Sub AppendHelp()
        InfoTextBox.AppendText("Usage: SQLgzipInfo <file name>" & vbCrLf & "File has to have extension .bak, .zip, .gz" & vbCrLf & "or Click on 'Backup File' box to Open backup file")
    End Sub

    Private Sub ViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLog.Click
        Dim szText As String
        szText = "MyText                                                                    "
        If FileName.Text.ToLower().EndsWith(".bak") Or FileName.Text.ToLower().EndsWith(".trn") Then
            ExtractLogTransactions(FileName.Text, szText)
        Else
            InfoTextBox.Clear()
            InfoTextBox.AppendText("Wrong file name!" & vbCrLf)
            AppendHelp()
            Exit Sub
        End If
        ' Log text goes to a message box, not InfoTextBox.
        MsgBox(szText)

    End Sub

End Class
