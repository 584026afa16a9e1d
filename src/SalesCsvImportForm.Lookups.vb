' Part of the sales CSV import form: it checks imported codes against master tables held in global
' DataTables, fills each import line in gudtURTZ from product, set and department masters,
' computes tax-included or tax-excluded amounts, runs the store combo box, and turns each line
' into one or more rows of the shared work array gobjURTZ配列 while adding signed totals. Lookups
' use DataRowCollection.Find on primary keys, and customer, department and tax lookups go through
' shared global objects whose fields are set before each call and read back afterward.
' subURTZM_Set branches on mintSETKB_CO, which in this file is filled only by subSyohn_Data_GET,
' so that lookup must run first for a set product to be expanded into its component rows.
Option Explicit On

Imports System.Data.SqlTypes
Imports CsvImportScreen.cls共通処理
Imports Oracle.DataAccess.Client
Imports CsvImportScreen.ModH0596OH_Main

Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

    '**************************************
    'mintHasu   :端数処理フラグ
    '**************************************

    '***************************************************************************************************
    '   機能：分類存在チェック
    ' 　引数：intCD->索引番号
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncClass_Check(ByVal intCD As Integer) As Boolean
        ' A code of 0 counts as not entered and passes. Any other code must match a primary key in
        ' gdtbClass; Rows.Find throws if the table has no primary key defined.
        Dim dtrFind As DataRow      '検索結果
        Dim sKey(0) As Object       '索引配列

        'デフォルト：正常終了
        FncClass_Check = True
        If intCD = 0 Then Exit Function

        sKey(0) = intCD
        ' Find returns Nothing when no row has the key, and only then does the check fail.
        dtrFind = gdtbClass.Rows.Find(sKey)
        If dtrFind Is Nothing Then
            FncClass_Check = False
        End If
    End Function

    '****************************************************************************************************
    '   機能：仕入先存在チェック
    ' 　引数：intCD->索引番号
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncSiire_Check(ByVal intCD As Integer) As Boolean
        Dim dtrFind As DataRow      '検索結果
        Dim sKey(0) As Object       '索引配列
        'デフォルト：正常終了
        FncSiire_Check = True
        ' As in the class check, a supplier code of 0 passes without a lookup.
        If intCD = 0 Then Exit Function

        sKey(0) = intCD
        dtrFind = gdtbSiire.Rows.Find(sKey)
        If dtrFind Is Nothing Then
            FncSiire_Check = False
        End If
    End Function

    '****************************************************************************************************
    '   機能：品番存在チェック
    ' 　引数：intMaker->索引番号
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncHinban_Check(ByVal intMaker As Integer, _
                                     ByVal strHinban As String) As Boolean
        Dim dtrFind As DataRow      '検索結果
        Dim sKey(1) As Object       '索引配列
        'デフォルト：正常終了
        FncHinban_Check = True
        ' A blank or all-space part number passes. The maker is not tested on its own, so maker 0
        ' with a part number is still looked up.
        If Trim(strHinban) = "" Then Exit Function

        sKey(0) = intMaker
        ' The part number is trimmed for the key as well, so " AB " finds a row stored as "AB".
        sKey(1) = Trim(strHinban)
        ' The key order (maker, part number) must match the column order of gdtbHinban's primary
        ' key.
        dtrFind = gdtbHinban.Rows.Find(sKey)
        If dtrFind Is Nothing Then
            FncHinban_Check = False
        End If
    End Function

    '****************************************************************************************************
    '   機能：担当存在チェック
    ' 　引数：lngCD->索引番号
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncTanto_Check(ByVal lngCD As Long) As Boolean
        Dim dtrFind As DataRow      '検索結果
        Dim sKey(0) As Object       '索引配列
        'デフォルト：正常終了
        FncTanto_Check = True
        ' A staff code of 0 passes; the key is a Long, so the table's key column must hold values
        ' Find can compare with it.
        If lngCD = 0 Then Exit Function

        sKey(0) = lngCD
        dtrFind = gdtbTanto.Rows.Find(sKey)
        If dtrFind Is Nothing Then
            FncTanto_Check = False
        End If
    End Function

    '****************************************************************************************************
    '   機能：商品名存在チェック
    ' 　引数：intMain->索引番号
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncSName_Check(ByVal intMain As Integer, _
                                     ByVal intSub As Integer) As Boolean
        Dim dtrFind As DataRow      '検索結果
        Dim sKey(1) As Object       '索引配列
        'デフォルト：正常終了
        FncSName_Check = True
        ' Only the sub code decides the skip. Main 0 with sub 5 is still looked up as (0, 5), and
        ' main 5 with sub 0 always passes.
        If intSub = 0 Then Exit Function

        sKey(0) = intMain
        sKey(1) = intSub
        dtrFind = gdtbSname.Rows.Find(sKey)
        If dtrFind Is Nothing Then
            FncSName_Check = False
        End If
    End Function

    '****************************************************************************************************
    '   機能：レジ存在チェック
    ' 　引数：intTenpo->索引番号
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncRegMF_Check(ByVal intTenpo As Integer, _
                                     ByVal intRegNo As Integer) As Boolean
        Dim dtrFind As DataRow      '検索結果
        Dim sKey(1) As Object       '索引配列
        'デフォルト：正常終了
        FncRegMF_Check = True

        ' There is no zero shortcut here: every store and register pair is looked up, so (0, 0)
        ' fails unless such a row exists.
        sKey(0) = intTenpo
        sKey(1) = intRegNo
        dtrFind = gdtbRegMF.Rows.Find(sKey)
        If dtrFind Is Nothing Then
            FncRegMF_Check = False
        End If
    End Function

    '****************************************************************************************************
    '   機能：ミックス存在チェック
    ' 　引数：intTenpo->索引番号
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncMixMT_Check(ByVal intTenpo As Integer, _
                                     ByVal intCD As Integer) As Boolean
        Dim dtrFind As DataRow      '検索結果
        Dim sKey(1) As Object       '索引配列
        'デフォルト：正常終了
        FncMixMT_Check = True

        ' Same as the register check: store and mix code are always looked up, with no skip for 0.
        sKey(0) = intTenpo
        sKey(1) = intCD
        dtrFind = gdtbMixMT.Rows.Find(sKey)
        If dtrFind Is Nothing Then
            FncMixMT_Check = False
        End If
    End Function


    '****************************************************************************************************
    '   機能：客コードチェック
    ' 　引数：lngKYAKU->客コード
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncKMF_Check(ByVal lngKYAKU As Long) As Boolean


        'デフォルト：正常終了
        FncKMF_Check = True

        ' The shared gobjKMF object does the work. Company and code are written into its fields
        ' before the call, and its result replaces the default True.
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngKYAKU
            FncKMF_Check = .fncKmf_Check()
        End With
    End Function

    '****************************************************************************************************
    '   機能：希望客コードチェック
    ' 　引数：lngCCD->希望客コード
    ' 戻り値：True - 正常終了
    '       ：False- 異常終了
    '****************************************************************************************************
    Private Function FncCCD_Check(ByVal lngCCD As Long) As Boolean

        'デフォルト：正常終了
        FncCCD_Check = True

        ' Same setup as FncKMF_Check, but the result comes from fncKmf_Check2.
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngCCD
            FncCCD_Check = .fncKmf_Check2()
        End With
    End Function

    '****************************************************************************************************
    '   機能：部門データより消費税区分を取得
    ' 　引数：intLINE -->格納位置
    '       ：
    ' 戻り値：なし
    '****************************************************************************************************
    Private Sub subBUMON_Data_GET(ByVal intline As Integer)
        Dim intBUMON As Integer

        ' The department comes from the line itself, and subSyohn_Data_GET is what fills mintBUMON
        ' from the product master.
        intBUMON = gudtURTZ(intline).mintBUMON
        With gobjBumon
            ' gobjBumon is shared with FncTAX_Comp, so it is cleared before slot 0 is filled for
            ' this lookup.
            .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBUMON
            ' If the department is not found, the line's tax class keeps its imported value. If it
            ' is found, the class is replaced by the department's SIRTAX value.
            If .fnc部門_get Then
                If gudtURTZ(intline).mintTAXKUBN = 9 Then
                    gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintSIRTAX
                Else
                    gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintSIRTAX
                End If
            End If
        End With
    End Sub

    '****************************************************************************************************
    '   機能：商品マスタよりデータ取得
    ' 　引数：intLINE -->格納位置
    '       ：
    ' 戻り値：なし
    '****************************************************************************************************
    Private Sub subSyohn_Data_GET(ByVal intLine As Integer)
        Dim dtrFind As DataRow
        Dim Key(0) As Object

        'ＪＡＮＣＤで商品を検索
        With gudtURTZ(intLine)
            ' The JAN code is the single-column key of gdtbSYOHN.
            Key(0) = .mlngJAN

            dtrFind = gdtbSYOHN.Rows.Find(Key)
            ' An unknown JAN leaves department, maker, supplier and prices as they already were on
            ' the line.
            If dtrFind Is Nothing Then
                Exit Sub
            End If
            ' CInt and CDec throw on DBNull, so these master columns must not be null for a found
            ' product.
            .mintBUMON = CInt(dtrFind.Item("BUMON"))
            .mintMAKER = CInt(dtrFind.Item("MAKER"))
            .mintSIIRE = CInt(dtrFind.Item("SIIRE"))
            .mdecDKIN = CDec(dtrFind.Item("DKIN"))
            .mdecDKINS = CDec(dtrFind.Item("DKINS"))
            ' Only set products get a component count. For other products, mintSETKB_CO keeps
            ' whatever value the line already had.
            If CInt(dtrFind.Item("SETKUB")) = 1 Then
                .mintSETKB_CO = FncSETMF_CO_GET(.mlngJAN)
            End If
        End With

    End Sub

    '****************************************************************************************************
    '   機能：セットマスタより該当コード件数取得
    ' 　引数：lngJAN -->JANコード
    '       ：
    ' 戻り値：件数
    '****************************************************************************************************
    Private Function FncSETMF_CO_GET(ByVal lngJAN As Long) As Integer
        Dim QCol As EnumerableRowCollection(Of DataRow)
        ' This returns the highest GYO of the set whose code CD is the JAN, not the number of rows.
        ' GYO 1, 2, 3 gives 3, and GYO 1, 3 also gives 3. No rows gives 0.
        QCol = From row In gdtbSETMF Where row.Field(Of Long)("CD") = lngJAN
        ' The Any test is needed because Max on an empty sequence throws
        ' InvalidOperationException.
        If QCol.Any() Then
            ' Field(Of Long) requires the CD and GYO columns to hold Int64 values; CInt then
            ' narrows the result and throws if it does not fit in an Integer.
            Return QCol.Max(Function(row) CInt(row.Field(Of Long)("GYO")))
        Else
            Return (0)
        End If
    End Function


    '**************************************
    '   機能：日付チェック
    ' 引数：intdate 日付(yyyyMMdd)
    ' 戻り値：True - 正常終了
    '           ：False- 異常終了
    '**************************************
    Private Function FncDate_Check(ByVal intdate As Integer) As Boolean
        'デフォルト：正常終了
        FncDate_Check = True

        ' Zero means no date entered and passes.
        If intdate <> 0 Then
            ' The mask splits the digits 4/2/2 with slashes. A seven-digit value is zero-padded,
            ' so 1234567 becomes "0123/45/67" and fails. Month 13 or day 32 also fails, and the
            ' result is parsed by IsDate under the current culture.
            If IsDate(Format(intdate, "0000/00/00")) = False Then
                FncDate_Check = False
            End If
        End If
    End Function

    '**************************************
    '   機能：消費税算出
    ' 引数：decSOU 算出値
    ' 戻り値：金額
    '**************************************
    Private Function FncTAX_Comp(ByVal decSou As Decimal, _
                                      ByVal blnTAX As Boolean, _
                                      ByVal intBUMON As Integer, _
                                      ByVal inttaxkubn As Integer, _
                                      ByVal intDATE As Integer) As Decimal
        Dim decTEKIYO As Decimal


        Dim intTAXNO As Integer

        decTEKIYO = 0
        '****************************
        '* 計算用消費税金額算出
        '**************************
        With gobj共通TAX
            ' The shared tax object keeps this setting, so it is still in effect for the
            ' FncTaxSyori call below.
            .mintInKeta = 2
        End With

        With gobjBumon
            .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBUMON
            ' A found department supplies the tax number, and it replaces a tax class of 9 passed
            ' by the caller. A missing department falls back to tax number 1 and class 0, which
            ' FncTaxSyori treats as taxable because only class 2 skips it.
            If .fnc部門_get Then
                intTAXNO = .mudtBUMON(0).mintTAXNO
                If inttaxkubn = 9 Then
                    inttaxkubn = .mudtBUMON(0).mintSIRTAX
                End If
            Else
                intTAXNO = 1
                inttaxkubn = 0
            End If
        End With


        ' True sends the amount through subTAXIN and False through subTAXOut. The rounding mode is
        ' the form field mintHasu in both cases.
        If blnTAX = True Then
            decTEKIYO = FncTaxSyori(intDATE, intTAXNO, inttaxkubn, mintHasu, True, decSou)
        Else
            decTEKIYO = FncTaxSyori(intDATE, intTAXNO, inttaxkubn, mintHasu, False, decSou)
        End If

        Return decTEKIYO


    End Function

    '***************************************************************************************************
    '   機能：税率を取得して消費税込・抜金額を算出
    ' 　引数：decSouData 算出値
    ' 戻り値：金額
    '****************************************************************************************************
    Private Function FncTaxSyori(ByVal intDate As Integer, _
                                  ByVal intTaxNo As Integer, _
                                  ByVal intTaxKubn As Integer, _
                                  ByVal intHasu As Integer, _
                                  ByVal blnIN As Boolean, _
                                  ByVal decSouData As Decimal) As Decimal

        Dim decTaxRitu As Decimal

        ' The result starts as the input amount, so class 2 and a tax number missing from the tax
        ' master both return the amount unchanged.
        FncTaxSyori = decSouData

        If intTaxKubn = 2 Then Exit Function

        With gobjTaxMF
            .mintKAISYA = gintIni会社
            .mintCD = intTaxNo
            If .fncTAXMF_Check Then
                ' A ZDATE of 0 means no switch date, so RITU1 always applies. Otherwise dates
                ' before ZDATE use RITU1 and dates on or after it use RITU2; yyyyMMdd integers
                ' compare in date order.
                If .mintZDATE = 0 Or .mintZDATE > intDate Then
                    decTaxRitu = .mdecRITU1
                Else
                    decTaxRitu = .mdecRITU2
                End If

                ' The two branches mirror each other. The amount goes into one field of the shared
                ' gobj共通TAX, the matching routine runs, and the other field is read back right
                ' away, before any later call can overwrite it.
                If blnIN = True Then
                    With gobj共通TAX
                        .mdecTAXOutData = decSouData
                        .mintInType = intHasu
                        .mintTAX = decTaxRitu
                        .subTAXIN()
                    End With
                    Return (gobj共通TAX.mdecTAXInData)
                Else
                    With gobj共通TAX
                        .mdecTAXInData = decSouData
                        .mintInType = intHasu
                        .mintTAX = decTaxRitu
                        .subTAXOut()
                    End With
                    Return (gobj共通TAX.mdecTAXOutData)
                End If
            End If
        End With
    End Function

    '**********************************************************************
    '   店舗コンボイベント'
    ' 　引数：なし
    '       ：
    ' 戻り値：なし
    '**********************************************************************
    Private Sub CboTENPO_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboTENPO.DropDown
        '開いたら幅を広げる
        CboTENPO.Size = New Size(200, 28)
        ' The combo is widened only while its list is open, so the store names can be read.
        CboTENPO.MaxDropDownItems = 10
    End Sub

    '************************************************************************************************
    '   機能：店舗コンボを閉じる
    ' 　引数：なし
    '       ：
    ' 戻り値：なし
    '************************************************************************************************
    Private Sub CboTENPO_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboTENPO.DropDownClosed
        '閉じたら幅を元に戻す
        CboTENPO.Size = New Size(18, 28)
        ' Refresh redraws at once at the narrow width, which leaves only the drop-down part next
        ' to the code box.
        CboTENPO.Refresh()

    End Sub

    '************************************************************************************************
    '   機能：'選択時にコードにセット
    ' 　引数：
    '       ：
    ' 戻り値：なし
    '************************************************************************************************
    Private Sub CboTENPO_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboTENPO.SelectionChangeCommitted

        Dim drView As DataRow

        ' SelectedIndex is used as a row index into gdtbTenpo, so the combo items must be in the
        ' table's row order; an index of -1 would throw.
        drView = gdtbTenpo.Rows(CboTENPO.SelectedIndex)

        ' "####0" drops leading zeros, so a code of 7 is shown as "7".
        Me.txtTENPO.Text = Format(CInt(drView("CD")), "####0")
        Me.lblTenpoNM.Text = drView("NM").ToString

        ' Focus is then set to txtREGNO explicitly, so it ends up there whatever the tab order
        ' picks. SelectAll lets the next typing replace the old register number.
        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

        'レジNoへフォーカス移動
        Me.txtREGNO.Focus()
        Me.txtREGNO.SelectAll()
    End Sub

    '**********************************************************************
    '   機能：'店舗に該当する名称を取得する''--->
    ' 　引数：なし
    '       ：
    ' 戻り値：なし
    '**********************************************************************
    Private Sub txtTENPO_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTENPO.Leave

        ' Val gives 0 for an empty code, which has no name.
        Me.lblTenpoNM.Text = FncTenpo_NM_Get(Val(Me.txtTENPO.Text))

    End Sub

    '**********************************************************************
    '   機能：'TENPO COMBOの起動  --->
    ' 　引数：なし
    '       ：
    ' 戻り値：なし
    '**********************************************************************
    Private Sub txtTENPO_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTENPO.DoubleClick, lblTenpo.Click
        ' Both a double-click on the code box and a click on its label land here, and nothing
        ' happens while the code box is disabled.
        If Me.txtTENPO.Enabled = True Then
            subHome_Key_Down(151)
        End If
    End Sub

    '**********************************************************************
    '   機能：すべて選択する'MOUSECLICK
    ' 　引数：なし
    '       ：
    ' 戻り値：なし
    '**********************************************************************
    Private Sub subTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The sub has no Handles clause, so it runs only for controls attached with AddHandler.
        ' DirectCast throws if the sender is not a TextBox.
        DirectCast(sender, TextBox).SelectAll()

    End Sub

    '****************************************************************************************************
    '   機能：売上Ｍワークデータ作成
    ' 　引数：
    '       ：
    ' 戻り値：
    '****************************************************************************************************
    Private Sub subURTZM_Set(ByVal intLine As Integer)
        Dim intGyo As Integer
        Dim intCo As Integer

        ' The sign factor is recomputed below; starting it at 1 keeps normal sales positive.
        Dim intMK As Integer = 1
        Dim intMixKubn As Integer

        intGyo = 1
        ' The output row counter is advanced before any write, so each line's first row goes into
        ' the slot after the last row written.
        gintUrtzM_Co = gintUrtzM_Co + 1

        With gudtURTZ(intLine)
            '**************************************
            '*入アリの戻品すべてマイナスにする！
            '*＊＊＊＊⑨
            '**************************************
            '戻でKOSU がマイナス
            If .mintKUBN = 2 And .mdecKOSU > 0 Then
                ' A return (KUBN 2) with a positive quantity is flipped: KOSU 3 is written as -3
                ' and subtracted from the totals. A return already entered as negative keeps its
                ' sign.
                intMK = -1
            Else
                intMK = 1
            End If

            ' A plain product writes one row with mix class 0. A set with N components writes a
            ' head row with class 1 and then N rows with class 2, each in a fresh slot, so N = 3
            ' uses four slots.
            If .mintSETKB_CO = 0 Then
                intMixKubn = 0
                Call subudtURTZM_To_urtzm配列(intLine, intMixKubn, intGyo)
            Else
                intMixKubn = 1
                Call subudtURTZM_To_urtzm配列(intLine, intMixKubn, intGyo)
                For intCo = 1 To .mintSETKB_CO
                    gintUrtzM_Co = gintUrtzM_Co + 1
                    intMixKubn = 2
                    ' intCo runs from 1 to N and is passed as the component number. intGyo stays 1
                    ' for the head row and every component row.
                    Call subudtURTZM_To_urtzm配列_Set(intLine, intMixKubn, intGyo, intCo)
                Next

            End If

            '数量ゲット＝
            gdecKOSU = gdecKOSU + (.mdecKOSU * intMK)
            '売上原価ゲット＝
            gdecURKEIS = gdecURKEIS + (.mdecURKEIS * intMK)
            '値引額ゲット＝
            gdecNEBK = gdecNEBK + (.mdecNEBK * intMK)

            '消費税項目ゲット＝
            Select Case .mintTAXKUBN
                ' For tax-included lines the base adds URKEI and the tax adds URKEIS minus URKEI.
                ' With URKEI 1000 and URKEIS 1100, 100 goes into gdecSTAX.
                Case 0 '内税
                    gdecSTAX_ALL = gdecSTAX_ALL + (.mdecURKEI * intMK)
                    gdecSTAX = gdecSTAX + ((.mdecURKEIS - .mdecURKEI) * intMK)

                Case 1 '外税
                    ' For tax-excluded lines the base adds the URKEIS side, while the tax is still
                    ' URKEIS minus URKEI.
                    gdecUTAX_ALL = gdecUTAX_ALL + (.mdecURKEIS * intMK)
                    gdecUTAX = gdecUTAX + ((.mdecURKEIS - .mdecURKEI) * intMK)

                Case 2 '非課税
                    ' Non-taxable lines add only to their base. Any other tax class adds to no tax
                    ' total but is still counted below.
                    gdecHTAX_ALL = gdecHTAX_ALL + (.mdecURKEI * intMK)

            End Select

            ' This counts import lines, while gintUrtzM_Co counts the rows written, including set
            ' components.
            gintTouroku_Co = gintTouroku_Co + 1
        End With

    End Sub
    '****************************************************************************************************
    '   機能：売上Ｍワークデータ作成
    ' 　引数：
    '       ：
    ' 戻り値：
    '****************************************************************************************************
    Private Sub subudtURTZM_To_urtzm配列(ByVal intLine As Integer, _
                                         ByVal intMkubn As Integer, _
                                         ByVal intGyo As Integer)


        Dim intMK As Integer

        ' The line is written into slot gintUrtzM_Co, which the caller has already advanced.
        ' Quantities, totals and discounts carry the return sign, but unit amounts (DKIN, UKIN,
        ' URKIN and their S forms) do not. Several flags are fixed at 0, and the create and update
        ' dates and time come from Now.
        With gudtURTZ(intLine)
            '**************************************
            '*入アリの戻品すべてマイナスにする！
            '*＊＊＊＊⑨
            '**************************************
            '戻でKOSU がマイナス
            If .mintKUBN = 2 And .mdecKOSU > 0 Then
                ' Same return rule as in subURTZM_Set, so the quantity written here matches the
                ' sign used for the totals.
                intMK = -1
            Else
                intMK = 1
            End If
            '***********************

            'シーケンスNo
            gobjURTZ配列.MmintPRSEQ(gintUrtzM_Co) = .mintPRSEQ

            'データモード
            gobjURTZ配列.MmintPRMODE(gintUrtzM_Co) = 1

            'データタイプ
            gobjURTZ配列.MmintPRTYPE(gintUrtzM_Co) = 1

            '会社コード
            gobjURTZ配列.MmintKAISYA(gintUrtzM_Co) = gintIni会社

            '売上日
            gobjURTZ配列.MmintSDATE(gintUrtzM_Co) = .mintSDATE

            '店舗コード
            gobjURTZ配列.MmintTENPO(gintUrtzM_Co) = .mintTENPO

            'レジNo
            gobjURTZ配列.MmintREGNO(gintUrtzM_Co) = .mintREGNO

            '区分
            gobjURTZ配列.MmintKUBN(gintUrtzM_Co) = .mintKUBN

            'ミックス区分
            gobjURTZ配列.MmintMKUBN(gintUrtzM_Co) = intMkubn

            '客コード
            gobjURTZ配列.MmlngKYAKU(gintUrtzM_Co) = .mlngKYAKU

            '希望客コード
            gobjURTZ配列.MmlngCCD(gintUrtzM_Co) = .mlngCCD

            '伝票日 --->
            gobjURTZ配列.MmintDDATE(gintUrtzM_Co) = .mintDDATE

            '伝票番号 
            gobjURTZ配列.MmintDENP(gintUrtzM_Co) = .mintDENP

            '行番号
            gobjURTZ配列.MmintGYO(gintUrtzM_Co) = intGyo

            'ブレイク行番号 --->
            gobjURTZ配列.MmintBGYO(gintUrtzM_Co) = 0

            '担当者コード
            gobjURTZ配列.MmlngTANTO(gintUrtzM_Co) = .mlngTANTO

            '仕入先コード
            gobjURTZ配列.MmintSIIRE(gintUrtzM_Co) = .mintSIIRE

            'ＭＡＫＥＲ NO
            gobjURTZ配列.MmintMAKER(gintUrtzM_Co) = .mintMAKER

            '部門
            gobjURTZ配列.MmintBUMON(gintUrtzM_Co) = .mintBUMON

            '客KEY
            gobjURTZ配列.MmintKYKSU(gintUrtzM_Co) = 0

            'ＪＡＮコード
            gobjURTZ配列.MmlngJAN(gintUrtzM_Co) = .mlngJAN

            'MIX区分（セットの場合に４桁目の数字に変える）
            gobjURTZ配列.MmintMIX(gintUrtzM_Co) = .mintMIX

            '委託区分
            gobjURTZ配列.MmintITAK(gintUrtzM_Co) = .mintITAK

            '特売区分
            gobjURTZ配列.MmintTOKUBAI(gintUrtzM_Co) = .mintTOKUBAI

            '消費税区分
            gobjURTZ配列.MmintTAXKUBN(gintUrtzM_Co) = .mintTAXKUBN

            ' 個数
            gobjURTZ配列.MmdecKOSU(gintUrtzM_Co) = .mdecKOSU * intMK

            'ＤＢ金額
            gobjURTZ配列.MmdecDKIN(gintUrtzM_Co) = .mdecDKIN

            'ＤＢ伝票金額
            gobjURTZ配列.MmdecDKINS(gintUrtzM_Co) = .mdecDKINS

            'UB金額
            gobjURTZ配列.MmdecUKIN(gintUrtzM_Co) = .mdecUKIN

            'UB伝票金額
            gobjURTZ配列.MmdecUKINS(gintUrtzM_Co) = .mdecUKINS

            'Ｕ売上金額
            gobjURTZ配列.MmdecURKIN(gintUrtzM_Co) = .mdecURKIN

            'Ｕ伝票売上金額
            gobjURTZ配列.MmdecURKINS(gintUrtzM_Co) = .mdecURKINS


            'ＤＢ金計
            gobjURTZ配列.MmdecDKEI(gintUrtzM_Co) = .mdecDKEI * intMK

            'ＤＢ伝票金計
            gobjURTZ配列.MmdecDKEIS(gintUrtzM_Co) = .mdecDKEIS * intMK

            'ＵＢ金計
            gobjURTZ配列.MmdecUKEI(gintUrtzM_Co) = .mdecUKEI * intMK

            'ＵＢ伝票金計
            gobjURTZ配列.MmdecUKEIS(gintUrtzM_Co) = .mdecUKEIS * intMK

            'Ｕ売上金額計
            gobjURTZ配列.MmdecURKEI(gintUrtzM_Co) = .mdecURKEI * intMK

            'Ｕ伝票金額
            gobjURTZ配列.MmdecURKEIS(gintUrtzM_Co) = .mdecURKEIS * intMK


            '値引分類区分
            gobjURTZ配列.MmintNKUBN(gintUrtzM_Co) = .mintNKUBN

            '値引額
            gobjURTZ配列.MmdecNEBK(gintUrtzM_Co) = .mdecNEBK * intMK

            '値引き額Ｓ
            gobjURTZ配列.MmdecNEBKS(gintUrtzM_Co) = .mdecNEBKS * intMK

            'ＵＢ小計
            gobjURTZ配列.MmdecSKEIANBN(gintUrtzM_Co) = .mdecSKEIANBN

            'ミックス算出額
            gobjURTZ配列.MmdecMIXANBN(gintUrtzM_Co) = .mdecMIXANBN

            '消費税算出額
            gobjURTZ配列.MmdecTAXANBN(gintUrtzM_Co) = .mdecTAXANBN

            '客KEY作成要データ
            gobjURTZ配列.MmintKYKSO(gintUrtzM_Co) = .mintKYKSO

            '客KEY作成要データ１
            gobjURTZ配列.MmintKYKSO1(gintUrtzM_Co) = .mintKYKSO1

            ''書込時間
            gobjURTZ配列.MmintUTIME(gintUrtzM_Co) = .mintUTIME

            'ＵＢ小計前回検収分
            gobjURTZ配列.MmintZKOSIN(gintUrtzM_Co) = .mintZKOSIN

            'メーカー品番
            gobjURTZ配列.MmstrHINBAN(gintUrtzM_Co) = .mstrHINBAN

            'コロ番
            gobjURTZ配列.MmintCOLONO(gintUrtzM_Co) = .mintCOLONO

            '寸法番
            gobjURTZ配列.MmintSIZENO(gintUrtzM_Co) = .mintSIZENO

            '季節
            gobjURTZ配列.MmintKISETU(gintUrtzM_Co) = .mintKISETU

            'カラー
            gobjURTZ配列.MmstrCOLOR(gintUrtzM_Co) = .mstrCOLOR

            'サイズ
            gobjURTZ配列.MmstrSSIZE(gintUrtzM_Co) = .mstrSSIZE

            '発送区分
            gobjURTZ配列.MmintSENDFLAG(gintUrtzM_Co) = 0

            '納品書発行フラグ
            gobjURTZ配列.MmintPACKFLAG(gintUrtzM_Co) = 0

            'プロモート取込済み
            gobjURTZ配列.MmintPROMOTE(gintUrtzM_Co) = 0

            'ＲＭＯ取込済み
            gobjURTZ配列.MmintRMOM(gintUrtzM_Co) = 0

            'メイン店舗コード
            gobjURTZ配列.MmintSTORECD_MAIN(gintUrtzM_Co) = 0

            '課金区分
            gobjURTZ配列.MmintCHARGECB(gintUrtzM_Co) = 0

            '入金日付
            gobjURTZ配列.MmintDATEPAIED(gintUrtzM_Co) = 0

            '適用ポイント
            gobjURTZ配列.MmintAPPLYPOINT(gintUrtzM_Co) = 0

            '登録仮伝票区分
            gobjURTZ配列.MmintCLASS(gintUrtzM_Co) = 0

            '品番の算出区分
            gobjURTZ配列.MmintHINBAN_N(gintUrtzM_Co) = 0

            '色の算出区分
            gobjURTZ配列.MmintCOLOR_N(gintUrtzM_Co) = 0

            ''更新日：作成日時
            gobjURTZ配列.MmintSETDATE(gintUrtzM_Co) = CInt(Format(Now, "yyyyMMdd"))

            ''更新日：変更日時
            gobjURTZ配列.MmintHENDATE(gintUrtzM_Co) = 0

            ''更新日：削除日時
            gobjURTZ配列.MmintDELDATE(gintUrtzM_Co) = 0

            ''更新日：更新日時
            gobjURTZ配列.MmintKOSDATE(gintUrtzM_Co) = CInt(Format(Now, "yyyyMMdd"))

            ''更新時間：更新時分（更新日時に付加）
            gobjURTZ配列.MmintKOSTIME(gintUrtzM_Co) = CInt(Format(Now, "HHmmss"))

            '端末№
            gobjURTZ配列.MmintTNMTNO(gintUrtzM_Co) = gintIni端末

            'プログラムＩＤ
            gobjURTZ配列.MmstrPGMID(gintUrtzM_Co) = gstrPGMID


            '担当者コードEnterしなかった時の仮対応 
            If gudt項目Data(13).intFlag <> 1 Then
                ' When the flag of gudt項目Data(13) is not 1, the staff code written above is
                ' replaced by the value held in CntHP.mcntHP_NAME(8). CLng throws if that value is
                ' not numeric.
                gobjURTZ配列.MmlngTANTO(gintUrtzM_Co) = CLng(CntHP.mcntHP_NAME(8))
            End If

        End With


    End Sub

End Class
