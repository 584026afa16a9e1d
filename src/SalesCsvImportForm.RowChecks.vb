' Validates the rows of a sales CSV and loads them into the per-line records in gudtURTZ.
' FncFile_Check first takes exclusive handles on the input, OK and error files and counts the data
' rows. FncCSV_Data_処理 then splits each line and routes every mapped column through
' FncCSV_Data_Check_Main, which stores either the value or an error on the row through
' FncCSV_Data_Set. Rows with no error get sequence numbers and derived unit prices, and the OK or
' NG counter is raised. Every check reads the column rules in gudt項目Data, so subXml_画面定義_Read must
' have loaded them (writing defaults if no XML exists) before any row is processed.
Imports System
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports clsCommDB.clsMAKER
Imports clsCommDB.clsCLASS
Imports clsCommDB.clsHINBAN
Imports clsCommDB.clsSNAME
Imports clsCommDB.clsSIIRE
Imports clsCommDB.clsSYOHN
Imports clsCommDB.clsTAXMF
Imports clsCommDB.clsREGMF
Imports clsCommDB.clsKMF
Imports clsCommDB.clsMIXMT
Imports clsCommDB.clsEOSCD
Imports clsCommDB
Imports System.Data.OleDb

Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

#Region "変数定義"

#End Region

#Region "FncFile_Check"
    ''' <summary>
    ''' Returns False if the input file is missing or if any existing file cannot be opened, and
    ''' stops checking at the first failure. The OK and error files are optional: when they do not
    ''' exist, no handle is taken and the result stays True.
    ''' </summary>
    Private Function FncFile_Check() As Boolean
        FncFile_Check = True

        '500 : 読込ファイルチェック(エクスクルーシブ)
        If File.Exists(gstrReadFile) = True Then

            ' File.Open with these arguments shares nothing, so this open throws if another
            ' process holds the file. It is closed straight away so the StreamReader below can
            ' read it.
            Try
                '読込ファイル名(入力)
                Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)

                '読込ファイル(入力)カウント
                Fs_READ.Close()

                Dim objRead1 As StreamReader
                Dim intRead_Co As Integer

                '読込ファイル open
                objRead1 = New StreamReader(gstrReadFile, System.Text.Encoding.Default)

                intRead_Co = 0

                ' Peek returns -1 only at end of stream, so each physical line is counted once,
                ' including a last line that has no trailing newline.
                Do While objRead1.Peek() <> -1

                    intRead_Co = intRead_Co + 1

                    objRead1.ReadLine()

                Loop
                '１行タイトルの場合
                If gint1LineFlag > 0 Then
                    ' Title lines are not data rows, so they are taken off the count. For example,
                    ' 12 physical lines with both title flags set gives 10.
                    intRead_Co = intRead_Co - 1
                End If
                '２行タイトルの場合
                If gint2LineFlag > 0 Then
                    intRead_Co = intRead_Co - 1
                End If

                objRead1.Close()

                ' The file is reopened without sharing and left open, with the lock flag set, so
                ' no other process can change it while the rows are processed.
                Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                gblnRead_File_Lock = True

                ' Shows the count with digit grouping, for example 1234 as "1,234". Refresh
                ' repaints the label at once instead of waiting for the message loop.
                lblRead_Co.Text = Format(intRead_Co, "#,##0")
                gintRead_Max = intRead_Co
                lblRead_Co.Refresh()

            Catch expExcept As Exception
                ' In automatic runs no message box is shown, so nothing blocks, but the log entry
                ' is written in both modes.
                If gblnAutoRun = False Then
                    MsgBox("読込ファイルは使用中です。")
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                Else
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                End If
                FncFile_Check = False
            End Try
        Else
            If gblnAutoRun = False Then
                MsgBox("処理対象はありませんでした。")
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            Else
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            End If
            FncFile_Check = False
        End If

        '正常取込ファイルチェック(エクスクルーシブ)
        If FncFile_Check = True Then
            ' Runs only if the input file check passed, so the OK file is never locked when the
            ' input file is missing or busy.
            If File.Exists(gstrOKFile) = True Then
                Try
                    '正常取込ファイル名(出力)
                    Fs_OK = File.Open(gstrOKFile, FileMode.Open, FileAccess.ReadWrite)
                    gblnOK_File_Lock = True
                Catch expExcept As Exception
                    If gblnAutoRun = False Then
                        MsgBox("正常読込ファイルは使用中です。")
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    Else
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    End If
                    FncFile_Check = False
                End Try
            End If

            'エラーフアイル OPEN 500
            If FncFile_Check = True Then
                If File.Exists(gstrNGFile) = True Then
                    Try
                        Fs_NG = File.Open(gstrNGFile, FileMode.Open, FileAccess.ReadWrite)
                        gblnNG_File_Lock = True
                    Catch expExcept As Exception
                        If gblnAutoRun = False Then
                            MsgBox("エラーファイルは使用中です。")
                            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                        Else
                            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                        End If
                        FncFile_Check = False
                    End Try
                End If

            End If
        End If

    End Function
#End Region

#Region "FncCSV_Data_処理"
    ''' <summary>
    ''' Returns False only when a field check fails or the line has too few fields. The row's error
    ''' state itself is kept in gudtURTZ(intLine).mintERR and decides whether the row counts as OK
    ''' or NG.
    ''' </summary>
    Private Function FncCSV_Data_処理(ByVal strData As String, ByVal intLine As Integer) As Boolean

        Dim strField() As String
        Dim i As Integer
        Dim intXml As Integer

        FncCSV_Data_処理 = True

        ' Split ignores quotes. Quote characters are removed from each field before it is checked,
        ' for example "0123" in quotes becomes 0123.
        strField = Split(strData, ",")

        ' A line with fewer fields than the defined column count cannot be mapped. It gets error
        ' type 9 through slot 92 and a message with the actual count, for example "全体長(3)" for the
        ' line a,b,c.
        If strField.Length < gintMaxColumn Then
            FncCSV_Data_Set(intLine, 92, "9")
            FncCSV_Data_Set(intLine, 91, "全体長(" & strField.Length & ")")
            FncCSV_Data_処理 = False
        Else
            '明細クリア
            With gudtURTZ(intLine)
                ' Header values held in globals seed each row, so every detail row takes the same
                ' date, store and register. The slip date is set to the processing date.
                .mintSDATE = gintSdateH
                .mintTENPO = gintTenpoH
                .mintREGNO = gintRegnoH
                .mintKUBN = 1
                .mintDDATE = gintSdateH
                .mintGYO = 1
                .mlngKYAKU = 0

            End With  'URTZ

            '項目ＭＯＶＥ
            '項目数ＬＯＯＰ

            For i = 0 To gintMaxColumn - 1

                ' Each column is matched against every definition from 2 to 150 whose flag is 1
                ' and whose 1-based column number equals i + 1. A column with no matching
                ' definition is ignored, and one column may feed several definitions.
                For intXml = 2 To 150
                    If gudt項目Data(intXml).intFlag = 1 AndAlso (gudt項目Data(intXml).intColumn = (i + 1)) Then
                        '項目チェック＆MOVE
                        If FncCSV_Data_Check_Main(intLine, intXml, Replace(strField(i), """", "")) = False Then
                            FncCSV_Data_処理 = False
                            Exit For
                        End If
                    End If
                Next intXml

                If FncCSV_Data_処理 = False Then
                    Exit For
                End If
            Next i


        End If

        'エラーが０件の場合伝票番号をセットする
        If gudtURTZ(intLine).mintERR = 0 Then
            ' Each getter updates a field on gobjCommDB, which is then read. The call must
            ' therefore come before the read, or the previous row's number would be reused.
            gobjCommDB.pfcGetUritzSEQ_999()
            gudtURTZ(intLine).mintDENP = gobjCommDB.mintUritzSEQ_999
            gobjCommDB.pfcGetUritzSEQ_888()
            gudtURTZ(intLine).mintPRSEQ = gobjCommDB.mintUritzSEQ_888
            gudtURTZ(intLine).mintLine = 999
            gudtURTZ(intLine).mintTAXKUBN = 1
            ' Product data is fetched before the amount calculation runs, because that calculation
            ' uses the row's cost fields.
            subSyohn_Data_GET(intLine)
            subDKINUKIN_SYORI(intLine)

            gintOK_Co = gintOK_Co + 1 'OK件数
        Else
            gintNG_Co = gintNG_Co + 1
        End If

    End Function
#End Region

#Region "FncCSV_Data_Check_Main"
    ''' <summary>
    ''' Applies the rules of definition intXml in a fixed order: empty, then numeric, then zero,
    ''' then length. Each failure writes error type 1 into slot 90 and appends the item name with a
    ''' suffix that matches the legend in the report header: (Nu), (N), (Z) or (B).
    ''' </summary>
    Private Function FncCSV_Data_Check_Main(ByVal intLine As Integer, ByVal intXml As Integer, ByVal strData As String) As Boolean

        FncCSV_Data_Check_Main = True

        Dim strMsg As String
        Dim intByte As Integer
        Dim intNumeric As Integer
        Dim intZero As Integer
        Dim intNULL As Integer

        '項目チェックルーティン
        strMsg = Trim(gudt項目Data(intXml).strName)
        intNumeric = gudt項目Data(intXml).intNumeric
        intZero = gudt項目Data(intXml).intZero
        intByte = gudt項目Data(intXml).intByte
        intNULL = gudt項目Data(intXml).intNull
        ' In VB an empty string compares equal to Nothing, so an empty field takes this branch.
        ' When empty values are allowed, a text column gets a space and a numeric column gets "0".
        If strData = Nothing Then
            If intNULL = 0 Then
                If intNumeric = 0 Then
                    strData = " "
                Else
                    strData = "0"
                End If
            Else
                FncCSV_Data_Set(intLine, 90, "1")
                FncCSV_Data_Set(intLine, 91, strMsg & "(Nu)")
            End If
        ElseIf FncNumeric_check(strData, intNumeric) Then 'NUMERIC CHECK
            If FncZero_check(strData, intZero, intNumeric) Then 'ZERO CHECK
                If FncByte_check(strData, intByte, intNumeric) Then 'BYTE CHECK
                    FncCSV_Data_Set(intLine, intXml, strData)
                Else
                    FncCSV_Data_Set(intLine, 90, "1")
                    FncCSV_Data_Set(intLine, 91, strMsg & "(B)")
                End If
            Else
                FncCSV_Data_Set(intLine, 90, "1")
                FncCSV_Data_Set(intLine, 91, strMsg & "(Z)")
            End If
        Else
            FncCSV_Data_Set(intLine, 90, "1")
            FncCSV_Data_Set(intLine, 91, strMsg & "(N)")
        End If

    End Function

    ''' <summary>
    ''' NUMERIC CHECK
    ''' </summary>
    Private Function FncNumeric_check(ByVal strData As String, ByVal intNumeric As Integer) As Boolean

        FncNumeric_check = True

        ' Only columns flagged numeric are tested. Text columns always pass.
        If intNumeric = 1 Then
            If IsNumeric(strData) = False Then
                FncNumeric_check = False
            End If
        End If
    End Function

    ''' <summary>
    ''' ZERO CHECK
    ''' </summary>
    Private Function FncZero_check(ByVal strData As String, ByVal intZero As Integer, ByVal intNumeric As Integer) As Boolean

        FncZero_check = True

        If intNumeric = 1 AndAlso intZero = 1 Then
            ' CLng rounds half to even, so "0.4" and "0.5" both become 0 and fail the zero check,
            ' while "1.5" becomes 2 and passes.
            If CLng(strData) = 0 Then
                FncZero_check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' BYTE CHECK
    ''' </summary>
    Private Function FncByte_check(ByVal strData As String, ByVal intByte As Integer, ByVal intnumeric As Integer) As Boolean

        FncByte_check = True


        'DBCSを考慮
        Dim intUnicodeByteCount As Integer
        Dim lngMax As Long

        ' For text columns the limit is a byte count in Shift_JIS, where full-width characters
        ' take two bytes. For example, "ＡＢ" counts as 4 bytes, so it fails a limit of 3.
        If intnumeric = 0 Then


            '変換対象の文字列のバイト数を取得します
            intUnicodeByteCount = Encoding.GetEncoding("Shift_JIS").GetByteCount(strData)

            If intUnicodeByteCount > intByte Then
                FncByte_check = False
            End If
        Else

            ' For numeric columns the limit is a digit count. For example, 4 gives a maximum of
            ' 9999, so "12345" fails. Only the upper bound is tested, so negative values pass.
            lngMax = Math.Pow(10, intByte) - 1

            If CLng(strData) > lngMax Then
                FncByte_check = False
            End If

        End If
    End Function

    ''' <summary>
    ''' Stores one checked value, or one error item, on the row. Error messages are appended with a
    ''' leading comma, so a first failure on an empty message gives ",数量(N)".
    ''' </summary>
    Private Function FncCSV_Data_Set(ByVal intLine As Integer, ByVal intXml As Integer, ByVal strData As String) As Boolean
        Dim strName As String

        FncCSV_Data_Set = True
        strName = ""

        ' Indexes 90 and above are message slots with no column definition, so no name is
        ' read for them.
        If intXml < 90 Then
            strName = Trim(gudt項目Data(intXml).strName)
        End If

        With gudtURTZ(intLine)

            ' Only the EOS code, quantity and the two sales amounts are stored on the row; 90 to 92
            ' carry a bad field's error type and message.
            Select Case intXml

                ' The EOS code is turned into a JAN through the EOS table, and 0 means no match. A
                ' found JAN must also exist in the product table, or the row gets gintERRType and
                ' the name with the JAN appended.
                Case 18 'EOSCD
                    .mlngJAN = FncEOSCD_CHECK(CLng(Trim(strData)))
                    If .mlngJAN = 0 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & "EOSCD " & "(" & Trim(strData) & ")"
                    Else
                        'JAN→ＪＡＮマスタCHECK
                        'JANマスタチェック
                        If FncSYOHN_CHECK(.mlngJAN) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strName & "(" & .mlngJAN & ")"
                        End If
                    End If

                Case 23 '数量
                    .mdecKOSU = CDec(Trim(strData))

                Case 34 '売上金額
                    .mdecURKEI = CDec(Trim(strData))

                ' The tax-included sales amount is also copied into mdecKEI3.
                Case 35 '売上金額Ｓ
                    .mdecURKEIS = CDec(Trim(strData))
                    .mdecKEI3 = .mdecURKEIS

                ' Slots 90 and 92 overwrite the error type and do not accumulate it, so the row
                ' keeps the type of its most recent failure.
                Case 90, 92 'エラー区分
                    .mintERR = CInt(strData)

                Case 91 'エラー内容
                    .mstrErr = .mstrErr & "," & strData

            End Select

        End With

    End Function

    ''' <summary>
    ''' Derives the row's cost totals and unit prices from its quantity and amounts. It is called
    ''' only for rows without errors, after the product data has been fetched.
    ''' </summary>
    Private Sub subDKINUKIN_SYORI(ByVal intline As Integer)

        '-- データに行があった場合の処理 -----------------------------------
        '単価を求める
        Dim decSURYO As Decimal
        Dim decKINGK As Decimal

        With gudtURTZ(intline)


            '=============================================
            '単価・原価・売価の計算
            '           　　　　　　　　　　　　(04.10.12)
            '          　　金額未入力の場合

            '集計金額を行金額にセットする

            .mdecDKEI = .mdecDKIN * .mdecKOSU   '原価金額
            .mdecDKEIS = .mdecDKINS * .mdecKOSU  '原価金額 ＳＣ

            .mdecUKEI = .mdecURKEI   '売価金額
            .mdecUKEIS = .mdecURKEIS   '売価金額 ＳＣ

            ' A zero or negative amount or quantity gives a unit price of 0. This also avoids a
            ' division by zero.
            decKINGK = .mdecURKEI
            decSURYO = .mdecKOSU
            If decKINGK <= 0 Or decSURYO <= 0 Then
                .mdecURKIN = 0
            Else
                ' Int truncates to the whole unit below, so an amount of 1000 for 3 pieces gives
                ' 333.
                .mdecURKIN = Int(decKINGK / decSURYO)    '売単価
            End If


            decKINGK = .mdecURKEIS
            decSURYO = .mdecKOSU
            If decKINGK <= 0 Or decSURYO <= 0 Then
                .mdecURKINS = 0
            Else
                .mdecURKINS = Int(decKINGK / decSURYO)    '売単価
            End If

            ' The unit selling prices are set equal to the computed unit sales prices, for both
            ' the tax-excluded and the tax-included value.
            .mdecUKIN = .mdecURKIN
            .mdecUKINS = .mdecURKINS


        End With  'URTZ

    End Sub

    ''' <summary>
    ''' Looks up the EOS code in gdtbEOSCD by a two-part key and returns its JAN, or 0 when no row
    ''' matches. The table's primary key must be these two columns in this order, or Find fails.
    ''' </summary>
    Private Function FncEOSCD_CHECK(ByVal lngEOSCD As Long) As Long

        FncEOSCD_CHECK = 0

        Dim intKEY1 As Integer
        Dim objValue(1) As Object
        Dim objRow As DataRow

        ' The first key part is the code divided by 1000 with the remainder dropped, for example
        ' 4901234 gives 4901.
        intKEY1 = Int(lngEOSCD / 1000)

        objValue(0) = intKEY1
        objValue(1) = lngEOSCD

        objRow = gdtbEOSCD.Rows.Find(objValue)

        If objRow Is Nothing Then
            FncEOSCD_CHECK = 0
        Else
            FncEOSCD_CHECK = objRow("JAN")
        End If

    End Function

    ''' <summary>
    ''' Returns True only when gdtbSYOHN has a row whose single-column primary key equals the JAN.
    ''' </summary>
    Private Function FncSYOHN_CHECK(ByVal lngJAN As Long) As Boolean
        FncSYOHN_CHECK = True

        Dim objValue(0) As Object
        Dim objRow As DataRow

        objValue(0) = lngJAN

        objRow = gdtbSYOHN.Rows.Find(objValue)

        If objRow Is Nothing Then
            FncSYOHN_CHECK = False
        End If


    End Function

#End Region

#Region "ＸＭＬ 定義情報を読込む"
    ''' <summary>
    ''' Resolves the definition file path, then loads it and fills gudt項目Data. If the file is
    ''' missing, it writes a default file first. If deserialization or loading fails, it shows
    ''' message 90 when one is defined and closes the form.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        '帳票設定情報取得() -----------------------------------------------------------------
        With gobjCommDB
            Select Case .gintSYS_TYPE
                ' With system type 1, the system folder is preferred and the application path is
                ' used only when the file is not found there. Other types always use the
                ' application path.
                Case 1 'システムフォルダ
                    mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                    If File.Exists(mstrXml画面定義_File) = False Then
                        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                    End If
                Case Else
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End Select
        End With

        '画面定義が作成されている時
        Dim objSR As StreamReader

        If File.Exists(mstrXml画面定義_File) = True Then
            objSR = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                'XMLファイルの読み取り
                mXml画面定義 = CType(serializer.Deserialize(objSR), XmlData)
                objSR.Close()

                'XMLデータを項目設定する
                Call subXml_to_項目Data()

            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                objSR.Close()
                'XMLファイルに失敗した場合は、プログラム終了
                Close()
            End Try
        Else
            'XMLファイルが全く無い場合
            Call subXML_NoFile()
            ' After the defaults are written, the definitions are loaded from the in-memory
            ' object, so the first run behaves as if the file had been read.
            Call subXml_to_項目Data()
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Builds the default definition for every field and serializes it to mstrXml画面定義_File, which
    ''' the read routine must have set first. Each string lists comma-separated values in the order
    ''' given by the labels in Xml名称: Dummy, name, Flag, col, Check, Num, Zero, Byte, NULL.
    ''' </summary>
    Private Sub subXML_NoFile()
        mXml画面定義.Xml名称 = "Dummy,     売掛売上ＣＳＶ取込処理,Flag,col,Check,Num,Zero,Byte,NULL,"
        mXml画面定義.Xmlタイトル = "Dummy, 売掛売上ＣＳＶ取込処理,0000,014,00000,000,0000,0000,0,"
        mXml画面定義.Xml種別 = "Dummy,                 売上データ,0000,000,00000,000,0000,0000,0,"
        mXml画面定義.Xmlヘダー = "Dummy,                         ,0000,000,00000,000,0000,0000,0,"

        mXml画面定義.Xml処理日付 = "Dummy,            　 処理日付,0000,000,00000,001,0001,0008,1,"
        mXml画面定義.Xml店舗 = "Dummy,              　　　　 店舗,0000,000,00000,001,0001,0005,1,"
        mXml画面定義.Xmlレジ = "Dummy,              　       レジ,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xml区分 = "Dummy,              　　　　 区分,0000,000,00000,001,0000,0001,1,"
        mXml画面定義.Xml履歴 = "Dummy,              　　　　 履歴,0000,000,00000,001,0000,0013,0,"
        mXml画面定義.Xmlカード = "Dummy,              　　 カード,0000,000,00000,001,0000,0013,0,"
        mXml画面定義.Xml伝票日付 = "Dummy,            　 伝票日付,0000,000,00000,001,0001,0008,1,"
        mXml画面定義.Xml伝票番号 = "Dummy,               伝票番号,0000,000,00000,001,0000,0008,0,"
        mXml画面定義.Xml行番号 = "Dummy,              　　 行番号,0000,000,00000,001,0000,0003,0,"
        mXml画面定義.Xml担当者 = "Dummy,              　　 担当者,0000,000,00000,001,0001,0013,1,"
        mXml画面定義.Xml仕入先 = "Dummy,                   仕入先,0000,000,00000,001,0001,0006,1,"
        mXml画面定義.Xmlメーカー = "Dummy,               メーカー,0000,000,00000,001,0001,0009,1,"
        mXml画面定義.Xml部門 = "Dummy,              　　　　 部門,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xml部門客数 = "Dummy,               部門客数,0000,000,00000,001,0001,0006,0,"
        mXml画面定義.Xml商品 = "Dummy,              　　　　 商品,0001,002,00001,000,0000,0013,0,"
        mXml画面定義.Xmlミックス = "Dummy,               ミックス,0000,000,00000,001,0000,0013,0,"
        mXml画面定義.Xml委託 = "Dummy,              　　　　 委託,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml特売 = "Dummy,              　　　　 特売,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml税区分 = "Dummy,          　　　　 税区分,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml数量 = "Dummy,              　　　　 数量,0001,006,00000,001,0001,0010,1,"
        mXml画面定義.Xml原価 = "Dummy,              　　 原価税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml原価S = "Dummy,              　  原価税込,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売価 = "Dummy,              　　 売価税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売価S = "Dummy,              　  売価税込,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売上売価 = "Dummy,           売上売価税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売上売価S = "Dummy,          売上売価税込,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml原価合計 = "Dummy,           原価合計税抜,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml原価合計S = "Dummy,          原価合計税込,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml売価合計 = "Dummy,           売価合計税抜,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml売価合計S = "Dummy,          売価合計税込,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml売上売価合計 = "Dummy,   売上売価合計税抜,0001,005,00000,001,0000,0009,0,"
        mXml画面定義.Xml売上売価合計S = "Dummy,  売上売価合計税込,0001,004,00000,001,0000,0009,0,"
        mXml画面定義.Xml値引区分 = "Dummy,               値引区分,0000,000,00000,001,0000,0002,0,"
        mXml画面定義.Xml値引 = "Dummy,              　　 値引税抜,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml値引S = "Dummy,             　　 値引税込,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml小計按分 = "Dummy,               小計按分,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xmlミックス按分 = "Dummy,       ミックス按分,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml税金按分 = "Dummy,               税金按分,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml客層 = "Dummy,                       客層,0000,000,00000,001,0000,0003,0,"
        mXml画面定義.Xml客層1 = "Dummy,                    客層１,0000,000,00000,001,0000,0003,0,"
        mXml画面定義.Xml売上時刻 = "Dummy,               売上時刻,0000,000,00000,001,0000,0006,0,"
        mXml画面定義.Xml在庫更新 = "Dummy,               在庫更新,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml品番 = "Dummy,              　　　　 品番,0000,000,00000,000,0000,0015,0,"
        mXml画面定義.Xmlカラー = "Dummy,              　　 カラー,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xmlサイズ = "Dummy,               　　サイズ,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xml季節 = "Dummy,              　　　　 季節,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xmlカラー名称 = "Dummy,           カラー名称,0000,000,00000,000,0000,0010,0,"
        mXml画面定義.Xmlサイズ名称 = "Dummy,           サイズ名称,0000,000,00000,000,0000,0010,0,"
        mXml画面定義.XmlDummy = "Dummy,                     Dummy,0000,000,00000,000,0000,0010,0,"

        mXml画面定義.Xml計1 = "Dummy,              　　 　　 計１,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計2 = "Dummy,              　　 　　 計２,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計3 = "Dummy,              　　 　　 計３,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計4 = "Dummy,              　　 　　 計４,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計5 = "Dummy,              　　 　　 計５,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計6 = "Dummy,              　　 　　 計６,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計7 = "Dummy,              　　 　　 計７,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計8 = "Dummy,              　　 　　 計８,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計9 = "Dummy,              　　 　　 計９,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.Xml計10 = "Dummy,            　　　   計１０,0000,000,00000,001,0000,0010,1,"
        mXml画面定義.XmlCREDIT_No = "Dummy,            クレジット会社,0000,000,00000,001,0000,0006,1,"
        mXml画面定義.XmlCREDIT_KAI = "Dummy,            クレジット回数,0000,000,00000,001,0000,0006,1,"

        mXml画面定義.Xml店舗初期 = "Dummy,              　　　　     店舗*:,0001,003,00000,000,0000,0000,0,"
        mXml画面定義.Xmlレジ初期 = "Dummy,              　       レジ番号 :,0901,000,00000,000,0000,0000,0,"
        mXml画面定義.Xml対象日付 = "Dummy,              　　　　 処理日付 :,0000,999,00000,000,0000,0000,0,"
        mXml画面定義.Xml明細開始 = "Dummy,              　　　　 明細開始 :,0012,000,00000,000,0000,0000,0,"

        mXml画面定義.Xml読込ファイル = "c:\Mate\READ_FILE,URIAGE.CSV,0000,000,00000,000,0000,0000,0000,"
        mXml画面定義.Xml正常ファイル = "c:\Mate\READ_OK_FILE,OK_売上File,0030,000,00000,000,0000,0000,0000,"
        mXml画面定義.Xmlエラーファイル = "c:\Mate\READ_NG_FILE,NG_売上File,0000,000,00000,000,0000,0000,0000,"
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,エラー内容 (Nu)=NULL(N)=Numeric(Z)=Zero(B)=Byte(??)=MFCheck,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        'XMLファイル作成（シリアライズ）  ----+++++++++++++++++++++++++++++++++++++++++++++++
        Dim strFile As String : strFile = mstrXml画面定義_File
        ' The file is written as Shift_JIS, the same encoding the read routine uses, so a later
        ' run can read back the Japanese names.
        Dim enc As System.Text.Encoding : enc = Shift_JIS
        '書込み先ファイルを開く(引数に「False」を指定し上書き)
        Dim objSW As New StreamWriter(strFile, False, enc)
        '保存
        serializer.Serialize(objSW, mXml画面定義)
        '閉じる
        objSW.Close()
        '----------------------------------------------------------------------

    End Sub

End Class
