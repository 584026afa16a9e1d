''' <summary>Start, F3, F1, the unattended run and the key panel.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsHeaderAndKeysAndClearsOldOkFiles()
        Prepare()
        Dim okDir = Path.Combine(Work, "ok")
        ' OK files named with dates 40 days and 1 day back. Start-up must remove the first and
        ' keep the second.
        Dim oldFile = Path.Combine(okDir, "OK_売上File_" & Format(Now.AddDays(-40), "yyyyMMdd") & ".csv")
        Dim recentFile = Path.Combine(okDir, "OK_売上File_" & Format(Now.AddDays(-1), "yyyyMMdd") & ".csv")
        File.WriteAllText(oldFile, "x")
        File.WriteAllText(recentFile, "x")

        Run(Sub(frm)
                Assert.Equal({"売掛売上ＣＳＶ取込処理", "H0596OH", "1", "1", "00001", "試験 一郎"},
                             {frm.CntHP.mcntHP_NAME(0), frm.CntHP.mcntHP_NAME(1), frm.CntHP.mcntHP_NAME(4), frm.CntHP.mcntHP_NAME(6),
                              Format(CLng(frm.CntHP.mcntHP_NAME(8)), "00000"), frm.CntHP.mcntHP_NAME(9)})
                Assert.StartsWith("Ver ", frm.CntHP.mcntHP_NAME(2))
                ' The button text spans several lines; the last non-empty line is the key's label.
                Assert.Equal("終了", Named(Of Button)(frm.CntFP, "btnF1").Text.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Last().Trim())
                Assert.Equal("テスト本店", frm.lblTenpoNM.Text)
                ' The folder comes from the definition, and the file name is joined with a
                ' backslash.
                Assert.Equal(Work & "/in\URIAGE.CSV", frm.txtRead_File.Text)
            End Sub)

        Assert.False(File.Exists(oldFile))
        Assert.True(File.Exists(recentFile))
    End Sub

    <Fact>
    Public Sub F3PutsTheScreenBackToItsStartState()
        Prepare()
        Run(Sub(frm)
                ' Backspace clears the default value, the digit is typed, and Return moves on to
                ' the next field.
                Keys("BackSpace", "3", "Return", "BackSpace", "5", "Return")
                Assert.Equal({"3", "5"}, {frm.txtTENPO.Text, frm.txtREGNO.Text})
                Keys("F3")
                ' F3 brings back store 1 with its name, register 901, today's date and the detail
                ' start of 2 written by Prepare, and the focus returns to the store field.
                Assert.Equal({"1", "テスト本店", "901", Format(Now, "yyyy/MM/dd"), "2"},
                             {frm.txtTENPO.Text, frm.lblTenpoNM.Text, frm.txtREGNO.Text, frm.txtSDATE.Text, frm.txtMeisai.Text})
                Assert.Same(frm.txtTENPO, frm.ActiveControl)
            End Sub)
    End Sub

    <Fact>
    Public Sub F1WritesStaffAndLastPathBackAndClosesTheConnection()
        ' Staff is given as "1", and the settings file later holds 00001, so the code is written
        ' back padded to five digits.
        Prepare(staff:="1")
        WriteCsv(StandardCsv)
        ' The connection is captured inside the script so its state can still be checked once the
        ' form is gone.
        Dim connection As Oracle.DataAccess.Client.OracleConnection = Nothing
        Run(Sub(frm)
                connection = frm.mcnnMate
                Keys("F10")
                ' Saving the CSV into the in folder makes that folder the last write path that F1
                ' stores.
                OnFileDialog(Path.Combine(Work, "in", "errors.csv"))
                Keys("F8")
                Keys("F1")
                Assert.True(frm.IsDisposed OrElse Not frm.Visible)
            End Sub)
        Assert.Equal(ConnectionState.Closed, connection.State)
        Dim settings = File.ReadAllText(SettingsFile, ShiftJis)
        Assert.Contains("<Xml担当者>00001</Xml担当者>", settings)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & Work & "/in</XmlCSV_WRITE_PATHLast>", settings)
    End Sub

    Private Shared Function RunUnattended() As Integer
        ' Runs the built program in its own process with argument 1. MONO_IOMAP=all lets Mono
        ' resolve Windows-style paths.
        Dim start As New ProcessStartInfo("mono", "CsvImportScreen.exe 1") With {.UseShellExecute = False, .WorkingDirectory = AppDir}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(start)
            ' Waits at most 60 s, then kills the process and fails the test.
            If Not p.WaitForExit(60000) Then
                p.Kill()
                Throw New TimeoutException("the unattended run did not end by itself")
            End If
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub UnattendedRunPostsUnderTheScreensStoreRegisterAndDateAndCloses()
        Prepare()
        WriteCsv(StandardCsv)
        Assert.Equal(0, RunUnattended())
        Dim m = Db.Rows("SELECT DISTINCT TENPO, REGNO, S_DATE FROM URTZM WHERE KAISYA = 9")
        ' All posted rows share one store, register and date: the screen's defaults.
        Assert.Equal({1, 901, CInt(Format(Now, "yyyyMMdd"))}, {m.Rows(0)("TENPO"), m.Rows(0)("REGNO"), m.Rows(0)("S_DATE")})
        Assert.Equal(1, m.Rows.Count)
        Assert.False(File.Exists(InputFile))
        ' The log must hold the start, the end of the execute step and the end of the run, in that
        ' order.
        Assert.Matches("自動実行開始しました。[\s\S]*実行処理を終了しました。[\s\S]*自動実行終了しました。", LogText)
    End Sub

    <Fact>
    Public Sub UnattendedRunWithoutInputLogsTheFailedReadAndCloses()
        Prepare()
        Assert.Equal(0, RunUnattended())
        ' Without input the log shows the no-target message, then the failed read, then the end of
        ' the run; nothing is posted.
        Assert.Matches("処理対象はありませんでした。[\s\S]*読込処理失敗しました。[\s\S]*自動実行終了しました。", LogText)
        Assert.Equal(0, Db.Rows("SELECT * FROM URTZM WHERE KAISYA = 9").Rows.Count)
    End Sub

    <Fact>
    Public Sub KeyPanelFollowsShiftTakesClicksAndIgnoresDisabledKeys()
        Prepare()
        WriteCsv(StandardCsv)
        Run(Sub(frm)
                Dim f1 = Named(Of Button)(frm.CntFP, "btnF1")
                ' Holding Shift swaps the F1 label, and releasing it brings the first label back.
                Xdotool("keydown shift")
                Assert.Contains("担当者", f1.Text)
                Xdotool("keyup shift")
                Assert.Contains("終了", f1.Text)
                ' F12 before any read does nothing, so the processed count stays empty.
                Keys("F12")
                Assert.Equal("", frm.lblSyori_Co.Text)
                ' A mouse click on the F10 button reads the file just as the key does.
                Click(Named(Of Button)(frm.CntFP, "btnF10"))
                Assert.Equal("2", frm.OkCountLabel.Text)
            End Sub)
        ' Reading alone never posts, so URTZM stays empty.
        Assert.Equal(0, Db.Rows("SELECT * FROM URTZM WHERE KAISYA = 9").Rows.Count)
    End Sub

End Class
