' Turns one imported sales record from ModH0596OH_Main.gudtURTZ into posting rows held in the
' parallel arrays of gobjURTZ配列: item rows go in the M-prefixed arrays and header and payment rows
' in the T-prefixed arrays. The item routine fills the one slot already selected by gintUrtzM_Co
' and never advances that counter. It prices the slot from the gdtbSETMF row keyed by JAN and set
' line, and classifies it from gdtbSYOHN. The header routine advances gintUrtzT_Co through
' SubURTZT_配列_Set1 for every row it adds, writes a summary row and then payment rows, and logs the
' record's key values. Both routines flip signs for returns, and both read totals, settings and
' counters kept in ModH0596OH_Main, so those must be in place before either runs.
Option Strict Off
Option Explicit On

Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' URTZM配列設定
    ''' </summary>
    ''' <param name="intLine">受領データ行</param>
    ''' <param name="intMkubn">より売上(売上区分 1:POS/2:賃貸/3:仕入)なし</param>
    ''' <remarks></remarks>
    Private Sub subudtURTZM_To_urtzm配列_Set(ByVal intLine As Integer, ByVal intMkubn As Integer, ByVal intGyo As Integer, ByVal intBGyo As Integer)
        ' Fills the item slot at the current gintUrtzM_Co for record intLine, so the caller must
        ' position that counter first. Pack quantity and prices come from gdtbSETMF, found by the
        ' pair (record JAN, intBGyo). Department, maker and supplier come from gdtbSYOHN, keyed by
        ' the JAN that lookup yields.
        Dim decUkin As Decimal
        Dim decUkins As Decimal
        Dim decDkin As Decimal
        Dim decDkins As Decimal

        Dim intBUMON As Integer
        Dim intKOSU As Integer
        Dim intMAKER As Integer
        Dim intSIIRE As Integer
        ' intPlus is the sign factor, 1 or -1, that multiplies every quantity and amount written
        ' below.
        Dim intPlus As Integer

        Dim args(1) As Object
        Dim i_args(0) As Object

        Dim dr As DataRow
        Dim drSETMF As DataRow
        Dim lngJAN As Int64

        ' 列の設定
        With ModH0596OH_Main.gudtURTZ(intLine)
            ' lngJAN starts as the record's JAN but is then replaced by the set row's JAN, or by 0
            ' when no set row exists; the replaced value is the one posted and used for the
            ' product lookup.
            lngJAN = .mlngJAN
        End With

        ' Rows.Find with an object array expects the key values in the order of the table's
        ' primary key columns, so JAN must stay first and the set line second.
        args(0) = lngJAN
        args(1) = intBGyo
        drSETMF = ModH0596OH_Main.gdtbSETMF.Rows.Find(args)

        ' No matching set row: JAN, pack quantity and all four prices become 0, so every quantity
        ' and amount in the slot comes out 0.
        If drSETMF Is Nothing Then
            lngJAN = 0
            intKOSU = 0
            decUkin = 0
            decUkins = 0
            decDkin = 0
            decDkins = 0
        Else
            ' Under Option Strict Off these column values convert implicitly. CInt rounds
            ' fractional prices to whole numbers, halves to even, before they are held as Decimal,
            ' so 120.5 is posted as 120.
            lngJAN = drSETMF("JAN")
            intKOSU = drSETMF("KOSU")
            decUkin = CInt(drSETMF("UKIN"))
            decUkins = CInt(drSETMF("UKINS"))
            decDkin = CInt(drSETMF("DKIN"))
            decDkins = CInt(drSETMF("DKINS"))
        End If

        i_args(0) = lngJAN
        ' This searches with lngJAN as reset above, so a missing set row leads to a lookup of JAN
        ' 0.
        dr = ModH0596OH_Main.gdtbSYOHN.Rows.Find(i_args)

        ' Unknown product: department, maker and supplier are all posted as 0.
        If dr Is Nothing Then
            intBUMON = 0
            intMAKER = 0
            intSIIRE = 0
        Else
            intBUMON = dr("BUMON")
            intMAKER = dr("MAKER")
            intSIIRE = dr("SIIRE")
        End If

        ' 戻品の場合はマイナス１をかける
        With ModH0596OH_Main.gudtURTZ(intLine)
            ' A KUBN 2 record with a positive quantity is negated. A KUBN 2 record whose quantity
            ' is already zero or negative keeps intPlus = 1, so its sign is not flipped a second
            ' time.
            If .mintKUBN = 2 And .mdecKOSU > 0 Then
                intPlus = -1
            Else
                intPlus = 1
            End If
        End With

        ' Every assignment in this block targets the same index gintUrtzM_Co, so a counter left
        ' unchanged by the caller overwrites the previous item slot.
        With ModH0596OH_Main.gudtURTZ(intLine)

            ' 通番設定
            ModH0596OH_Main.gobjURTZ配列.MmintPRSEQ(ModH0596OH_Main.gintUrtzM_Co) = .mintPRSEQ   ' 売上連番

            ' レコード区分（NULL：新規　1:新規以外)
            ModH0596OH_Main.gobjURTZ配列.MmintPRMODE(ModH0596OH_Main.gintUrtzM_Co) = 1

            ' 登録区分（NULL：データ生成のため、POS時.は１とする）
            ModH0596OH_Main.gobjURTZ配列.MmintPRTYPE(ModH0596OH_Main.gintUrtzM_Co) = 1

            ' 会社コード
            ModH0596OH_Main.gobjURTZ配列.MmintKAISYA(ModH0596OH_Main.gintUrtzM_Co) = ModH0596OH_Main.gintIni会社

            ' 日付
            ModH0596OH_Main.gobjURTZ配列.MmintSDATE(ModH0596OH_Main.gintUrtzM_Co) = .mintSDATE

            ' 店舗
            ModH0596OH_Main.gobjURTZ配列.MmintTENPO(ModH0596OH_Main.gintUrtzM_Co) = .mintTENPO

            ' レジ番号
            ModH0596OH_Main.gobjURTZ配列.MmintREGNO(ModH0596OH_Main.gintUrtzM_Co) = .mintREGNO

            ' 区分
            ModH0596OH_Main.gobjURTZ配列.MmintKUBN(ModH0596OH_Main.gintUrtzM_Co) = .mintKUBN

            'より売上（売上区分 1:POS/2:賃貸/3:仕入）
            ModH0596OH_Main.gobjURTZ配列.MmintMKUBN(ModH0596OH_Main.gintUrtzM_Co) = intMkubn

            ' 売上ヘッダーレコード
            ModH0596OH_Main.gobjURTZ配列.MmlngKYAKU(ModH0596OH_Main.gintUrtzM_Co) = .mlngKYAKU
            ModH0596OH_Main.gobjURTZ配列.MmlngCCD(ModH0596OH_Main.gintUrtzM_Co) = .mlngCCD
            ModH0596OH_Main.gobjURTZ配列.MmintDDATE(ModH0596OH_Main.gintUrtzM_Co) = .mintDDATE
            ModH0596OH_Main.gobjURTZ配列.MmintDENP(ModH0596OH_Main.gintUrtzM_Co) = .mintDENP

            ' 特殊伝票の場合、行数は同じ行数を設定
            ModH0596OH_Main.gobjURTZ配列.MmintGYO(ModH0596OH_Main.gintUrtzM_Co) = intGyo
            ' intGyo and intBGyo are stored unchanged; intBGyo is also the second key of the set
            ' lookup above.
            ModH0596OH_Main.gobjURTZ配列.MmintBGYO(ModH0596OH_Main.gintUrtzM_Co) = intBGyo

            ModH0596OH_Main.gobjURTZ配列.MmlngTANTO(ModH0596OH_Main.gintUrtzM_Co) = .mlngTANTO

            ' 仕入先、メーカー、部門はここで求める
            ModH0596OH_Main.gobjURTZ配列.MmintSIIRE(ModH0596OH_Main.gintUrtzM_Co) = intSIIRE
            ModH0596OH_Main.gobjURTZ配列.MmintMAKER(ModH0596OH_Main.gintUrtzM_Co) = intMAKER
            ModH0596OH_Main.gobjURTZ配列.MmintBUMON(ModH0596OH_Main.gintUrtzM_Co) = intBUMON

            ' 計上数
            ModH0596OH_Main.gobjURTZ配列.MmintKYKSU(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' JANコード
            ModH0596OH_Main.gobjURTZ配列.MmlngJAN(ModH0596OH_Main.gintUrtzM_Co) = lngJAN

            ' 実符号
            ModH0596OH_Main.gobjURTZ配列.MmintMIX(ModH0596OH_Main.gintUrtzM_Co) = 0
            ModH0596OH_Main.gobjURTZ配列.MmintITAK(ModH0596OH_Main.gintUrtzM_Co) = 0
            ModH0596OH_Main.gobjURTZ配列.MmintTOKUBAI(ModH0596OH_Main.gintUrtzM_Co) = 0    ' <<< 20080814

            ' 課税区分
            ModH0596OH_Main.gobjURTZ配列.MmintTAXKUBN(ModH0596OH_Main.gintUrtzM_Co) = .mintTAXKUBN

            ' Posted quantity is record quantity × set quantity × sign. For example, a return of 2
            ' packs of 3 gives 2 × 3 × -1 = -6.
            ModH0596OH_Main.gobjURTZ配列.MmdecKOSU(ModH0596OH_Main.gintUrtzM_Co) = .mdecKOSU * intKOSU * intPlus

            ModH0596OH_Main.gobjURTZ配列.MmdecDKIN(ModH0596OH_Main.gintUrtzM_Co) = decDkin         ' 参考原単価（税抜）
            ModH0596OH_Main.gobjURTZ配列.MmdecDKINS(ModH0596OH_Main.gintUrtzM_Co) = decDkins         ' 参考原単価（内税）

            ModH0596OH_Main.gobjURTZ配列.MmdecUKIN(ModH0596OH_Main.gintUrtzM_Co) = decUkin         ' 単価（税抜）
            ModH0596OH_Main.gobjURTZ配列.MmdecUKINS(ModH0596OH_Main.gintUrtzM_Co) = decUkins         ' 単価（内税）
            ' The URKIN/URKINS pair is filled from the same UKIN/UKINS values as the plain unit
            ' price pair.
            ModH0596OH_Main.gobjURTZ配列.MmdecURKIN(ModH0596OH_Main.gintUrtzM_Co) = decUkin         ' 売上原単価（税抜）
            ModH0596OH_Main.gobjURTZ配列.MmdecURKINS(ModH0596OH_Main.gintUrtzM_Co) = decUkins         ' 売上原単価（内税）

            ' 金額
            ModH0596OH_Main.gobjURTZ配列.MmdecDKEI(ModH0596OH_Main.gintUrtzM_Co) = decDkin * .mdecKOSU * intKOSU * intPlus
            ModH0596OH_Main.gobjURTZ配列.MmdecDKEIS(ModH0596OH_Main.gintUrtzM_Co) = decDkins * .mdecKOSU * intKOSU * intPlus
            ModH0596OH_Main.gobjURTZ配列.MmdecUKEI(ModH0596OH_Main.gintUrtzM_Co) = decUkin * .mdecKOSU * intKOSU * intPlus
            ModH0596OH_Main.gobjURTZ配列.MmdecUKEIS(ModH0596OH_Main.gintUrtzM_Co) = decUkins * .mdecKOSU * intKOSU * intPlus
            ModH0596OH_Main.gobjURTZ配列.MmdecURKEI(ModH0596OH_Main.gintUrtzM_Co) = decUkin * .mdecKOSU * intKOSU * intPlus
            ModH0596OH_Main.gobjURTZ配列.MmdecURKEIS(ModH0596OH_Main.gintUrtzM_Co) = decUkins * .mdecKOSU * intKOSU * intPlus

            ' 値引き計
            ModH0596OH_Main.gobjURTZ配列.MmintNKUBN(ModH0596OH_Main.gintUrtzM_Co) = 0
            ' No discount is derived from the record here; the item slot always carries zero
            ' discounts.
            ModH0596OH_Main.gobjURTZ配列.MmdecNEBK(ModH0596OH_Main.gintUrtzM_Co) = 0
            ModH0596OH_Main.gobjURTZ配列.MmdecNEBKS(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 軽減税率対応 vvv ADD START
            ' 表示用計上数量／単価(軽減)
            ModH0596OH_Main.gobjURTZ配列.MmdecSKEIANBN(ModH0596OH_Main.gintUrtzM_Co) = 0
            ' 表示用計上数量／単価(標準)
            ModH0596OH_Main.gobjURTZ配列.MmdecMIXANBN(ModH0596OH_Main.gintUrtzM_Co) = 0
            ' 表示用計上数量／単価(非課税)
            ModH0596OH_Main.gobjURTZ配列.MmdecTAXANBN(ModH0596OH_Main.gintUrtzM_Co) = 0
            ' 軽減税率対応 ^^^ ADD END

            ' 控除数
            ModH0596OH_Main.gobjURTZ配列.MmintKYKSO(ModH0596OH_Main.gintUrtzM_Co) = 0
            ModH0596OH_Main.gobjURTZ配列.MmintKYKSO1(ModH0596OH_Main.gintUrtzM_Co) = 1

            ' 時間
            ModH0596OH_Main.gobjURTZ配列.MmintUTIME(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 残個数
            ModH0596OH_Main.gobjURTZ配列.MmintZKOSIN(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 品番
            ModH0596OH_Main.gobjURTZ配列.MmstrHINBAN(ModH0596OH_Main.gintUrtzM_Co) = ""

            ' カラー番号
            ModH0596OH_Main.gobjURTZ配列.MmintCOLONO(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' サイズNo.
            ModH0596OH_Main.gobjURTZ配列.MmintSIZENO(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 季節
            ModH0596OH_Main.gobjURTZ配列.MmintKISETU(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' カラー名
            ModH0596OH_Main.gobjURTZ配列.MmstrCOLOR(ModH0596OH_Main.gintUrtzM_Co) = ""

            ' サイズ名
            ModH0596OH_Main.gobjURTZ配列.MmstrSSIZE(ModH0596OH_Main.gintUrtzM_Co) = ""

            ' 送信フラグ
            ModH0596OH_Main.gobjURTZ配列.MmintSENDFLAG(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' Pack用フラグ
            ModH0596OH_Main.gobjURTZ配列.MmintPACKFLAG(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 拡販区分（1:拡販(値引きは元データから転送）
            ModH0596OH_Main.gobjURTZ配列.MmintPROMOTE(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 社員割引コード
            ModH0596OH_Main.gobjURTZ配列.MmintRMOM(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' データセンターマスター店舗コード
            ModH0596OH_Main.gobjURTZ配列.MmintSTORECD_MAIN(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' チャージ店区分
            ModH0596OH_Main.gobjURTZ配列.MmintCHARGECB(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 入金日付
            ModH0596OH_Main.gobjURTZ配列.MmintDATEPAIED(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 適用ポイント
            ModH0596OH_Main.gobjURTZ配列.MmintAPPLYPOINT(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' CLASS
            ModH0596OH_Main.gobjURTZ配列.MmintCLASS(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' HINBAN_N
            ModH0596OH_Main.gobjURTZ配列.MmintHINBAN_N(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' COLOR_N
            ModH0596OH_Main.gobjURTZ配列.MmintCOLOR_N(ModH0596OH_Main.gintUrtzM_Co) = 0


            ' 設定日付
            ModH0596OH_Main.gobjURTZ配列.MmintSETDATE(ModH0596OH_Main.gintUrtzM_Co) = Format(Now, "yyyyMMdd")

            ' 返品（または値引き）日付
            ModH0596OH_Main.gobjURTZ配列.MmintHENDATE(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 削除日付
            ModH0596OH_Main.gobjURTZ配列.MmintDELDATE(ModH0596OH_Main.gintUrtzM_Co) = 0

            ' 送り年月日(売上日)
            ModH0596OH_Main.gobjURTZ配列.MmintKOSDATE(ModH0596OH_Main.gintUrtzM_Co) = Format(Now, "yyyyMMdd")

            ' 送り時間(作成時間)
            ModH0596OH_Main.gobjURTZ配列.MmintKOSTIME(ModH0596OH_Main.gintUrtzM_Co) = Format(Now, "HHmmss")

            ' 端末
            ModH0596OH_Main.gobjURTZ配列.MmintTNMTNO(ModH0596OH_Main.gintUrtzM_Co) = ModH0596OH_Main.gintIni端末

            ' プログラムID
            ModH0596OH_Main.gobjURTZ配列.MmstrPGMID(ModH0596OH_Main.gintUrtzM_Co) = ModH0596OH_Main.gstrPGMID
        End With

        ' Runs after the With block so it replaces the TANTO copied from the record. Unless entry
        ' 13 of gudt項目Data has intFlag = 1, CntHP.mcntHP_NAME(8) is posted instead, the same rule
        ' subURTZT_Set applies to its header row.
        If ModH0596OH_Main.gudt項目Data(13).intFlag <> 1 Then
            ModH0596OH_Main.gobjURTZ配列.MmlngTANTO(ModH0596OH_Main.gintUrtzM_Co) = CntHP.mcntHP_NAME(8)
        End If

    End Sub

    ''' <summary>
    ''' URTZT配列設定
    ''' </summary>
    ''' <param name="intLine">受領データ行</param>
    ''' <remarks></remarks>
    Private Sub subURTZT_Set(ByVal intLine As Integer)
        ' Adds the header rows for record intLine at consecutive gintUrtzT_Co slots: first a
        ' summary row with GYO 1 and DKUBN 0, then payment rows numbered from GYO 2. For example,
        ' a sale with KEI1 = 1000 and KEI3 = 500 yields the summary row, a DKUBN 1 row holding
        ' 1000 at GYO 2 and a DKUBN 3 row holding 500 at GYO 3. That advances gintUrtzT_Co by 3.
        Dim decKingaku As Decimal
        Dim intGyo As Integer = 1
        Dim intPlus As Integer
        Dim strError As String = ""

        intGyo = 1

        With ModH0596OH_Main.gudtURTZ(intLine)
            ' Set1 must run before any field is written, because it moves gintUrtzT_Co to the new
            ' slot and stamps the dates, terminal, program ID and sequence there.
            Call SubURTZT_配列_Set1()

            ' 戻品の場合はマイナス１をかける
            If .mintKUBN = 2 And .mdecKOSU > 0 Then
                ' Same return rule as the item rows, so payment amounts carry the same sign as the
                ' item amounts.
                intPlus = -1
            Else
                intPlus = 1
            End If

            ' 会社コード
            ModH0596OH_Main.gobjURTZ配列.TmintKAISYA(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gintIni会社

            ' 日付
            ModH0596OH_Main.gobjURTZ配列.TmintSDATE(ModH0596OH_Main.gintUrtzT_Co) = .mintSDATE

            ' 店舗
            ModH0596OH_Main.gobjURTZ配列.TmintTENPO(ModH0596OH_Main.gintUrtzT_Co) = .mintTENPO

            ' レジ番号
            ModH0596OH_Main.gobjURTZ配列.TmintREGNO(ModH0596OH_Main.gintUrtzT_Co) = .mintREGNO

            ' 区分
            ModH0596OH_Main.gobjURTZ配列.TmintKUBN(ModH0596OH_Main.gintUrtzT_Co) = .mintKUBN

            ' 売上ヘッダーレコード
            ModH0596OH_Main.gobjURTZ配列.TmlngKYAKU(ModH0596OH_Main.gintUrtzT_Co) = .mlngKYAKU
            ModH0596OH_Main.gobjURTZ配列.TmlngCCD(ModH0596OH_Main.gintUrtzT_Co) = .mlngCCD
            ModH0596OH_Main.gobjURTZ配列.TmintDDATE(ModH0596OH_Main.gintUrtzT_Co) = .mintDDATE
            ModH0596OH_Main.gobjURTZ配列.TmintDENP(ModH0596OH_Main.gintUrtzT_Co) = .mintDENP

            ' 行数は１固定
            ModH0596OH_Main.gobjURTZ配列.TmintGYO(ModH0596OH_Main.gintUrtzT_Co) = intGyo

            ' 変更点 20101102 ASPScope-SH担当者対応 --->>>
            If ModH0596OH_Main.gudt項目Data(13).intFlag = 1 Then
                ' With intFlag = 1 on entry 13, the record's own staff code is kept; otherwise the
                ' CntHP.mcntHP_NAME(8) value is used, matching the item rows.
                ModH0596OH_Main.gobjURTZ配列.TmlngTANTO(ModH0596OH_Main.gintUrtzT_Co) = .mlngTANTO
            Else
                ModH0596OH_Main.gobjURTZ配列.TmlngTANTO(ModH0596OH_Main.gintUrtzT_Co) = CntHP.mcntHP_NAME(8)
            End If
            ' 変更点 20101102 ASPScope-SH担当者対応 <<<---
            ' 仕入先、メーカー、部門は１件目のみのため未設定
            ' 計上数
            ' JANコード
            ' 実符号
            ' 課税区分

            ' 控除数
            ModH0596OH_Main.gobjURTZ配列.TmintKYKSO(ModH0596OH_Main.gintUrtzT_Co) = .mintKYKSO

            ' 時間
            ModH0596OH_Main.gobjURTZ配列.TmintUTIME(ModH0596OH_Main.gintUrtzT_Co) = .mintUTIME

            ' 電子記録債権　START
            ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 0
            ' On the summary row DATA1 is fixed at 1, and DATA2 to DATA4 are copied from the
            ' globals gdecKOSU, gdecURKEIS and gdecNEBK. These are only read here, so they must be
            ' filled before this call.
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = 1
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA2(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecKOSU
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA3(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecURKEIS
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA4(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecNEBK
            ' 消費税の追加　START
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA7(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecSTAX_ALL
            ' The tax totals are likewise copied from ModH0596OH_Main globals into DATA7 to DATA11
            ' of the summary row.
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA8(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecUTAX_ALL
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA9(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecHTAX_ALL
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA10(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecSTAX
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA11(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecUTAX
            ' 消費税の追加　END
            '未使用
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA12(ModH0596OH_Main.gintUrtzT_Co) = 0
            ModH0596OH_Main.gobjURTZ配列.TmDecDATA13(ModH0596OH_Main.gintUrtzT_Co) = 0
            ' 電子記録債権　END
            ModH0596OH_Main.gobjURTZ配列.TmstrMEMO1(ModH0596OH_Main.gintUrtzT_Co) = " "
            ModH0596OH_Main.gobjURTZ配列.TmstrMEMO2(ModH0596OH_Main.gintUrtzT_Co) = " "

            ModH0596OH_Main.gobjURTZ配列.TmintSENDFLAG(ModH0596OH_Main.gintUrtzT_Co) = 0

            ' Payment rows begin at GYO 2, right after the summary row.
            intGyo = intGyo + 1

            ' decKingaku is the signed sum of the ten payment amounts. It only decides between a
            ' single fallback row and one row per non-zero amount; it is not posted itself.
            decKingaku = (.mdecKEI1 + .mdecKEI2 + .mdecKEI3 + .mdecKEI4 + .mdecKEI5 + .mdecKEI6 + .mdecKEI7 + .mdecKEI8 + .mdecKEI9 + .mdecKEI10) * intPlus

            ' Zero total: one DKUBN 1 row is added instead of the individual amounts. This also
            ' happens when amounts cancel out: KEI1 = 500 with KEI2 = -500 sums to 0, so neither
            ' amount gets its own row.
            If decKingaku = 0 Then
                ' Every payment row follows the same order. Set1 opens a new slot, then Set2
                ' receives the source line and row number, and only then are DKUBN and DATA1
                ' written into that slot.
                SubURTZT_配列_Set1()
                SubURTZT_配列_Set2(intLine, intGyo)

                ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 1

                ' Unlike the per-amount rows, this value is taken from gdecURKEIS as it stands,
                ' with no intPlus applied.
                ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gdecURKEIS
            Else
                ' 変更点 20101102 ASPScope-SH <<<---
                If .mdecKEI1 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ' DKUBN records which of KEI1 to KEI10 the amount came from (1 to 10). DATA1
                    ' holds that amount with the return sign applied.
                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 1

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI1 * intPlus

                    ' intGyo advances only when a row was written, so zero amounts are skipped and
                    ' GYO numbers stay consecutive.
                    intGyo = intGyo + 1
                End If
                ' 変更点 20101102 ASPScope-SH <<<---

                If .mdecKEI2 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 2

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI2 * intPlus
                    'vvvv分割払い対応 ADD_START 
                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA2(ModH0596OH_Main.gintUrtzT_Co) = .mintCredit_No
                    ' Within this method, the KEI2 row is the only payment row whose DATA2 and
                    ' DATA3 are set, taking the record's mintCredit_No and mintCredit_Kai.
                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA3(ModH0596OH_Main.gintUrtzT_Co) = .mintCredit_Kai
                    'vvvv分割払い対応 ADD_END 

                    intGyo = intGyo + 1
                End If

                If .mdecKEI3 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 3

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI3 * intPlus

                    intGyo = intGyo + 1
                End If

                If .mdecKEI4 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 4

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI4 * intPlus

                    intGyo = intGyo + 1
                End If

                If .mdecKEI5 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 5

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI5 * intPlus

                    intGyo = intGyo + 1
                End If

                If .mdecKEI6 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 6

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI6 * intPlus

                    intGyo = intGyo + 1
                End If

                If .mdecKEI7 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 7

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI7 * intPlus

                    intGyo = intGyo + 1
                End If

                If .mdecKEI8 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 8

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI8 * intPlus

                    intGyo = intGyo + 1
                End If

                If .mdecKEI9 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 9

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI9 * intPlus

                    intGyo = intGyo + 1
                End If

                If .mdecKEI10 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    ModH0596OH_Main.gobjURTZ配列.TmintDKUBN(ModH0596OH_Main.gintUrtzT_Co) = 10

                    ModH0596OH_Main.gobjURTZ配列.TmDecDATA1(ModH0596OH_Main.gintUrtzT_Co) = .mdecKEI10 * intPlus

                    intGyo = intGyo + 1
                End If
            End If

            ' The log text joins the record's date, store, register, KUBN and slip number, each
            ' formatted with "#0" and followed by a comma, for example "店舗:12,".
            strError &= "処理日付:" & Format(.mintSDATE, "#0") & ","
            strError &= "店舗:" & Format(.mintTENPO, "#0") & ","
            strError &= "レジ番号:" & Format(.mintREGNO, "#0") & ","
            strError &= "区分:" & Format(.mintKUBN, "#0") & ","
            strError &= "伝票番号:" & Format(.mintDENP, "#0") & ","

            ' The prefix is prepended after the fields are joined. One log line is written per
            ' record, whichever branch above ran.
            strError = "売上登録," & strError
            ModH0596OH_Main.gobjCommDB.psbログ出力(strError)
        End With
    End Sub

    ''' <summary>
    ''' URTZT配列設定１
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SubURTZT_配列_Set1()
        ' Advances the shared gintUrtzT_Co first, so the index now points at a fresh slot that the
        ' caller keeps filling. Calling this twice for one row would leave the earlier slot
        ' holding only these stamps.
        ModH0596OH_Main.gintUrtzT_Co = ModH0596OH_Main.gintUrtzT_Co + 1
        ' Date and time fields receive Format(Now, ...) text converted implicitly under Option
        ' Strict Off. Each Format call reads the clock separately. The sequence is read from
        ' gobjCommDB.mintUritzSEQ_888 on every call.
        With ModH0596OH_Main.gobjURTZ配列

            ' 設定日付
            .TmintSETDATE(ModH0596OH_Main.gintUrtzT_Co) = Format(Now, "yyyyMMdd")

            ' 返品（または値引き）日付
            .TmintHENDATE(ModH0596OH_Main.gintUrtzT_Co) = 0

            ' 削除日付
            .TmintDELDATE(ModH0596OH_Main.gintUrtzT_Co) = 0

            ' 送り年月日(売上日)
            .TmintKOSDATE(ModH0596OH_Main.gintUrtzT_Co) = Format(Now, "yyyyMMdd")

            ' 送り時間(作成時間)
            .TmintKOSTIME(ModH0596OH_Main.gintUrtzT_Co) = Format(Now, "HHmmss")

            ' 端末
            .TmintTNMTNO(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gintIni端末

            ' プログラムID
            .TmstrPGMID(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gstrPGMID

            ' 内部通番（TEN3X.URITZ_SEQを参照するように変更）
            .TmintPRSEQ(ModH0596OH_Main.gintUrtzT_Co) = ModH0596OH_Main.gobjCommDB.mintUritzSEQ_888

            ' レコード区分（NULL：新規　1:新規以外)
            .TmintPRMODE(ModH0596OH_Main.gintUrtzT_Co) = 1

        End With

    End Sub
End Class
