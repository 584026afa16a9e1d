' The class reads a chosen CSV file into the gudtURTZ array, marking each line as valid or in
' error, after loading three master tables from the database into DataTables, and it can write the
' error rows back out to a CSV. Import runs as FncCSV読込処理 checking the file, releasing the file
' lock, loading EOSCD, SYOHN and SETMF, reading the lines, then taking the lock again. Export
' writes a heading line, a column-title row and then one row per error slot, through the writer in
' gobjCommDB. All steps report through CntFP: mode 5 shows mcntFPstrMsg and mode 6 shows the
' progress held in mcntFPintPbar.
Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

    ' DB関連用

    Private Function FncCSV検索処理() As Boolean

        ' The result starts as True, so a status outside 0 to 3 returns True without copying a
        ' file name into gstrCSV_File_Name.
        FncCSV検索処理 = True

        With gobjCommDB
            '保存ファイルタイトル
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
            '初期パス設定
            If gintIniCSV_READ_Last = 1 Then
                ' A flag value of 1 opens the dialog in the folder last used; any other value uses
                ' the configured default folder.
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATHLast
            Else
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATH
            End If
            '初期の拡張子指定
            .mstrCSV_Read_File_Name = "*.CSV"
            .mstrCSV_Read_Name = "*.CSV"

            '初期のファイル名設定
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
            ' The read dialog runs here and reports its outcome through mintCSV_Read_Status and,
            ' when a file is chosen, mstrCSV_Read_File_Name; the title assigned just above
            ' replaces the earlier title value.
            .pfcCSV_READ_Main()

            Select Case .mintCSV_Read_Status
                Case 0      'ファイル選択
                    FncCSV検索処理 = True
                    ' Only a chosen file updates gstrCSV_File_Name; every other status leaves the
                    ' previous name in place.
                    gstrCSV_File_Name = .mstrCSV_Read_File_Name
                Case 1      '対象なし
                    ' FncGET_MSG fills mstrMsg_1 only when it returns True; when it returns False
                    ' the panel still redraws and shows whatever mcntFPstrMsg already held.
                    If gobjCommDB.FncGET_MSG(21, 21) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    FncCSV検索処理 = False
                Case 2      'エラー
                    If gobjCommDB.FncGET_MSG(22, 22) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    FncCSV検索処理 = False
                Case 3      '戻る
                    ' Going back shows no message, but the caller still gets False and does not
                    ' proceed.
                    FncCSV検索処理 = False
            End Select
        End With

    End Function

    ''' <summary>
    ''' Exports the error rows to a CSV the user names in a save dialog. Message 26 is shown before
    ''' the dialog opens; afterwards the status selects one outcome: 0 writes the file, 1 shows
    ''' message 21, 2 shows message 23, and any other value shows message 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intStatus As Integer

        If gobjCommDB.FncGET_MSG(26, 26) Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        CntFP.cntsubFP_Disp(5)

        '保存ファイルタイトル
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        '初期パス設定
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        '初期のファイル名設定
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        '初期の拡張子指定
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' The save dialog runs here and leaves its result in mintCSV_Write_Status and the chosen
        ' path in mstrCSV_Write_Path.
        gobjCommDB.pfcCSV_Write_Main()
        intStatus = gobjCommDB.mintCSV_Write_Status

        If intStatus = 0 Then       'OK
            ' The heading is written before the rows so it leads the file; if the heading or the
            ' title row fails, no rows are written and no success message appears.
            If fncCSV_Write_Head() Then     '見出し
                If fncCSV_Write_Item() Then     '商品
                    If gobjCommDB.FncGET_MSG(27, 27) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    ' The path is remembered as the last write path only after both stages
                    ' succeed, so a failed export does not change where the next dialog starts
                    ' when gintIniCSV_WRITE_Last is 1.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intStatus = 1 Then       'なし
            If gobjCommDB.FncGET_MSG(21, 21) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        ElseIf intStatus = 2 Then       'パスエラー
            If gobjCommDB.FncGET_MSG(23, 23) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        Else        'エラー
            If gobjCommDB.FncGET_MSG(20, 20) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        End If

    End Sub

    Private Function fncCSV_Write_Head() As Boolean

        Dim Ret As String

        Ret = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        ' This first write passes False as the second argument while every later write passes
        ' True; this line carries its own vbCrLf.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, Ret) Then
            If fncCSV_Write_Title() = False Then
                fncCSV_Write_Head = False
                Exit Function
            End If
        Else
            ' A failed write reports message 20 in a message box rather than on the panel, and the
            ' title row is then never attempted.
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            fncCSV_Write_Head = False
            Exit Function
        End If

        fncCSV_Write_Head = True

    End Function

    ''' <summary>
    ''' Builds the column-title row from the eight header names in slot 0 of gudt帳票ヘッダー項目Data; each
    ''' name is followed by a comma, so the row ends with one.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim Ret As String

        Ret = ""
        With gudt帳票ヘッダー項目Data(0)
            Ret = Ret & .mstrHeaderNm1 & ","
            Ret = Ret & .mstrHeaderNm2 & ","
            Ret = Ret & .mstrHeaderNm3 & ","
            Ret = Ret & .mstrHeaderNm4 & ","
            Ret = Ret & .mstrHeaderNm5 & ","
            Ret = Ret & .mstrHeaderNm6 & ","
            Ret = Ret & .mstrHeaderNm7 & ","
            Ret = Ret & .mstrHeaderNm8 & ","
        End With

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, Ret) Then
            fncCSV_Write_Title = True
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            fncCSV_Write_Title = False
        End If

    End Function

    ''' <summary>
    ''' Writes one CSV row for each slot of gudtURTZ from 1 up whose mintERR is non-zero; slot 0 is
    ''' never read. Each row holds the slot number, the date, store, register, slip, line and JAN
    ''' values, the error kind and the error text, each followed by a comma.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim Writework As String
        Dim ri As Integer = 0

        fncCSV_Write_Item = True

        ' The total is Length - 1 because slot 0 holds no line: with 6 slots the bar runs to 5.
        CntFP.mcntFPintPbar(0) = gudtURTZ.Length - 1        ' 全件
        CntFP.mcntFPintPbar(1) = 0                          '件数
        CntFP.cntsubFP_Disp(6)                              '件数

        For ri = 1 To gudtURTZ.Length - 1
            With gudtURTZ(ri)
                Writework = ""

                ' Rows with mintERR of 0 are skipped and do not move the progress bar; inside the
                ' loop only written rows update it.
                If .mintERR <> 0 Then
                    ' Format with "#0" prints plain digits with no separators, and a zero value
                    ' prints as "0".
                    Writework = Writework & Format(ri, "#0") & ","
                    Writework = Writework & Format(.mintSDATE, "#0") & ","
                    Writework = Writework & Format(.mintTENPO, "#0") & ","
                    Writework = Writework & Format(.mintREGNO, "#0") & ","
                    Writework = Writework & Format(.mintDENP, "#0") & ","
                    Writework = Writework & Format(.mintGYO, "#0") & ","
                    Writework = Writework & Format(.mlngJAN, "#0") & ","

                    ' Only the value 9 is labelled 未処理エラー; every other non-zero value, including
                    ' the 999 set by the reader, gets 処理エラー.
                    If .mintERR = 9 Then
                        Writework = Writework & "未処理エラー" & ","
                    Else
                        Writework = Writework & "処理エラー" & ","
                    End If
                    Writework = Writework & .mstrErr & ","


                    ' The first failed write stops the export and jumps past the final progress
                    ' update, so the caller sees False and no later rows are written.
                    If Not FncCSV_Write(Writework) Then
                        fncCSV_Write_Item = False
                        GoTo FncCSV_Write_Item_Exit
                    End If
                    'GUI制御
                    CntFP.mcntFPintPbar(1) = ri                         '件数
                    CntFP.cntsubFP_Disp(6)                              '件数
                End If
            End With
        Next ri

        ' When the loop ends normally ri is one past its upper bound, so ri - 1 equals Length - 1:
        ' with 6 slots the loop runs 1 to 5, ri ends at 6 and the bar shows 5. With only slot 0
        ' the loop never runs, ri stays 1 and the bar shows 0.
        CntFP.mcntFPintPbar(1) = ri - 1                     '件数
        CntFP.cntsubFP_Disp(6)                              '件数

        Call CntFP.Refresh()

FncCSV_Write_Item_Exit:

    End Function

    ''' <summary>
    ''' Writes one data row through pfcCSV_Write_Item and returns False after showing message 20 in
    ''' a message box when that call fails.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        FncCSV_Write = True
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            FncCSV_Write = False
        End If

    End Function

    ''' <summary>
    ''' Runs the import and returns False when the file check or the master load fails. On success
    ''' it shows and logs the three counts and takes the read lock again; on every path that returns
    ''' normally the panel message is cleared at the end.
    ''' </summary>
    Private Function FncCSV読込処理() As Boolean
        Dim blnResult As Boolean

        FncCSV読込処理 = True

        '件名の設定
        CntFP.mcntFPstrMsg = "ＣＳＶファイル読込処理中です。"
        CntFP.cntsubFP_Disp(5)
        Call CntFP.Refresh()

        'ログ出力
        gobjCommDB.psbログ出力("読込処理開始しました。")

        'ファイル存在チェック
        If FncFile_Check() = True Then
            'ファイルクローズ
            Fs_READ.Close()
            'マスターの読込み
            If FncEOSCD_SYOHN_Get() Then
                'CSVファイルの読込み
                blnResult = FncCSV読込処理_GO()

                ' These counts use "#0", so they replace the thousands-separated text
                ' FncCSV読込処理_GO left on the labels: 1,234 becomes 1234.
                OkCountLabel.Text = Format(gintOK_Co, "#0")
                lblOKNG_Co.Text = Format(gintOKNG_Co, "#0")
                NgCountLabel.Text = Format(gintNG_Co, "#0")

                gobjCommDB.psbログ出力("読込処理正常件数 ," & Format(gintOK_Co, "#0") & "件")
                gobjCommDB.psbログ出力("読込処理未処理件数 ," & Format(gintOKNG_Co, "#0") & "件")
                gobjCommDB.psbログ出力("読込処理未処理エラー件数 ," & Format(gintNG_Co, "#0") & "件")

                ' Fs_READ is closed before reading because IO.File.Open with these arguments
                ' shares the file with no other opener, so the StreamReader could not open it;
                ' reopening here holds the file again and gblnRead_File_Lock records that.
                Fs_READ = IO.File.Open(gstrReadFile, IO.FileMode.Open, IO.FileAccess.ReadWrite)
                gblnRead_File_Lock = True

            Else
                ' When the master load fails, each stream whose lock flag is set is closed and its
                ' flag cleared, so the import ends holding none of the files.
                If gblnRead_File_Lock = True Then
                    Fs_READ.Close()
                    gblnRead_File_Lock = False
                End If
                If gblnOK_File_Lock = True Then
                    Fs_OK.Close()
                    gblnOK_File_Lock = False
                End If
                If gblnNG_File_Lock = True Then
                    Fs_NG.Close()
                    gblnNG_File_Lock = False
                End If
                FncCSV読込処理 = False
            End If
        Else
            ' A failed file check skips both the master load and the read.
            FncCSV読込処理 = False
        End If

        '件名の設定
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        Call CntFP.Refresh()

    End Function
    ''' <summary>
    ''' Reads gstrReadFile line by line in the system default encoding, strips every double quote,
    ''' skips the title lines and gives each remaining line a slot of gudtURTZ from 1 up. Lines
    ''' before the data start, or whose product field fails FncSyohn_Numeric_Check, get mintERR 999
    ''' and raise gintOKNG_Co; the rest go to FncCSV_Data_処理. The result is True on every path that
    ''' returns.
    ''' </summary>
    Private Function FncCSV読込処理_GO() As Boolean
        Dim Fs As System.IO.StreamReader
        Dim strLine As String
        Dim SyoCnt As Integer
        Dim intRi As Integer

        FncCSV読込処理_GO = True

        Fs = New System.IO.StreamReader(gstrReadFile, System.Text.Encoding.Default)
        intRi = 0
        SyoCnt = 0

        '件数の初期化
        gintOK_Co = 0
        gintOKNG_Co = 0             '未処理数
        gintNG_Co = 0

        intRi = 0
        ReDim gudtURTZ(0)
        ' Each line after the title lines takes one slot from index 1 up, so gintRead_Max must be
        ' at least the number of those lines. Index 0 stays unused. The first ReDim drops any rows
        ' left from an earlier read.
        ReDim gudtURTZ(gintRead_Max)

        ' The bar's total is read from lblRead_Co, which must hold a number, or CInt throws before
        ' any line is read.
        CntFP.mcntFPintPbar(0) = CInt(Trim(lblRead_Co.Text))
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)
        Call CntFP.Refresh()

        ' The reader is closed however the loop ends, so an error in a row leaves no handle open.
        Try
            ' Peek returns -1 only at the end of the stream, so a last line without a line break
            ' is still read.
            While Fs.Peek() <> -1
                strLine = Fs.ReadLine

                '" を取る。
                strLine = Replace(strLine, """", "")

                SyoCnt = SyoCnt + 1
                ' The title lines of the 種別 and ヘダー flags take no slot, as FncFile_Check leaves
                ' them out of the count and the execute skips them.
                If SyoCnt <= IIf(gint1LineFlag > 0, 1, 0) + IIf(gint2LineFlag > 0, 1, 0) Then
                    Continue While
                End If
                If SyoCnt < gintMeisaiH Then            'データの開始行より前なら･･
                    intRi = intRi + 1
                    gintOKNG_Co = gintOKNG_Co + 1
                    'エラー件数設定
                    gudtURTZ(intRi).mintERR = 999
                Else
                    If FncSyohn_Numeric_Check(strLine) = True Then               '商品が数字かcheck
                        intRi = intRi + 1
                        ' FncCSV_Data_処理 fills slot intRi; its False result needs nothing more
                        ' here, and this loop itself raises only gintOKNG_Co.
                        If FncCSV_Data_処理(strLine, intRi) = False Then
                        End If
                    Else
                        intRi = intRi + 1
                        gintOKNG_Co = gintOKNG_Co + 1
                        'エラー件数設定
                        gudtURTZ(intRi).mintERR = 999
                    End If
                End If
                ' The labels are redrawn only when intRi reaches a multiple of 100, such as 100 or
                ' 200, while the bar below moves on every line that takes a slot.
                If (intRi Mod 100) = 0 Then
                    OkCountLabel.Text = Format(gintOK_Co, "#,##0")
                    lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
                    NgCountLabel.Text = Format(gintNG_Co, "#,##0")
                    OkCountLabel.Refresh()
                    lblOKNG_Co.Refresh()
                    NgCountLabel.Refresh()
                End If
                CntFP.mcntFPintPbar(1) = intRi
                CntFP.cntsubFP_Disp(6)
            End While
        Finally
            Fs.Close()
        End Try
        CntFP.mcntFPstrMsg = "ＣＳＶファイル読込後処理中です。"
        CntFP.cntsubFP_Disp(5)
        Call CntFP.Refresh()

        ' The labels are redrawn once more after the loop, so the final counts appear even when
        ' the last slot is not a multiple of 100.
        OkCountLabel.Text = Format(gintOK_Co, "#,##0")
        lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
        NgCountLabel.Text = Format(gintNG_Co, "#,##0")
        OkCountLabel.Refresh()
        lblOKNG_Co.Refresh()
        NgCountLabel.Refresh()

    End Function
    ''' <summary>
    ''' Returns True when the product field, at the 1-based column held in gudt項目Data(18).intColumn,
    ''' is numeric and at least 1000. Example: "999" fails, "1000" passes, and "ABC" fails.
    ''' </summary>
    Private Function FncSyohn_Numeric_Check(ByVal strData As String) As Boolean

        FncSyohn_Numeric_Check = True

        Dim ArrayReader() As String
        Dim strSyohn As String

        strSyohn = ""

        ArrayReader = Split(strData, ",")         '商品をとる
        ' intColumn is 1-based, hence the -1. A line with fewer fields than that column, such as a
        ' blank line, has no product and fails the check.
        If ArrayReader.Length < gudt項目Data(18).intColumn Then
            FncSyohn_Numeric_Check = False
            Exit Function
        End If
        strSyohn = ArrayReader(gudt項目Data(18).intColumn - 1)
        If IsNumeric(strSyohn) = True Then
            ' CLng rounds a fractional value before the comparison, so "999.6" becomes 1000 and
            ' passes.
            If CLng(strSyohn) < 1000 Then
                FncSyohn_Numeric_Check = False
            End If
        Else
            FncSyohn_Numeric_Check = False
        End If

    End Function
    ''' <summary>
    ''' Defines the columns and primary keys of the three master tables that the Get methods fill.
    ''' Clear removes only rows, so the columns stay and adding the same column name again throws;
    ''' this must run once per table before the first load.
    ''' </summary>
    Private Sub SubEOSCDSYOHN_DataTable_Set()
        Dim dtmakEOSCD(1) As DataColumn
        Dim dtmakSYOHN(0) As DataColumn
        Dim dtmakSETMF(1) As DataColumn

        gdtbEOSCD.Clear()

        'キーの指定
        dtmakEOSCD(0) = gdtbEOSCD.Columns.Add("SIIRE", GetType(Integer))             '仕入先
        dtmakEOSCD(1) = gdtbEOSCD.Columns.Add("EOSCD", GetType(Integer))             'EOSCD
        gdtbEOSCD.Columns("SIIRE").DefaultValue = 0
        gdtbEOSCD.Columns("EOSCD").DefaultValue = 0
        ' With a primary key set, DataTable.Load with OverwriteChanges replaces the row whose key
        ' matches instead of adding a second row.
        gdtbEOSCD.PrimaryKey = dtmakEOSCD

        gdtbEOSCD.Columns.Add("JAN", GetType(Long))   'JAN
        gdtbEOSCD.Columns("JAN").DefaultValue = 0

        gdtbSYOHN.Clear()

        'キーの指定
        dtmakSYOHN(0) = gdtbSYOHN.Columns.Add("JAN", GetType(Long))             'JAN
        gdtbSYOHN.Columns("JAN").DefaultValue = 0                   ' DbNullの時の設定
        gdtbSYOHN.PrimaryKey = dtmakSYOHN

        gdtbSYOHN.Columns.Add("BUMON", GetType(Integer))       '部門コード
        gdtbSYOHN.Columns("BUMON").DefaultValue = 0                   ' DbNullの時の設定

        gdtbSYOHN.Columns.Add("SIIRE", GetType(Integer))       '仕入先
        gdtbSYOHN.Columns("SIIRE").DefaultValue = 0                   ' DbNullの時の設定

        gdtbSYOHN.Columns.Add("MAKER", GetType(Integer))       '.メーカー
        gdtbSYOHN.Columns("MAKER").DefaultValue = 0                   ' DbNullの時の設定

        gdtbSYOHN.Columns.Add("DKIN", GetType(Decimal))       '.掛率
        gdtbSYOHN.Columns("DKIN").DefaultValue = 0                   ' DbNullの時の設定

        gdtbSYOHN.Columns.Add("DKINS", GetType(Decimal))       '.旧掛率
        gdtbSYOHN.Columns("DKINS").DefaultValue = 0                   ' DbNullの時の設定

        gdtbSYOHN.Columns.Add("SETKUB", GetType(Decimal))       '.セット区分
        gdtbSYOHN.Columns("SETKUB").DefaultValue = 0                   ' DbNullの時の設定

        gdtbSETMF.Clear()

        'キーの指定
        dtmakSETMF(0) = gdtbSETMF.Columns.Add("CD", GetType(Long))             '.CD
        dtmakSETMF(1) = gdtbSETMF.Columns.Add("GYO", GetType(Long))             '.行
        gdtbSETMF.Columns("CD").DefaultValue = 0
        gdtbSETMF.Columns("GYO").DefaultValue = 0
        gdtbSETMF.PrimaryKey = dtmakSETMF


        gdtbSETMF.Columns.Add("JAN", GetType(Long))       '.JAN
        gdtbSETMF.Columns("JAN").DefaultValue = 0
        gdtbSETMF.Columns.Add("KOSU", GetType(Integer))       '.個数
        gdtbSETMF.Columns("KOSU").DefaultValue = 0
        gdtbSETMF.Columns.Add("DKIN", GetType(Decimal))       '.DKIN
        gdtbSETMF.Columns("DKIN").DefaultValue = 0
        gdtbSETMF.Columns.Add("DKINS", GetType(Decimal))       '.DKINS
        gdtbSETMF.Columns("DKINS").DefaultValue = 0
        gdtbSETMF.Columns.Add("UKIN", GetType(Decimal))       '.UKIN
        gdtbSETMF.Columns("UKIN").DefaultValue = 0
        gdtbSETMF.Columns.Add("UKINS", GetType(Decimal))       '.UKINS
        gdtbSETMF.Columns("UKINS").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Loads EOSCD, SYOHN and SETMF in that order and stops at the first failure, so the later
    ''' tables are not refreshed and the result is False. Only the first two tables are cleared
    ''' here; FncSETMF_GET clears its own table before loading.
    ''' </summary>
    Private Function FncEOSCD_SYOHN_Get() As Boolean

        FncEOSCD_SYOHN_Get = True

        gdtbEOSCD.Clear()
        gdtbSYOHN.Clear()

        If FncEOSCD_GET() = True Then
            If FncSYOHN_GET() = True Then
                If FncSETMF_GET() = True Then

                Else
                    FncEOSCD_SYOHN_Get = False
                End If
            Else
                FncEOSCD_SYOHN_Get = False
            End If
        Else
            FncEOSCD_SYOHN_Get = False
        End If

    End Function

    '戻り値一覧　true=正常 false=エラー
    'クラス名　：SalesCsvImportForm
    'モジュール名：FncEOSCD_GET
    '機能　　　：ＥＯＳマスタの読込処理
    Private Function FncEOSCD_GET() As Boolean
        ' Reads the supplier, EOS code and JAN of every EOSCD row for company gintIni会社 and store
        ' gintTenpoH into gdtbEOSCD, with NULLs turned into 0 by Coalesce.
        Dim SQLWork As String
        Dim objSQLException As Exception            '例外


        FncEOSCD_GET = True
        SQLWork = ""

        'EOSCD部
        SQLWork = SQLWork & "SELECT "
        SQLWork = SQLWork & "  Coalesce(A.SIIRE  ,   0 ) AS SIIRE "
        SQLWork = SQLWork & " ,Coalesce(A.EOSCD  ,   0 ) AS EOSCD "
        SQLWork = SQLWork & " ,Coalesce(A.JAN    ,   0 ) AS JAN "
        SQLWork = SQLWork & " FROM  EOSCD A "
        SQLWork = SQLWork & " WHERE A.KAISYA = :KAISYA "
        SQLWork = SQLWork & "   AND A.TENPO  = :TENPO "

        Try
            '''''''データの取得
            With mcmdMate
                .CommandText = SQLWork
                .Connection = mcnnMate
                .Parameters.Clear()
                .Parameters.Add("KAISYA", gintIni会社)
                .Parameters.Add("TENPO", gintTenpoH)
            End With

            ' drdMate and mcmdMate are shared by all three Get methods, so they must run one after
            ' another; each one closes its reader before the next ExecuteReader.
            drdMate = mcmdMate.ExecuteReader
            '''''''データを取得できた時
            With gdtbEOSCD
                .Clear()
                .Load(drdMate, LoadOption.OverwriteChanges)                          '読込
            End With

        Catch objSQLException
            ' A failed query or load is logged with its SQL text and turns the result False; the
            ' exception is not rethrown, so the caller sees only the False result.
            gobjCommDB.psbログ出力ERR(gstrPGMID, SQLWork)
            FncEOSCD_GET = False
        End Try

        ' If ExecuteReader throws, drdMate still holds whatever reader it held before, which is
        ' then already closed; the IsClosed check skips closing it a second time.
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then
            drdMate.Close()
        End If


    End Function
    ''' <summary>
    ''' Reads into gdtbSYOHN the product rows of the same company and store whose DELDATE is 0; rows
    ''' with any other DELDATE are left out.
    ''' </summary>
    Private Function FncSYOHN_GET() As Boolean
        Dim SQLWork As String
        Dim objSQLException As Exception            '例外


        FncSYOHN_GET = True
        SQLWork = ""

        'SYOHN部
        SQLWork = SQLWork & "SELECT "
        SQLWork = SQLWork & "  Coalesce(A.CD     ,   0 ) AS JAN "
        SQLWork = SQLWork & " ,Coalesce(A.BUMON  ,   0 ) AS BUMON "
        SQLWork = SQLWork & " ,Coalesce(A.MAKER  ,   0 ) AS MAKER "
        SQLWork = SQLWork & " ,Coalesce(A.SIIRE  ,   0 ) AS SIIRE "
        SQLWork = SQLWork & " ,Coalesce(A.DKIN   ,   0 ) AS DKIN  "
        SQLWork = SQLWork & " ,Coalesce(A.DKINS  ,   0 ) AS DKINS "
        SQLWork = SQLWork & " ,Coalesce(A.SETKUB ,   0 ) AS SETKUB "
        SQLWork = SQLWork & " FROM  SYOHN A "
        SQLWork = SQLWork & " WHERE A.KAISYA = :KAISYA "
        SQLWork = SQLWork & "   AND A.TENPO  = :TENPO "
        SQLWork = SQLWork & "   AND A.DELDATE = 0 "            '取消以外

        Try
            '''''''データの取得
            With mcmdMate
                .CommandText = SQLWork
                .Connection = mcnnMate
                .Parameters.Clear()
                .Parameters.Add("KAISYA", gintIni会社)
                .Parameters.Add("TENPO", gintTenpoH)
            End With

            drdMate = mcmdMate.ExecuteReader
            '''''''データを取得できた時
            With gdtbSYOHN
                .Clear()
                .Load(drdMate, LoadOption.OverwriteChanges)
            End With
        Catch objSQLException
            gobjCommDB.psbログ出力ERR(gstrPGMID, SQLWork)
            FncSYOHN_GET = False
        End Try

        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then
            drdMate.Close()
        End If

    End Function
    ''' <summary>
    ''' Reads into gdtbSETMF the SETMF rows of the company and store, keyed by CD and GYO; unlike
    ''' the SYOHN query, no DELDATE filter applies here.
    ''' </summary>
    Private Function FncSETMF_GET() As Boolean
        Dim SQLWork As String
        Dim objSQLException As Exception            '例外


        FncSETMF_GET = True
        SQLWork = ""

        'SETMF部
        SQLWork = SQLWork & "SELECT "
        SQLWork = SQLWork & "  Coalesce(A.CD     ,   0 ) AS CD "
        SQLWork = SQLWork & " ,Coalesce(A.GYO    ,   0 ) AS GYO "
        SQLWork = SQLWork & " ,Coalesce(A.JAN    ,   0 ) AS JAN "
        SQLWork = SQLWork & " ,Coalesce(A.KOSU   ,   0 ) AS KOSU "
        SQLWork = SQLWork & " ,Coalesce(A.UKIN   ,   0 ) AS UKIN "
        SQLWork = SQLWork & " ,Coalesce(A.UKINS  ,   0 ) AS UKINS "
        SQLWork = SQLWork & " ,Coalesce(A.DKIN   ,   0 ) AS DKIN "
        SQLWork = SQLWork & " ,Coalesce(A.DKINS  ,   0 ) AS DKINS "
        SQLWork = SQLWork & " FROM  SETMF A "
        SQLWork = SQLWork & " WHERE A.KAISYA = :KAISYA "
        SQLWork = SQLWork & "   AND A.TENPO  = :TENPO "

        Try
            '''''''データの取得
            With mcmdMate
                .CommandText = SQLWork
                .Connection = mcnnMate
                .Parameters.Clear()
                .Parameters.Add("KAISYA", gintIni会社)
                .Parameters.Add("TENPO", gintTenpoH)
            End With

            drdMate = mcmdMate.ExecuteReader
            '''''''データを取得できた時
            With gdtbSETMF
                .Clear()
                .Load(drdMate, LoadOption.OverwriteChanges)
            End With
        Catch objSQLException
            gobjCommDB.psbログ出力ERR(gstrPGMID, SQLWork)
            FncSETMF_GET = False
        End Try

        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then
            drdMate.Close()
        End If

    End Function

End Class
