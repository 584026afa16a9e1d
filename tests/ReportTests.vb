''' <summary>F5, F6, F7, F8: the error rows on screen, printer, PDF and CSV.</summary>
Public Class ReportTests

    Private Shared Sub ReadStandardCsv()
        Prepare()
        WriteCsv(StandardCsv)
    End Sub

    <Fact>
    Public Sub F5ShowsTheErrorListOnScreen()
        ReadStandardCsv()
        Dim pages As Integer
        Run(Sub(frm)
                Keys("F10")
                ' The answer prints the preview's document again through a PreviewPrintController.
                ' This counts PrintPage calls without a printer, then closes the dialog with its
                ' own button.
                OnDialog(Of mFrmRptPrint)(Sub(f)
                                             Dim preview = Named(Of PrintPreviewControl)(f, "ppcReport")
                                             Dim doc = preview.Document
                                             Dim count = 0
                                             doc.PrintController = New Drawing.Printing.PreviewPrintController()
                                             AddHandler doc.PrintPage, Sub(s, e) count += 1
                                             doc.Print()
                                             pages = count
                                             Named(Of Button)(f, "btnClose").PerformClick()
                                         End Sub)
                Keys("F5")
            End Sub)
        ' The three error rows fit on one page.
        Assert.Equal(1, pages)
    End Sub

    <Fact>
    Public Sub F6PrintsTheErrorListOnThePrinter()
        ReadStandardCsv()
        ' Folder where the PDF printer drops its output; the file count taken before the print
        ' tells when a new file has arrived.
        Dim spool = "/root/PDF"
        Dim before = If(Directory.Exists(spool), Directory.GetFiles(spool).Length, 0)
        Run(Sub(frm)
                Keys("F10")
                Keys("F6")
                Assert.Equal("処理が終了しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)
        Dim waited = 0
        ' Polls every 100 ms for at most 100 rounds, about 10 seconds, until the folder exists and
        ' holds more files than before.
        While (Not Directory.Exists(spool) OrElse Directory.GetFiles(spool).Length = before) AndAlso waited < 100
            Threading.Thread.Sleep(100)
            waited += 1
        End While
        Dim printed = Directory.GetFiles(spool).OrderBy(Function(f) File.GetLastWriteTime(f)).Last()
        ' Gives the printer time to finish writing the newest file before pdftotext reads it.
        Threading.Thread.Sleep(500)
        Using p = Process.Start(New ProcessStartInfo("pdftotext", "-enc UTF-8 " & printed & " -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' The reason text of the unknown EOS row must reach the printed page.
            Assert.Contains("EOSCD (99001)", p.StandardOutput.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub F7WritesTheErrorListAsPdfWhereTheDialogSays()
        ReadStandardCsv()
        Dim target = Path.Combine(Work, "out", "errors.pdf")
        Run(Sub(frm)
                Keys("F10")
                OnFileDialog(target)
                Keys("F7")
            End Sub)
        ' ASCII is enough to find the PDF keywords. The pattern counts page objects and skips the
        ' /Pages tree node by refusing a following "s".
        Dim pdf = File.ReadAllText(target, Text.Encoding.ASCII)
        Assert.StartsWith("%PDF", pdf)
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(pdf, "/Type\s*/Page[^s]").Count)
    End Sub

    <Fact>
    Public Sub F8WritesTheErrorRowsAsCsvAndCancelSaysSo()
        ReadStandardCsv()
        Dim target = Path.Combine(Work, "out", "errors.csv")
        Run(Sub(frm)
                Keys("F10")
                ' Answers are used in queue order: the first F8 sees a cancel, the second gets the
                ' path.
                OnFileDialog(Nothing)
                Keys("F8")
                Assert.Equal("ファイルが選択されませんでした。", frm.CntFP.mcntFPstrMsg)
                OnFileDialog(target)
                Keys("F8")
                Assert.Equal("ＣＳＶ書出しが終了しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)
        Dim lines = File.ReadAllLines(target, Text.Encoding.Default)
        Assert.Equal("売掛売上ＣＳＶ取込処理(H0596OH)", lines(0))
        Assert.StartsWith("ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,", lines(1))
        ' Data starts at index 2, after the title and header lines. The first field of each data
        ' line is the CSV line number of an error row.
        Assert.Equal({"1", "3", "4"}, lines.Skip(2).Select(Function(l) l.Split(","c)(0)))
        Assert.Contains(",未処理エラー,,EOSCD (99001),", lines(4))
    End Sub

End Class
