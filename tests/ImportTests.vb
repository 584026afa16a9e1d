''' <summary>F10 read, F12 execute, F4 delete, and the checks of the read.</summary>
Public Class ImportTests

    ''' <summary>
    ''' Joins the four count labels with slashes in the order the assertions use, trimming only the
    ''' first one. A whole set of counts is then checked in one string, such as 5/2/1/2.
    ''' </summary>
    Private Shared Function Counts(frm As SalesCsvImportForm) As String
        Return String.Join("/", frm.lblRead_Co.Text.Trim(), frm.OkCountLabel.Text, frm.lblOKNG_Co.Text, frm.NgCountLabel.Text)
    End Function

    <Fact>
    Public Sub F10ReadsRowsAgainstTheMastersAndSwitchesKeys()
        Prepare()
        WriteCsv(StandardCsv)
        Run(Sub(frm)
                Keys("F10")
                ' read / good / unprocessed (title) / errors (short row, unknown EOS code)
                Assert.Equal("5/2/1/2", Counts(frm))
                ' The panel flags at 12, 10, 5 and 3 change with the read: 12 and 5 come on, and
                ' 10 and 3 go off.
                Assert.Equal({True, False, True, False}, {frm.CntFP.mcntFPintF_FUNC(12), frm.CntFP.mcntFPintF_FUNC(10), frm.CntFP.mcntFPintF_FUNC(5), frm.CntFP.mcntFPintF_FUNC(3)})
                ' Row 5 is the set product line (EOS 13001). LoadMasters gives its JAN
                ' 4900000000001 two SETMF component rows, hence the 2.
                Assert.Equal(2, gudtURTZ(5).mintSETKB_CO)
                ' EOS code 12001 of row 2 maps through EOSCD to JAN 4901234567894, so the read
                ' resolves the product from the master.
                Assert.Equal(4901234567894, gudtURTZ(2).mlngJAN)
            End Sub)
    End Sub

    <Fact>
    Public Sub F12PostsGoodRowsAndSetComponentsWritesOkNgFilesAndDeletesInput()
        Prepare()
        WriteCsv(StandardCsv)
        Dim messages As New List(Of String)
        Run(Sub(frm)
                Keys("F10")
                OnMessage(DialogResult.OK, messages)
                Keys("F12")
                ' Both the processed count and the registered count are 2: the plain row and the
                ' set row.
                Assert.Equal({"2", "2"}, {frm.lblSyori_Co.Text, frm.lblTouroku_Co.Text})
            End Sub)
        Assert.Equal({"実行処理を終了しました。"}, messages)
        ' Ordered by DENP first, the plain row's slip comes before the set's slip. Within the set,
        ' the MKUBN 1 row for the set JAN comes before one MKUBN 2 row per SETMF component.
        Dim m = Db.Rows("SELECT MKUBN, JAN, KOSU, TENPO, REGNO, S_DATE, DELDATE FROM URTZM WHERE KAISYA = 9 ORDER BY DENP, MKUBN, BGYO")
        Assert.Equal({"0:4901234567894:2", "1:4900000000001:1", "2:4901234567894:1", "2:4901234567900:2"},
                     m.Rows.Cast(Of DataRow).Select(Function(r) r("MKUBN") & ":" & r("JAN") & ":" & CInt(r("KOSU"))))
        ' Every posted row takes store 1, register 901 and today's date from the screen defaults.
        ' DELDATE 0 is the not-deleted state that the F4 test looks for.
        Assert.All(m.Rows.Cast(Of DataRow), Sub(r) Assert.Equal({1, 901, CInt(Format(Now, "yyyyMMdd")), 0}, {r("TENPO"), r("REGNO"), r("S_DATE"), r("DELDATE")}))
        Dim t = Db.Rows("SELECT DKUBN, DATA1 FROM URTZT WHERE KAISYA = 9 ORDER BY DENP, GYO")
        ' Each slip gets two URTZT rows: DKUBN 0 with 1, and DKUBN 3 with the tax-included amount
        ' from the CSV (1080, then 3300).
        Assert.Equal({"0:1", "3:1080", "0:1", "3:3300"}, t.Rows.Cast(Of DataRow).Select(Function(r) r("DKUBN") & ":" & CInt(r("DATA1"))))
        ' Prepare's history flag defaults to "0", so URPRM stays empty here;
        ' HistoryRunAlsoWritesUrprmAndUrprt covers flag "1".
        Assert.Equal(0, Db.Rows("SELECT * FROM URPRM WHERE KAISYA = 9").Rows.Count)

        ' After a completed run the input file is gone.
        Assert.False(File.Exists(InputFile))
        ' The OK file name carries a date, so the test takes the only file in the folder instead
        ' of a fixed name.
        Dim okLines = File.ReadAllLines(Directory.GetFiles(Path.Combine(Work, "ok")).Single(), Text.Encoding.Default)
        Assert.Equal({"正常,2", "正常,5"}, okLines.Select(Function(l) String.Join(",", l.Split(","c).Take(2))))
        Dim ngLines = File.ReadAllLines(Path.Combine(Work, "ng", "NG_売上File.csv"), Text.Encoding.Default)
        ' The title line appears under one error type and the short and unknown-code lines under
        ' another. Each NG row holds the line number, the failing field and the raw values.
        Assert.Equal({"処理エラー,1,,区分,EOS", "未処理エラー,3,全体長(3),A,12001", "未処理エラー,4,EOSCD (99001),A,99001"},
                     ngLines.Select(Function(l) String.Join(",", l.Split(","c).Take(5))))
    End Sub

    <Fact>
    Public Sub HistoryRunAlsoWritesUrprmAndUrprt()
        Prepare(history:="1")
        WriteCsv(StandardCsv)
        Run(Sub(frm)
                Keys("F10")
                OnMessage(DialogResult.OK)
                Keys("F12")
            End Sub)
        ' With history on, four rows are written to each history table, one per URTZM/URTZT row of
        ' the standard run.
        Assert.Equal(4, Db.Rows("SELECT * FROM URPRM WHERE KAISYA = 9").Rows.Count)
        Assert.Equal(4, Db.Rows("SELECT * FROM URPRT WHERE KAISYA = 9").Rows.Count)
    End Sub

    <Fact>
    Public Sub BadFieldsAreReportedAndRowsWithoutMasterAreNotPosted()
        Prepare()
        ' The same valid row is repeated with a non-numeric, a zero and an empty quantity, so each
        ' quantity check fails on its own.
        WriteCsv("区分,EOS,名称,税込,税抜,数量",
                 "A,12001,良,1080,1000,2",
                 "A,12002,数量なし,540,500,abc",
                 "A,12002,数量ゼロ,540,500,0",
                 "A,12002,数量空,540,500,",
                 "",
                 "A")
        Run(Sub(frm)
                Keys("F10")
                ' The blank and the one-field line have no product: unprocessed, not an abort.
                Assert.Equal("7/1/3/3", Counts(frm))
                Assert.Equal({999, 999}, {gudtURTZ(6).mintERR, gudtURTZ(7).mintERR})
                Assert.Equal({",数量(N)", ",数量(Z)", ",数量(Nu)"}, {gudtURTZ(3).mstrErr, gudtURTZ(4).mstrErr, gudtURTZ(5).mstrErr})
                Assert.Equal({1, 1, 1}, {gudtURTZ(3).mintERR, gudtURTZ(4).mintERR, gudtURTZ(5).mintERR})
            End Sub)
    End Sub

    <Fact>
    Public Sub TitleLineFlaggedInTheDefinitionTakesNoSlotInReadOrExecute()
        Prepare()
        File.WriteAllText(DefinitionFile, File.ReadAllText(DefinitionFile, ShiftJis).Replace("売上データ,0000,", "売上データ,0001,"), ShiftJis)
        WriteCsv(StandardCsv)
        Run(Sub(frm)
                Keys("F10")
                Assert.Equal("4/2/0/2", Counts(frm))
                OnMessage(DialogResult.OK)
                Keys("F12")
            End Sub)
        Dim okLines = File.ReadAllLines(Directory.GetFiles(Path.Combine(Work, "ok")).Single(), Text.Encoding.Default)
        ' Field 6 of each OK line is the product name, and the good rows keep their input order.
        Assert.Equal({"せんべい", "詰合せ"}, okLines.Select(Function(l) l.Split(","c)(6)))
    End Sub

    <Fact>
    Public Sub F10WithoutInputFileResetsTheScreen()
        Prepare()
        Dim messages As New List(Of String)
        Run(Sub(frm)
                OnMessage(DialogResult.OK, messages)
                Keys("F10")
                ' With nothing read, flags 10 and 11 stay on and flag 12 stays off.
                Assert.Equal({True, True, False}, {frm.CntFP.mcntFPintF_FUNC(10), frm.CntFP.mcntFPintF_FUNC(11), frm.CntFP.mcntFPintF_FUNC(12)})
            End Sub)
        ' Exactly one message box is expected. Its answer is queued before F10 so the poller is
        ' ready when the box opens.
        Assert.Equal({"処理対象はありませんでした。"}, messages)
    End Sub

    <Fact>
    Public Sub F4DeletesTheStoreDateRegisterRowsOnlyAfterYes()
        Prepare()
        WriteCsv(StandardCsv)
        Dim messages As New List(Of String)
        Run(Sub(frm)
                Keys("F10")
                OnMessage(DialogResult.OK)
                Keys("F12")
            End Sub)
        Run(Sub(frm)
                ' A blank store code is read as 0, not a conversion error.
                Keys("BackSpace", "Return")
                ' The first F4 is answered No; the check below shows that no row got a DELDATE.
                OnMessage(DialogResult.No, messages)
                Keys("F4")
                Assert.Equal(0, Db.Rows("SELECT * FROM URTZM WHERE KAISYA = 9 AND DELDATE <> 0").Rows.Count)
                ' The second F4 needs two answers queued in order: Yes for the confirmation, then
                ' OK for the closing box.
                OnMessage(DialogResult.Yes, messages)
                OnMessage(DialogResult.OK, messages)
                Keys("F4")
            End Sub)
        Assert.Equal({"データーを削除してもよいですか", "データーを削除してもよいですか", "削除されました。"}, messages)
        ' Deletion is seen through DELDATE: afterwards no row of company 9 in either table keeps
        ' 0.
        Assert.Equal(0, Db.Rows("SELECT * FROM URTZM WHERE KAISYA = 9 AND DELDATE = 0").Rows.Count)
        Assert.Equal(0, Db.Rows("SELECT * FROM URTZT WHERE KAISYA = 9 AND DELDATE = 0").Rows.Count)
    End Sub

End Class
