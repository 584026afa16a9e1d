''' <summary>J1 start, J16 F3, J17 F1, J18 unattended run.</summary>
Public Class StartTests

    <Fact>
    Public Sub J1_StartShowsHeaderAndKeysAndClearsOldOkFiles()
        Prepare()
        Dim okDir = Path.Combine(Work, "ok")
        Dim oldFile = Path.Combine(okDir, "OK_売上File_" & Format(Now.AddDays(-40), "yyyyMMdd") & ".csv")
        Dim recentFile = Path.Combine(okDir, "OK_売上File_" & Format(Now.AddDays(-1), "yyyyMMdd") & ".csv")
        File.WriteAllText(oldFile, "x")
        File.WriteAllText(recentFile, "x")

        Run(Sub(frm)
                Assert.Equal({"売掛売上ＣＳＶ取込処理", "H0596OH", "1", "1", "00001", "試験 一郎"},
                             {frm.CntHP.mcntHP_NAME(0), frm.CntHP.mcntHP_NAME(1), frm.CntHP.mcntHP_NAME(4), frm.CntHP.mcntHP_NAME(6),
                              Format(CLng(frm.CntHP.mcntHP_NAME(8)), "00000"), frm.CntHP.mcntHP_NAME(9)})
                Assert.StartsWith("Ver ", frm.CntHP.mcntHP_NAME(2))
                Assert.Equal("終了", Named(Of Button)(frm.CntFP, "btnF1").Text.Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Last().Trim())
                Assert.Equal("テスト本店", frm.lblTenpoNM.Text)
                Assert.Equal(Work & "/in\URIAGE.CSV", frm.txtRead_File.Text)
            End Sub)

        Assert.False(File.Exists(oldFile))
        Assert.True(File.Exists(recentFile))
    End Sub

End Class
