''' <summary>
''' Start of H0596OH 売上売掛CSV取込 and the globals that SalesCsvImportForm reads.
''' </summary>
Public Module ModH0596OH_Main

    ''' <summary>
    ''' Program ID passed to the error log, for example by Frm店舗選択.
    ''' </summary>
    Public Const gstrPGMID As String = "H0596OH"

#Region "構造体"
    ''' <summary>画面定義の項目（カンマ区切りの各欄）</summary>
    Public Structure udt項目Data
        ''' <summary>
        ''' The fields follow the same order as the column headings in FrmH0596OH_変更: Dummy, 名称,
        ''' Flag, col, Check, Num, Zero, Byte, NULL.
        ''' </summary>
        Public strDummy As String
        Public strName As String
        Public intFlag As Integer
        Public intColumn As Integer
        Public intCheck As Integer
        Public intNumeric As Integer
        Public intZero As Integer
        Public intByte As Integer
        Public intNull As Integer
    End Structure

    ''' <summary>帳票ヘッダーの見出し</summary>
    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    ''' <summary>起動条件（コマンドラインのカンマ区切り）</summary>
    Public Structure udtCommandData
        Public mstrCommand As String
    End Structure

    ''' <summary>CSV の一行分の売上データ</summary>
    Public Structure udtURTZ
        ''' <summary>
        ''' Error flag, message, and source line number for this row, ahead of the sales fields.
        ''' </summary>
        Public mintERR As Integer
        Public mstrErr As String
        Public mintLine As Integer
        Public mintSDATE, mintTENPO, mintREGNO, mintKUBN, mintDDATE, mintDENP, mintGYO, mintPRSEQ As Integer
        Public mlngKYAKU, mlngCCD, mlngTANTO, mlngJAN As Long
        Public mintSIIRE, mintMAKER, mintBUMON, mintMIX, mintITAK, mintTOKUBAI, mintTAXKUBN, mintSETKB_CO As Integer
        Public mdecKOSU, mdecDKIN, mdecDKINS, mdecUKIN, mdecUKINS, mdecURKIN, mdecURKINS As Decimal
        Public mdecDKEI, mdecDKEIS, mdecUKEI, mdecUKEIS, mdecURKEI, mdecURKEIS As Decimal
        Public mintNKUBN As Integer
        Public mdecNEBK, mdecNEBKS, mdecSKEIANBN, mdecMIXANBN, mdecTAXANBN As Decimal
        Public mintKYKSO, mintKYKSO1, mintUTIME, mintZKOSIN As Integer
        Public mstrHINBAN, mstrCOLOR, mstrSSIZE As String
        Public mintCOLONO, mintSIZENO, mintKISETU As Integer
        Public mdecKEI1, mdecKEI2, mdecKEI3, mdecKEI4, mdecKEI5, mdecKEI6, mdecKEI7, mdecKEI8, mdecKEI9, mdecKEI10 As Decimal
        Public mintCredit_No, mintCredit_Kai As Integer
        Public mintSyoriDate, mintSyoriTime As Integer
    End Structure
#End Region

#Region "共通オブジェクト"
    Public gobjCommDB As cls共通処理
    Public gobjTenpo As clsCommDB.clsTENPO
    Public gobjBumon As clsCommDB.clsBUMON
    Public gobjTanto As clsCommDB.clsTANTO
    Public gobjSiire As clsCommDB.clsSIIRE
    Public gobjSystm As clsCommDB.clsSYSTM
    Public gobjMaker As clsCommDB.clsMAKER
    Public gobjClass As clsCommDB.clsCLASS
    Public gobjHinban As clsCommDB.clsHINBAN
    Public gobjSname As clsCommDB.clsSNAME
    Public gobjSyohn As clsCommDB.clsSYOHN
    Public gobjTaxMF As clsCommDB.clsTAXMF
    Public gobjRegMF As clsCommDB.clsREGMF
    Public gobjKMF As clsCommDB.clsKMF
    Public gobjMIXMT As clsCommDB.clsMIXMT
    Public gobjEOSCD As clsCommDB.clsEOSCD
    Public gobj共通TAX As clsCommDB.cls共通TAX
    Public gobjURTZ As clsURTZ.clsURTZ
    Public gobjURTZ配列 As clsURTZ.clsURTZ配列
    Public gobjPassWord As FrmPassWord
    Public gobjJan As Object
    Public gFrm店舗選択 As Frm店舗選択
#End Region

#Region "DataTable"
    Public gdtbTenpo, gdtbBumon, gdtbMaker, gdtbClass, gdtbSiire, gdtbHinban, gdtbTanto As DataTable
    Public gdtbSname, gdtbRegMF, gdtbMixMT, gdtbDenpErr, gdtbGyoErr, gdtbEOSCD, gdtbSYOHN, gdtbSETMF As DataTable
#End Region

#Region "配列"
    ''' <summary>
    ''' Upper bound 203, so 204 entries (index 0 to 203).
    ''' </summary>
    Public gudt項目Data(203) As udt項目Data
    ''' <summary>
    ''' A single element (index 0).
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(0) As udt帳票ヘッダー項目Data
    ''' <summary>
    ''' Upper bound 5, so 6 entries.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData
    ''' <summary>
    ''' Left unsized here; it has no elements until it is dimensioned.
    ''' </summary>
    Public gudtURTZ() As udtURTZ
#End Region

#Region "初期設定の写し"
    ''' <summary>
    ''' Copies of the initial-settings values held as typed globals.
    ''' </summary>
    Public gintIni会社, gintIni店舗, gintIni端末, gintIni複数起動 As Integer
    Public gstrIni名称, gstrIni端末名称, gstrIniオラクル As String
    Public glngIni担当者 As Long
    Public gstrIniCSV_READ_PATH, gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH, gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH, gstrIniPDF_PATH, gstrIniLOG_PATH, gstrIniLOG As String
    Public gintIni端末Level, gintIni担当Level, gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord, gintIniPrintNo, gintIni検索, gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日, gintIni下代表示, gintIniTotalPage, gintIni履歴実行 As Integer
#End Region

#Region "実行状態"
    Public gstrVER, gstrAPL_PATH, gHeaderTitle, gstrH0596OHTitle, gstr種別 As String
    Public gint1LineFlag, gint2LineFlag, gintMaxColumn As Integer
    Public gblnAutoRun As Boolean
    Public gstrPrinterNm As String
    Public gintPrintType As Integer
    Public gstrCSV_File_Name, gstrReadFile, gstrOKFile, gstrNGFile As String
    ''' <summary>
    ''' Streams for the read, OK and NG files, with matching lock flags below.
    ''' </summary>
    Public Fs_READ, Fs_OK, Fs_NG As IO.FileStream
    Public gblnRead_File_Lock, gblnOK_File_Lock, gblnNG_File_Lock As Boolean
    Public gintTenpoH, gintRegnoH, gintSdateH, gintMeisaiH As Integer
    ''' <summary>マスタに無い EOS コード・商品の行に付けるエラー（9: 未処理エラー、登録しない）</summary>
    Public gintERRType As Integer = 9
    Public gintRead_Max, gintOK_Co, gintOKNG_Co, gintNG_Co, gintWrite_Co, gintTouroku_Co As Integer
    Public gintURDENGYO, gintSTART_Date, gintSTART_Time As Integer
    Public gintUrtzM_Co, gintUrtzT_Co, gintUrtzM_Max, gintUrtzT_Max As Integer
    Public gdecKOSU, gdecURKEIS, gdecNEBK, gdecSTAX_ALL, gdecUTAX_ALL, gdecHTAX_ALL, gdecSTAX, gdecUTAX As Decimal
#End Region

#Region "Fキー色"
    ''' <summary>
    ''' Background (B) and foreground (F) colors for each function-key mode.
    ''' </summary>
    Public gcolBフリー As Color = Color.LightYellow, gcolFフリー As Color = Color.Black
    Public gcolB新規 As Color = Color.LightCyan, gcolF新規 As Color = Color.Blue
    Public gcolB変更 As Color = Color.Honeydew, gcolF変更 As Color = Color.DarkGreen
    Public gcolB削除 As Color = Color.MistyRose, gcolF削除 As Color = Color.Red
    Public gcolB印字 As Color = Color.Lavender, gcolF印字 As Color = Color.Navy
#End Region

    ''' <summary>
    ''' 起動：共通オブジェクトを作り、画面を動かす。コマンドライン（Command()）は画面が読む。
    ''' </summary>
    Public Sub Main()
        ' Must run before any form is created for visual styles to apply.
        Application.EnableVisualStyles()
        ' The shared objects are created before the main form, so the form's constructor and Load
        ' can already use them.
        Call subObject_Create()
        ' Run blocks until the main form closes, which ends the program.
        Application.Run(New SalesCsvImportForm())
    End Sub

    ''' <summary>
    ''' 画面が使う共通オブジェクトと DataTable を新しく作る（画面の終了で解放される）。
    ''' </summary>
    Public Sub subObject_Create()
        gobjCommDB = New cls共通処理
        gobjTenpo = New clsCommDB.clsTENPO
        gobjBumon = New clsCommDB.clsBUMON
        gobjTanto = New clsCommDB.clsTANTO
        gobjSiire = New clsCommDB.clsSIIRE
        gobjSystm = New clsCommDB.clsSYSTM
        gobjMaker = New clsCommDB.clsMAKER
        gobjClass = New clsCommDB.clsCLASS
        gobjHinban = New clsCommDB.clsHINBAN
        gobjSname = New clsCommDB.clsSNAME
        gobjSyohn = New clsCommDB.clsSYOHN
        gobjTaxMF = New clsCommDB.clsTAXMF
        gobjRegMF = New clsCommDB.clsREGMF
        gobjKMF = New clsCommDB.clsKMF
        gobjMIXMT = New clsCommDB.clsMIXMT
        gobjEOSCD = New clsCommDB.clsEOSCD
        gobj共通TAX = New clsCommDB.cls共通TAX
        gobjURTZ = New clsURTZ.clsURTZ
        gobjURTZ配列 = New clsURTZ.clsURTZ配列
        ' A single password form is created and reused; its OnVisibleChanged resets the input on
        ' each show.
        gobjPassWord = New FrmPassWord
        ' A single store-selection form; its list is read on the first call to subProc_Ｇ全解除.
        gFrm店舗選択 = New Frm店舗選択

        ' Fresh, empty tables; their columns are defined by whatever code fills them.
        gdtbTenpo = New DataTable : gdtbBumon = New DataTable : gdtbMaker = New DataTable
        gdtbClass = New DataTable : gdtbSiire = New DataTable : gdtbHinban = New DataTable
        gdtbTanto = New DataTable : gdtbSname = New DataTable : gdtbRegMF = New DataTable
        gdtbMixMT = New DataTable : gdtbDenpErr = New DataTable : gdtbGyoErr = New DataTable
        gdtbEOSCD = New DataTable : gdtbSYOHN = New DataTable : gdtbSETMF = New DataTable
    End Sub

End Module
