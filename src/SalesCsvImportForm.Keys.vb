' Sets up and drives the sales CSV import screen. When the form is shown, it reads the screen
' definition, builds the read, OK and NG file paths, and fills the header and function-key panels.
' It then confirms a positive operator number, and in auto-run mode it reads, executes, logs and
' closes. Key presses go to CntFP, which raises cntFkey_Down with a key number; that handler
' reads, deletes, prints, exports or opens the definition, settings and search dialogs.
' Function-key enablement lives in the Fkey array and reaches the panel only through
' subFkey_Function. On close, operator and last-path settings go into Xml初期設定 before psb共通終了, and
' the shared globals are released.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Xml.Serialization


Partial Public Class SalesCsvImportForm
    Inherits Form

    ''' <summary>
    ''' Order matters here: subXml_画面定義_Read must run before the paths are built, because they come
    ''' from gudt項目Data entries 201 to 203. The panels must be initialised before their slots are
    ''' filled.
    ''' </summary>
    Private Sub FrmH0596OH_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        Dim intWk As Integer

        ' 0 To 80 is inclusive, so 81 flags are cleared.
        For intWk = 0 To 80
            gobjSyohn.mbln有効(intWk) = False
        Next

        mstrCommand = Command() '@ 2004.03.23

        '----- Xml ﾃﾞｰﾀ処理 -----
        Call subXml_画面定義_Read()
        ' strDummy is used as the folder and strName as the file name. The read path gets no
        ' extension added, while the OK and NG paths get ".csv".
        gstrReadFile = gudt項目Data(201).strDummy & "\" & gudt項目Data(201).strName
        ' Format$ with "yyyyMMdd" adds an eight-digit date, so each day writes its own OK file.
        ' The NG file name has no date, so the same name is used on every run.
        gstrOKFile = gudt項目Data(202).strDummy & "\" & gudt項目Data(202).strName & "_" & Format$(Now, "yyyyMMdd") & ".csv"
        gstrNGFile = gudt項目Data(203).strDummy & "\" & gudt項目Data(203).strName & ".csv"

        ' Init runs before any mcntHP_NAME or mcntFP slot is set.
        CntHP.mcntHP_Init()
        CntFP.mcntFP_Init()

        Me.Text = Space(1)
        '----- S ﾍｯﾀﾞｰ情報 -------------------------------
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        CntHP.mcntHP_NAME(1) = gstrPGMID
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        ' "####0" writes no leading zeros, so store 7 shows as "7" and 0 shows as "0".
        CntHP.mcntHP_NAME(4) = Format$(gintIni店舗, "####0")
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format$(gintIni端末, "####0")

        CntHP.mcntHP_NAME(7) = "担当者:"
        ' Slot 8 is read back with CLng in the operator loop below, so it must always hold digits.
        CntHP.mcntHP_NAME(8) = Format$(glngIni担当者, "####0")

        CntHP.mcntHP_Disp()
        '----- E ﾍｯﾀﾞｰ情報 -------------------------------
        '-------------------------------------------------------------------
        '  機能： Ｆｋeyの機能設定及び表示
        '-------------------------------------------------------------------
        '----- S Ｆｋｅｙ情報 -----

        CntFP.mcntFPintF_FUNC(0) = True
        ' Each slot pairs a label (L_NAME), a caption (B_NAME) and colours, and intF_FUNC says
        ' whether the key starts enabled.
        CntFP.mcntFPintF_FUNC(1) = True : CntFP.mcntFPstrL_NAME(1) = "F1" : CntFP.mcntFPstrB_NAME(1) = "終了" : CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black
        CntFP.mcntFPintF_FUNC(3) = True : CntFP.mcntFPstrL_NAME(3) = "F3" : CntFP.mcntFPstrB_NAME(3) = "中止" : CntFP.mcntFPcolBColor(3) = Color.LightPink
        CntFP.mcntFPcolFColor(3) = Color.Red
        CntFP.mcntFPintF_FUNC(4) = True : CntFP.mcntFPstrL_NAME(4) = "F4" : CntFP.mcntFPstrB_NAME(4) = "削除" : CntFP.mcntFPcolBColor(4) = Color.White
        CntFP.mcntFPcolFColor(4) = Color.Orange
        CntFP.mcntFPintF_FUNC(5) = True : CntFP.mcntFPstrL_NAME(5) = "F5" : CntFP.mcntFPstrB_NAME(5) = "ｴﾗｰ表示" : CntFP.mcntFPcolBColor(5) = gcolBフリー
        CntFP.mcntFPcolFColor(5) = gcolFフリー
        CntFP.mcntFPintF_FUNC(6) = True : CntFP.mcntFPstrL_NAME(6) = "F6" : CntFP.mcntFPstrB_NAME(6) = "ｴﾗｰ印字" : CntFP.mcntFPcolBColor(6) = gcolB新規
        CntFP.mcntFPcolFColor(6) = gcolF新規
        CntFP.mcntFPintF_FUNC(7) = True : CntFP.mcntFPstrL_NAME(7) = "F7" : CntFP.mcntFPstrB_NAME(7) = "ｴﾗｰＰＤＦ" : CntFP.mcntFPcolBColor(7) = gcolB変更
        CntFP.mcntFPcolFColor(7) = gcolF変更
        CntFP.mcntFPintF_FUNC(8) = True : CntFP.mcntFPstrL_NAME(8) = "F8" : CntFP.mcntFPstrB_NAME(8) = "ｴﾗｰCSV" : CntFP.mcntFPcolBColor(8) = gcolB削除
        CntFP.mcntFPcolFColor(8) = gcolF削除
        CntFP.mcntFPintF_FUNC(9) = True : CntFP.mcntFPstrL_NAME(9) = "F9" : CntFP.mcntFPstrB_NAME(9) = "定義確認" : CntFP.mcntFPcolBColor(9) = gcolB印字
        CntFP.mcntFPcolFColor(9) = gcolF印字
        CntFP.mcntFPintF_FUNC(10) = True : CntFP.mcntFPstrL_NAME(10) = "F10" : CntFP.mcntFPstrB_NAME(10) = "読込" : CntFP.mcntFPcolBColor(10) = Color.LightGray
        CntFP.mcntFPcolFColor(10) = Color.Black
        ' F11 search starts disabled even though cntFkey_Down has a case 11 for it.
        CntFP.mcntFPintF_FUNC(11) = False : CntFP.mcntFPstrL_NAME(11) = "F11" : CntFP.mcntFPstrB_NAME(11) = "検索" : CntFP.mcntFPcolBColor(11) = Color.LightGray
        CntFP.mcntFPcolFColor(11) = Color.Black
        CntFP.mcntFPintF_FUNC(12) = True
        CntFP.mcntFPstrL_NAME(12) = "F12" : CntFP.mcntFPstrB_NAME(12) = "実行" : CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = Color.DarkGreen
        CntFP.mcntFPintF_FUNC(13) = True
        ' Slots 13, 17 and 21 are labelled "F1 ", "F5 " and "F9 ", each 12 above the plain key.
        ' cntsubFP_Disp(2), shown while Shift is held, is the mode that displays them.
        CntFP.mcntFPstrL_NAME(13) = "F1 " : CntFP.mcntFPstrB_NAME(13) = "担当者" : CntFP.mcntFPcolBColor(13) = Color.LightGray
        CntFP.mcntFPcolFColor(13) = Color.Black

        CntFP.mcntFPintF_FUNC(21) = True
        CntFP.mcntFPstrL_NAME(21) = "F9 " : CntFP.mcntFPstrB_NAME(21) = "定義変更" : CntFP.mcntFPcolBColor(21) = Color.LightPink
        CntFP.mcntFPcolFColor(21) = Color.Red

        CntFP.mcntFPintF_FUNC(17) = True
        CntFP.mcntFPstrL_NAME(17) = "F5 " : CntFP.mcntFPstrB_NAME(17) = "設定" : CntFP.mcntFPcolBColor(17) = Color.LightGray
        CntFP.mcntFPcolFColor(17) = Color.Black

        ' Snapshots the starting enabled state of keys 1 to 24 into Fkey. Every later change edits
        ' Fkey and then copies it back with subFkey_Function. Slot 0 is not part of this copy.
        For intWk = 1 To 24
            Fkey(intWk) = CntFP.mcntFPintF_FUNC(intWk)
        Next

        '----- E Ｆｋey情報 -----
        CntFP.cntsubFP_Disp(1)

        ' Clears the screen first, then deletes from the OK folder.
        Call sub画面初期化()

        'フォルダクリア
        Call SubOK_File_Delete()

        ' subTANTO_Get skips its check whenever mblnChk_Cancel is True, so it must be False before
        ' the first call.
        mblnChk_Cancel = False

        '// 担当者ﾁｪｯｸ
        Call subTANTO_Get(False)
        ' subTANTO_Get writes the number back as "00000" only on success, so slot 8 is reformatted
        ' here from the stored global.
        CntHP.mcntHP_NAME(8) = Format$(glngIni担当者, "####0")
        ' Repeats the check until slot 8 holds a positive number. With an unregistered operator,
        ' subTANTO_Get opens the item-0 search. A case-14 pick there writes slot 8 and validates
        ' again. CLng throws if the slot is not numeric.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            Call subTANTO_Get(False)
        Loop

        CntHP.mcntHP_Disp()

        ' Auto run fills the same four header globals as F10, then executes only if the read
        ' returned True. Failures go to the error log, with no dialog.
        If gblnAutoRun = True Then
            gobjCommDB.psbログ出力("自動実行開始しました。")

            gintTenpoH = txtTENPO.Text
            gintRegnoH = txtREGNO.Text
            gintSdateH = Replace(txtSDATE.Text, "/", "")
            gintMeisaiH = txtMeisai.Text

            If FncCSV読込処理() = True Then
                If Fnc実行処理() = False Then
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "実行処理失敗しました。", Nothing)
                End If
            Else
                gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "読込処理失敗しました。", Nothing)
            End If

            gobjCommDB.psbログ出力("自動実行終了しました。")

            'フォームのクローズ＋システム終了
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Pushes Fkey 1 to 24 into the panel and redraws it in mode 1. Any change to Fkey takes effect
    ''' only after this call.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim intWk As Integer

        For intWk = 1 To 24
            CntFP.mcntFPintF_FUNC(intWk) = Fkey(intWk)
        Next

        CntFP.cntsubFP_Disp(1)

    End Sub

    Private Sub subTextBox_Leave(sender As Object, e As EventArgs)
        '///// アクティブコントロールを記憶
        mconCONTROL = Me.ActiveControl

    End Sub

    ''' <summary>
    ''' Shift switches the panel to mode 2, and KeyUp switches it back to mode 1.
    ''' </summary>
    Private Sub FrmH0596OH_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.ShiftKey Then

            CntFP.cntsubFP_Disp(2)

        ElseIf (e.KeyCode >= Keys.F1) And (e.KeyCode <= Keys.F24) Then

            ' Keys.F1 is 112, so subtracting 111 gives 1 for F1, 12 for F12 and 24 for F24.
            ' cntFkey_Down_Chk is then given that slot number.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)

        ElseIf e.KeyCode = Keys.Home Then

            ' ﾌｫｰｶｽのあるControlNo取得
            Dim intTabIndex As Integer = Me.ActiveControl.Tag

            ' The active control's Tag is converted to an index into gudt項目Data. A Tag of Nothing
            ' becomes 0.
            Call subHome_Key_Down(intTabIndex)

        End If

    End Sub

    Private Sub subFocus実行(intTabIndex As Integer)

    End Sub


    Private Sub FrmH0596OH_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If
        ' Marks every KeyUp as handled, not only Shift.
        e.Handled = True  '----- 2002.10.02

    End Sub

    Private Sub CntFP_cntFkey_Mouse(e As Boolean, intI As Integer) Handles CntFP.cntFkey_Mouse

    End Sub

    ''' <summary>
    ''' e is the slot number from the panel, 1 to 24. Each case below either resets the screen or
    ''' redraws the panel as needed.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(e As Integer) Handles CntFP.cntFkey_Down

        Select Case e
            Case 1 '// F1:終了

                Me.Close()

            Case 3 '// F3:中止

                Call sub画面初期化()

            Case 4 '// F4:削除

                ' These text boxes are read into numeric globals with Val, so a blank field gives
                ' 0. The date keeps only its digits once the slashes are removed.
                gintTenpoH = Val(txtTENPO.Text)
                gintRegnoH = Val(txtREGNO.Text)
                gintSdateH = Val(Replace(txtSDATE.Text, "/", ""))
                gintMeisaiH = Val(txtMeisai.Text)

                ' SubDelete_Syori works from the four globals just filled, and the screen is reset
                ' afterwards for the next entry.
                Call SubDelete_Syori()

                '//次の処理に行く
                Call sub画面初期化()

            Case 5 ' Ｆ5処理：帳票設定　削除　フリー

                Dim objRptPrint As New mFrmRptPrint()
                ' 実行処理
                gintPrintType = 1
                objRptPrint.ShowDialog()
                objRptPrint = Nothing

            Case 6 ' Ｆ6処理：帳票設定　新規　印字
                Dim objRptPrint As New mFrmRptPrint()
                ' 実行処理
                gintPrintType = 2

                With gobjCommDB
                    ' mstrMsg_1 is replaced only when FncGET_MSG returns True; otherwise the
                    ' previous message is shown again.
                    If .FncGET_MSG(24, 24) = True Then '// ただ今印刷中です。
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
                ' Refresh paints the "printing" message before the modal dialog blocks this
                ' thread.
                CntFP.Refresh()
                objRptPrint.ShowDialog()
                objRptPrint = Nothing
                With gobjCommDB
                    If .FncGET_MSG(25, 25) = True Then '// 処理が終了しました。
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case 7 ' Ｆ7:ファイル処理 & 帳票設定 & VIEWER表示 

                Dim intRet As Integer
                Dim objRptPrint As New mFrmRptPrint()

                With gobjCommDB
                    If .FncGET_MSG(28, 28) = True Then '// ただ今プレビュー表示中...
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

                ' The preview dialog opens only when subPDFFile_Out returns 0. Otherwise nothing
                ' else runs, and the preview message stays on the panel.
                intRet = subPDFFile_Out()
                If intRet = 0 Then
                    ' 実行処理
                    gintPrintType = 3

                    objRptPrint.ShowDialog()
                    objRptPrint = Nothing

                End If


            Case 8 ' F8:ＣＳＶ書出処理

                Call subＣＳＶ書出処理()

            Case 9 ' Ｆ9処理：定義参照処理（別WINDOW' 
                Dim objFrmH0596OH_変更 As New FrmH0596OH_変更()

                ' Opens the definition form read-only. No definition values are copied into it
                ' first, unlike case 21.
                objFrmH0596OH_変更.gblnRead_only = True
                objFrmH0596OH_変更.ShowDialog()
                objFrmH0596OH_変更 = Nothing
                CntFP.cntsubFP_Disp(1)

            Case 11 'F11:検索処理

                ' On failure the screen is reset. On success the chosen file replaces the read
                ' path built when the form was shown.
                If FncCSV検索処理() = False Then
                    Call sub画面初期化()
                Else
                    txtRead_File.Text = gstrCSV_File_Name
                    gstrReadFile = gstrCSV_File_Name
                End If

            Case 10 ' Ｆ10:読込処理
                gintTenpoH = Val(txtTENPO.Text)
                gintRegnoH = Val(txtREGNO.Text)
                gintSdateH = Val(Replace(txtSDATE.Text, "/", ""))
                gintMeisaiH = Val(txtMeisai.Text)

                ' Delete is switched off and pushed to the panel before reading starts.
                Fkey(4) = False '削除

                Call subFkey_Function()

                ' A failed read resets the whole screen. A successful one shows the three counters
                ' and sets the keys for the next step.
                If FncCSV読込処理() = False Then

                    Call sub画面初期化()

                Else
                    OkCountLabel.Text = Format$(gintOK_Co, "#0")
                    lblOKNG_Co.Text = Format$(gintOKNG_Co, "#0")
                    NgCountLabel.Text = Format$(gintNG_Co, "#0")

                    Fkey(1) = True '終了
                    Fkey(3) = False '中止
                    ' Error keys 5 to 8 turn on when any OKNG or NG rows exist. For example, with
                    ' OK 10, OKNG 0 and NG 3 they are enabled, and with NG 0 and OKNG 0 they are
                    ' not.
                    If gintOKNG_Co + gintNG_Co = 0 Then
                        Fkey(5) = False 'ｴﾗｰ表示
                        Fkey(6) = False 'エラー印字
                        Fkey(7) = False 'エラーＰＤＦ
                        Fkey(8) = False 'エラーCSV
                    Else
                        Fkey(5) = True 'ｴﾗｰ表示
                        Fkey(6) = True 'エラー印字
                        Fkey(7) = True 'エラーＰＤＦ
                        Fkey(8) = True 'エラーCSV
                    End If
                    Fkey(10) = False '読込
                    Fkey(9) = False '定義確認
                    Fkey(11) = False '検索

                    ' Execute is allowed when OK plus OKNG is above zero. For example, OK 0, OKNG
                    ' 0 and NG 5 leaves only the error keys and F1 usable.
                    If gintOK_Co + gintOKNG_Co = 0 Then
                        Fkey(12) = False '実行
                    Else
                        Fkey(12) = True '実行
                    End If

                    ' Operator, definition and settings keys stay off after a read, so these
                    ' inputs cannot change before execute or reset.
                    Fkey(13) = False '担当者

                    Fkey(21) = False '定義
                    Fkey(17) = False '設定

                    Call subFkey_Function()

                    ' Moves focus to the execute key so it is the next action.
                    CntFP.cntsubFP_Focus(12)
                End If

            Case 12 ' Ｆ12:実行処理
                ' 実行
                Call Fnc実行処理()

            Case 13 'F1:担当者
                ' Setting the flag makes the search path run without a pending operator check.
                ' subHome_Key_Down(0) then uses item 0's master number.
                mblnChk_Cancel = True

                '// データディスプレイ
                Call subHome_Key_Down(0)

            Case 17 'F5:設定
                Dim objFrmH0596OH_設定 As New FrmH0596OH_設定()

                objFrmH0596OH_設定.ShowDialog()
                objFrmH0596OH_設定 = Nothing

                CntFP.cntsubFP_Disp(1)

            Case 21 'F9:定義

                Dim objFrmH0596OH_変更 As New FrmH0596OH_変更()

                ' Copies every definition field into the editor before it opens in edit mode. A
                ' field added to the definition must also be copied here, or the editor will not
                ' get this form's value.
                objFrmH0596OH_変更.mXml画面定義.Xml名称 = Me.mXml画面定義.Xml名称
                objFrmH0596OH_変更.mXml画面定義.Xmlタイトル = Me.mXml画面定義.Xmlタイトル
                objFrmH0596OH_変更.mXml画面定義.Xml種別 = Me.mXml画面定義.Xml種別
                objFrmH0596OH_変更.mXml画面定義.Xmlヘダー = Me.mXml画面定義.Xmlヘダー
                objFrmH0596OH_変更.mXml画面定義.Xml処理日付 = Me.mXml画面定義.Xml処理日付
                objFrmH0596OH_変更.mXml画面定義.Xml店舗 = Me.mXml画面定義.Xml店舗
                objFrmH0596OH_変更.mXml画面定義.Xmlレジ = Me.mXml画面定義.Xmlレジ
                objFrmH0596OH_変更.mXml画面定義.Xml区分 = Me.mXml画面定義.Xml区分
                objFrmH0596OH_変更.mXml画面定義.Xml履歴 = Me.mXml画面定義.Xml履歴
                objFrmH0596OH_変更.mXml画面定義.Xmlカード = Me.mXml画面定義.Xmlカード
                objFrmH0596OH_変更.mXml画面定義.Xml伝票日付 = Me.mXml画面定義.Xml伝票日付
                objFrmH0596OH_変更.mXml画面定義.Xml伝票番号 = Me.mXml画面定義.Xml伝票番号
                objFrmH0596OH_変更.mXml画面定義.Xml行番号 = Me.mXml画面定義.Xml行番号
                objFrmH0596OH_変更.mXml画面定義.Xml担当者 = Me.mXml画面定義.Xml担当者
                objFrmH0596OH_変更.mXml画面定義.Xml仕入先 = Me.mXml画面定義.Xml仕入先
                objFrmH0596OH_変更.mXml画面定義.Xmlメーカー = Me.mXml画面定義.Xmlメーカー
                objFrmH0596OH_変更.mXml画面定義.Xml部門 = Me.mXml画面定義.Xml部門
                objFrmH0596OH_変更.mXml画面定義.Xml部門客数 = Me.mXml画面定義.Xml部門客数
                objFrmH0596OH_変更.mXml画面定義.Xml商品 = Me.mXml画面定義.Xml商品
                objFrmH0596OH_変更.mXml画面定義.Xmlミックス = Me.mXml画面定義.Xmlミックス
                objFrmH0596OH_変更.mXml画面定義.Xml委託 = Me.mXml画面定義.Xml委託
                objFrmH0596OH_変更.mXml画面定義.Xml特売 = Me.mXml画面定義.Xml特売
                objFrmH0596OH_変更.mXml画面定義.Xml税区分 = Me.mXml画面定義.Xml税区分
                objFrmH0596OH_変更.mXml画面定義.Xml数量 = Me.mXml画面定義.Xml数量
                objFrmH0596OH_変更.mXml画面定義.Xml原価 = Me.mXml画面定義.Xml原価
                objFrmH0596OH_変更.mXml画面定義.Xml原価S = Me.mXml画面定義.Xml原価S
                objFrmH0596OH_変更.mXml画面定義.Xml売価 = Me.mXml画面定義.Xml売価
                objFrmH0596OH_変更.mXml画面定義.Xml売価S = Me.mXml画面定義.Xml売価S
                objFrmH0596OH_変更.mXml画面定義.Xml売上売価 = Me.mXml画面定義.Xml売上売価
                objFrmH0596OH_変更.mXml画面定義.Xml売上売価S = Me.mXml画面定義.Xml売上売価S
                objFrmH0596OH_変更.mXml画面定義.Xml原価合計 = Me.mXml画面定義.Xml原価合計
                objFrmH0596OH_変更.mXml画面定義.Xml原価合計S = Me.mXml画面定義.Xml原価合計S
                objFrmH0596OH_変更.mXml画面定義.Xml売価合計 = Me.mXml画面定義.Xml売価合計
                objFrmH0596OH_変更.mXml画面定義.Xml売価合計S = Me.mXml画面定義.Xml売価合計S
                objFrmH0596OH_変更.mXml画面定義.Xml売上売価合計 = Me.mXml画面定義.Xml売上売価合計
                objFrmH0596OH_変更.mXml画面定義.Xml売上売価合計S = Me.mXml画面定義.Xml売上売価合計S
                objFrmH0596OH_変更.mXml画面定義.Xml値引区分 = Me.mXml画面定義.Xml値引区分
                objFrmH0596OH_変更.mXml画面定義.Xml値引 = Me.mXml画面定義.Xml値引
                objFrmH0596OH_変更.mXml画面定義.Xml値引S = Me.mXml画面定義.Xml値引S
                objFrmH0596OH_変更.mXml画面定義.Xml小計按分 = Me.mXml画面定義.Xml小計按分
                objFrmH0596OH_変更.mXml画面定義.Xmlミックス按分 = Me.mXml画面定義.Xmlミックス按分
                objFrmH0596OH_変更.mXml画面定義.Xml税金按分 = Me.mXml画面定義.Xml税金按分
                objFrmH0596OH_変更.mXml画面定義.Xml客層 = Me.mXml画面定義.Xml客層
                objFrmH0596OH_変更.mXml画面定義.Xml客層1 = Me.mXml画面定義.Xml客層1
                objFrmH0596OH_変更.mXml画面定義.Xml売上時刻 = Me.mXml画面定義.Xml売上時刻
                objFrmH0596OH_変更.mXml画面定義.Xml在庫更新 = Me.mXml画面定義.Xml在庫更新
                objFrmH0596OH_変更.mXml画面定義.Xml品番 = Me.mXml画面定義.Xml品番
                objFrmH0596OH_変更.mXml画面定義.Xmlカラー = Me.mXml画面定義.Xmlカラー
                objFrmH0596OH_変更.mXml画面定義.Xmlサイズ = Me.mXml画面定義.Xmlサイズ
                objFrmH0596OH_変更.mXml画面定義.Xml季節 = Me.mXml画面定義.Xml季節
                objFrmH0596OH_変更.mXml画面定義.Xmlカラー名称 = Me.mXml画面定義.Xmlカラー名称
                objFrmH0596OH_変更.mXml画面定義.Xmlサイズ名称 = Me.mXml画面定義.Xmlサイズ名称
                objFrmH0596OH_変更.mXml画面定義.XmlDummy = Me.mXml画面定義.XmlDummy
                objFrmH0596OH_変更.mXml画面定義.Xml計1 = Me.mXml画面定義.Xml計1
                objFrmH0596OH_変更.mXml画面定義.Xml計2 = Me.mXml画面定義.Xml計2
                objFrmH0596OH_変更.mXml画面定義.Xml計3 = Me.mXml画面定義.Xml計3
                objFrmH0596OH_変更.mXml画面定義.Xml計4 = Me.mXml画面定義.Xml計4
                objFrmH0596OH_変更.mXml画面定義.Xml計5 = Me.mXml画面定義.Xml計5
                objFrmH0596OH_変更.mXml画面定義.Xml計6 = Me.mXml画面定義.Xml計6
                objFrmH0596OH_変更.mXml画面定義.Xml計7 = Me.mXml画面定義.Xml計7
                objFrmH0596OH_変更.mXml画面定義.Xml計8 = Me.mXml画面定義.Xml計8
                objFrmH0596OH_変更.mXml画面定義.Xml計9 = Me.mXml画面定義.Xml計9
                objFrmH0596OH_変更.mXml画面定義.Xml計10 = Me.mXml画面定義.Xml計10
                objFrmH0596OH_変更.mXml画面定義.XmlCREDIT_No = Me.mXml画面定義.XmlCREDIT_No
                objFrmH0596OH_変更.mXml画面定義.XmlCREDIT_KAI = Me.mXml画面定義.XmlCREDIT_KAI
                objFrmH0596OH_変更.mXml画面定義.Xml読込ファイル = Me.mXml画面定義.Xml読込ファイル
                objFrmH0596OH_変更.mXml画面定義.Xml正常ファイル = Me.mXml画面定義.Xml正常ファイル
                objFrmH0596OH_変更.mXml画面定義.Xmlエラーファイル = Me.mXml画面定義.Xmlエラーファイル
                objFrmH0596OH_変更.mXml画面定義.Xml帳票ヘッダーA = Me.mXml画面定義.Xml帳票ヘッダーA
                objFrmH0596OH_変更.mXml画面定義.Xmlプリンター = Me.mXml画面定義.Xmlプリンター

                objFrmH0596OH_変更.gblnRead_only = False '参照更新モード

                objFrmH0596OH_変更.ShowDialog()

                ' gblnSetFlag True from the editor means the definition was saved, so the screen
                ' is reset to match it.
                If objFrmH0596OH_変更.gblnSetFlag = True Then
                    '定義しなおした場合には画面クリア
                    Call sub画面初期化()
                End If

                objFrmH0596OH_変更 = Nothing
                CntFP.cntsubFP_Disp(1)
        End Select

        '----- S ﾌｧﾝｸｼｮﾝ終了判定 -----
        e = 0
        '----- E ﾌｧﾝｸｼｮﾝ終了判定 -----

    End Sub

    Private Sub sub処理区分画面設定()

    End Sub


    ''' <summary>
    ''' intTag indexes gudt項目Data, and its intColumn selects the action: 0 does nothing, 999 opens
    ''' the calendar and any other value is passed as the master number to the search form.
    ''' </summary>
    Private Sub subHome_Key_Down(intTag As Integer)

        Dim intMasterNo As Integer
        Dim objCmn As frmMASTER_GET.mfrmMASTER_GET

        ' The master number comes from the item's intColumn: 0 does nothing, 999 opens the
        ' calendar, and any other value opens a master search.
        intMasterNo = gudt項目Data(intTag).intColumn

        Select Case intMasterNo

            Case 0
                '# Homeｷｰが押下されたコントロール(Tag)が配列インデックスになっているため、
                '# マスタ処理を行なう必要な処理以外は処理なし

            Case 999 '伝票日付 電卓サブルーチン

                Call subCalendar_Syori()

                txtMeisai.Focus()
                txtMeisai.SelectAll()

            Case Else

                '// マスタ検索画面表示
                objCmn = New frmMASTER_GET.mfrmMASTER_GET

                With objCmn

                    .mobjCmn = gobjCommDB
                    .mcnnMate = gobjCommDB.mcnnMate
                    ' Both range conditions are off, so the search lists the master without code
                    ' limits.
                    .mblnInCond1_Flag = False '//範囲指定のマスタのため、０固定
                    .mstrInCond1_Name = "" '//範囲指定のマスタのため、空白固定
                    .mlngInCond1_From = 0 '#　○コード範囲開始
                    .mlngInCond1_To = 0 '#　○コード範囲終了

                    .mblnInCond2_Flag = False '//範囲指定のマスタのため、０固定
                    .mstrInCond2_Name = "" '//範囲指定のマスタのため、空白固定
                    .mlngInCond2_From = 0 '#　○コード範囲開始
                    .mlngInCond2_To = 0 '#　○コード範囲終了

                    .mintInMaster = intMasterNo
                    .mintInKaisya = gintIni会社
                    ' Blocks operator re-checks while the search dialog is open. Case 14 below
                    ' clears the flag before checking.
                    mblnChk_Cancel = True

                    Select Case .mintInMaster

                        ' 以下のマスタは範囲指定が必要
                        Case Else 'ｺｰﾄﾞが範囲指定が必要なマスタは下の行にコンマ＆CASE指定する
                            ' Only a range flag set True above grows the dialog: 500 for one
                            ' range, 525 for two.
                            If .mblnInCond1_Flag = True Then
                                .Height = 500
                                If .mblnInCond2_Flag = True Then
                                    .Height = 525
                                End If
                            End If

                    End Select

                    .ShowDialog()

                    ' When nothing was returned, only the item-0 call, used for operator entry,
                    ' restores the key panel.
                    If .mblnOutFlag = False Then

                        If intTag = 0 Then

                            Call subFkey_Function()

                        End If


                    Else
                        Select Case .mintInMaster

                            Case 3

                                ' Fills the store code, looks up its name from that code, and
                                ' moves to the next control.
                                txtTENPO.Text = Format$(.mlngOutCD, "0")
                                lblTenpoNM.Text = FncTenpo_NM_Get(txtTENPO.Text)
                                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                            Case 14 '#　ログイン時はスルーされる。ワーニングが出るため、Case定義しておく
                                ' A code of 42 is written as "0042" here. subTANTO_Get(True) reads
                                ' it back with CLng and, on success, rewrites it as "00042".
                                CntHP.mcntHP_NAME(8) = Format$(.mlngOutCD, "0000")
                                mblnChk_Cancel = False
                                ' True means the password check applies when this operator has
                                ' one.
                                Call subTANTO_Get(True)

                                'ｶｰｿﾙ移動
                                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                                'Fkey表示復帰
                                Call subFkey_Function()
                        End Select

                    End If

                    objCmn = Nothing

                End With

        End Select

    End Sub


    '-------------------------------------------------------------------------------
    '   機能：
    '   引数：
    '   戻値：
    '-------------------------------------------------------------------------------
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        ' Validates the operator number in header slot 8. Success goes through subTANTO_OK. An
        ' unregistered operator or a wrong password reopens the item-0 search, which can nest back
        ' into this method until a valid pick or a cancel.
        Dim strTANTO As String
        Dim lngTANTO As Long
        Dim blnRet As Boolean

        ' mblnERR_On stays True unless subTANTO_OK runs.
        mblnERR_On = True

        ' When a search dialog is pending, only the header redraw and the flag reset below run.
        If mblnChk_Cancel = False Then

            strTANTO = CntHP.mcntHP_NAME(8)
            lngTANTO = CLng(strTANTO)

            'クリア
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTANTO

            blnRet = gobjTanto.fncTANTO_Check()

            If blnRet = True Then
                If blnCheck = False Then
                    Call subTANTO_OK(lngTANTO)

                Else

                    ' A stored password of 0 means none, so the operator is accepted without a
                    ' prompt.
                    If gobjTanto.mintPassWord = 0 Then
                        Call subTANTO_OK(lngTANTO)
                    Else
                        gobjPassWord.ShowDialog()
                        ' Compares the stored value with the one entered in the shared password
                        ' dialog.
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            Call subTANTO_OK(lngTANTO)
                        Else
                            'メッセージ表示
                            MsgBox("パスワードが違います。担当者入力できません")
                            mblnERR_On = True
                            Call subHome_Key_Down(0)
                        End If
                    End If
                End If
            Else
                '# 未登録処理
                CntHP.mcntHP_NAME(9) = "担当者未登録"
                mblnERR_On = True
                Call subHome_Key_Down(0)
            End If
        End If

        CntHP.mcntHP_Disp()
        ' Always clears the cancel flag on exit, so the next call checks again.
        mblnChk_Cancel = False

    End Sub
    '-------------------------------------------------------------------------------
    '   機能：
    '   引数：
    '   戻値：
    '-------------------------------------------------------------------------------
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        ' For example, 42 becomes "00042" in slot 8. The name goes into slot 9, and the global
        ' number and level are set for FormClosed to save.
        CntHP.mcntHP_NAME(8) = Format$(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub


    ''' <summary>
    ''' Runs after the manual F1 close and after auto run. The operator and last CSV paths must be
    ''' written into Xml初期設定 before psb共通終了 saves them.
    ''' </summary>
    Private Sub mFrmH0596OH_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        '#　ここでは初期設定の内容を更新するのみとする
        'xmlへの書き込み情報を共通オープン処理で保持している為、
        'ここで入力した情報を入れる必要がある
        '※共通クローズ処理内で書き込みを行っているため、このタイミングで初期設定の情報を変更する必要がある

        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast = gstrIniCSV_READ_PATHLast

        Call gobjCommDB.psb共通終了()

        ' The connection is closed only when mblnDBOpen says it was opened.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        '---------------------------------------------------------------------
        '   解放処理
        '---------------------------------------------------------------------
        gobjCommDB = Nothing
        ' Every shared object is set to Nothing, so nothing may use them after this form has
        ' closed.
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjSystm = Nothing
        gobjMaker = Nothing
        gobjClass = Nothing
        gobjHinban = Nothing
        gobjSname = Nothing

        gobjSyohn = Nothing
        gobjTaxMF = Nothing
        gobjRegMF = Nothing
        gobjKMF = Nothing
        gobjMIXMT = Nothing
        gobjPassWord = Nothing
        gobjJan = Nothing

        gFrm店舗選択 = Nothing

        gobjURTZ = Nothing

    End Sub

End Class
