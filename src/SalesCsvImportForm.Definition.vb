' Loads a screen definition made of comma-separated entries into shared globals: an array of
' per-item field layouts, report header names, title and type flags, and a parsed command string
' that can switch on auto-run. Each entry is split and passed to a converter that fills one fixed
' slot of gudt項目Data and raises gintMaxColumn for active items. The form also builds keyed
' DataTables for master lookups filtered by company, binds the store table to a combo box, and
' checks that a code exists, treating zero as valid. subXml_to_項目Data must run before code that
' reads the item slots or gintMaxColumn, and SubDataTable_set must run before the Find-based
' checks, which search the tables it keys and fills.
Option Strict Off
Option Explicit On

Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

#Region "初期処理"

    ''' <summary>
    ''' Each definition entry is split on commas and copied into a hard-coded slot of gudt項目Data, so
    ''' slot numbers double as item identifiers. Slots this method never names, such as 1, 6, 12 and
    ''' 46 to 52, keep whatever they held before.
    ''' </summary>
    Public Sub subXml_to_項目Data()
        'INI　->　項目Data

        Dim strData() As String
        Dim strWk As String


        '項目の個数
        gudt項目Data(0).intColumn = 14

        ' Field 1 of an entry holds its display text, and Trim strips the padding used to align
        ' the definition. An entry with fewer than two fields throws IndexOutOfRangeException
        ' here.
        strData = Split(mXml画面定義.Xml名称, ",")
        gstrH0596OHTitle = Trim(strData(1))

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        gHeaderTitle = Trim(strData(1))

        strData = Split(mXml画面定義.Xml種別, ",")
        ' Field 2 is a numeric flag. CInt throws InvalidCastException if that field is not a
        ' number, which stops the whole load.
        gint1LineFlag = CInt(strData(2))
        gstr種別 = Trim(strData(1))

        strData = Split(mXml画面定義.Xmlヘダー, ",")
        gint2LineFlag = CInt(strData(2))


        ' The title entry is split a second time so slot 0 gets the full field layout. That call
        ' overwrites the item count of 14 set just above with field 3 of the title entry.
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        ' The reset comes after slot 0 is converted, because the converter may already have raised
        ' the maximum from the title's column. Only the screen items converted below count toward
        ' gintMaxColumn.
        gintMaxColumn = 0


        '画面項目
        strData = Split(mXml画面定義.Xml処理日付, ",")
        ' Screen items go into slots 2 to 59, totals into 101 to 110, and the optional entries
        ' into 111 and 112. Entries read from system or command data go into 151 to 154, and file
        ' entries into 201 to 203. Any code that reads an item must use the same slot number.
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml区分, ",")
        Call sub各項目定義変換処理(strData, 5)


        strData = Split(mXml画面定義.Xml履歴, ",")
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xmlカード, ",")
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml伝票日付, ",")
        Call sub各項目定義変換処理(strData, 9)

        strData = Split(mXml画面定義.Xml伝票番号, ",")
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml行番号, ",")
        Call sub各項目定義変換処理(strData, 11)


        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 13)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 14)

        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 15)

        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 16)

        strData = Split(mXml画面定義.Xml部門客数, ",")
        Call sub各項目定義変換処理(strData, 17)

        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 18)

        strData = Split(mXml画面定義.Xmlミックス, ",")
        Call sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 20)

        strData = Split(mXml画面定義.Xml特売, ",")
        Call sub各項目定義変換処理(strData, 21)

        strData = Split(mXml画面定義.Xml税区分, ",")
        Call sub各項目定義変換処理(strData, 22)

        strData = Split(mXml画面定義.Xml数量, ",")
        Call sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xml原価, ",")
        Call sub各項目定義変換処理(strData, 24)

        strData = Split(mXml画面定義.Xml原価S, ",")
        Call sub各項目定義変換処理(strData, 25)

        strData = Split(mXml画面定義.Xml売価, ",")
        Call sub各項目定義変換処理(strData, 26)

        strData = Split(mXml画面定義.Xml売価S, ",")
        Call sub各項目定義変換処理(strData, 27)

        strData = Split(mXml画面定義.Xml売上売価, ",")
        Call sub各項目定義変換処理(strData, 28)

        strData = Split(mXml画面定義.Xml売上売価S, ",")
        Call sub各項目定義変換処理(strData, 29)

        strData = Split(mXml画面定義.Xml原価合計, ",")
        Call sub各項目定義変換処理(strData, 30)

        strData = Split(mXml画面定義.Xml原価合計S, ",")
        Call sub各項目定義変換処理(strData, 31)

        strData = Split(mXml画面定義.Xml売価合計, ",")
        Call sub各項目定義変換処理(strData, 32)

        strData = Split(mXml画面定義.Xml売価合計S, ",")
        Call sub各項目定義変換処理(strData, 33)

        strData = Split(mXml画面定義.Xml売上売価合計, ",")
        Call sub各項目定義変換処理(strData, 34)

        strData = Split(mXml画面定義.Xml売上売価合計S, ",")
        Call sub各項目定義変換処理(strData, 35)


        strData = Split(mXml画面定義.Xml値引区分, ",")
        Call sub各項目定義変換処理(strData, 36)

        strData = Split(mXml画面定義.Xml値引, ",")
        Call sub各項目定義変換処理(strData, 37)

        strData = Split(mXml画面定義.Xml値引S, ",")
        Call sub各項目定義変換処理(strData, 38)

        strData = Split(mXml画面定義.Xml小計按分, ",")
        Call sub各項目定義変換処理(strData, 39)

        strData = Split(mXml画面定義.Xmlミックス按分, ",")
        Call sub各項目定義変換処理(strData, 40)

        strData = Split(mXml画面定義.Xml税金按分, ",")
        Call sub各項目定義変換処理(strData, 41)

        strData = Split(mXml画面定義.Xml客層, ",")
        Call sub各項目定義変換処理(strData, 42)

        strData = Split(mXml画面定義.Xml客層1, ",")
        Call sub各項目定義変換処理(strData, 43)

        strData = Split(mXml画面定義.Xml売上時刻, ",")
        Call sub各項目定義変換処理(strData, 44)

        strData = Split(mXml画面定義.Xml在庫更新, ",")
        Call sub各項目定義変換処理(strData, 45)

        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, 53)

        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, 54)

        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, 55)

        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, 56)

        strData = Split(mXml画面定義.Xmlカラー名称, ",")
        Call sub各項目定義変換処理(strData, 57)

        strData = Split(mXml画面定義.Xmlサイズ名称, ",")
        Call sub各項目定義変換処理(strData, 58)
        ' The dummy entry still passes through the converter, so a positive flag on it can raise
        ' gintMaxColumn like any real item.
        strData = Split(mXml画面定義.XmlDummy, ",")
        Call sub各項目定義変換処理(strData, 59)


        ' The ten total entries fill slots 101 to 110, which lie outside the screen item range.
        strData = Split(mXml画面定義.Xml計1, ",")
        Call sub各項目定義変換処理(strData, 101)

        strData = Split(mXml画面定義.Xml計2, ",")
        Call sub各項目定義変換処理(strData, 102)

        strData = Split(mXml画面定義.Xml計3, ",")
        Call sub各項目定義変換処理(strData, 103)

        strData = Split(mXml画面定義.Xml計4, ",")
        Call sub各項目定義変換処理(strData, 104)

        strData = Split(mXml画面定義.Xml計5, ",")
        Call sub各項目定義変換処理(strData, 105)

        strData = Split(mXml画面定義.Xml計6, ",")
        Call sub各項目定義変換処理(strData, 106)

        strData = Split(mXml画面定義.Xml計7, ",")
        Call sub各項目定義変換処理(strData, 107)

        strData = Split(mXml画面定義.Xml計8, ",")
        Call sub各項目定義変換処理(strData, 108)

        strData = Split(mXml画面定義.Xml計9, ",")
        Call sub各項目定義変換処理(strData, 109)

        strData = Split(mXml画面定義.Xml計10, ",")
        Call sub各項目定義変換処理(strData, 110)

        'OPEN用項目
        If mXml画面定義.XmlCREDIT_No = Nothing Then
            ' If the entry is missing, a default with all nine fields is written back before
            ' splitting, so the converter's index reads succeed. VB treats an empty string as
            ' equal to Nothing, so an empty entry also gets the default. The default gives flag 0,
            ' column 0, check 0, numeric 1, zero 0, byte 6 and null 1. With a flag of 0 it never
            ' affects gintMaxColumn.
            mXml画面定義.XmlCREDIT_No = _
                "Dummy,        クレジット会社,0000,000,00000,001,0000,0006,1,"
        End If
        strData = Split(mXml画面定義.XmlCREDIT_No, ",")
        Call sub各項目定義変換処理(strData, 111)

        If mXml画面定義.XmlCREDIT_KAI = Nothing Then
            mXml画面定義.XmlCREDIT_KAI = _
              "Dummy,       クレジット回数,0000,000,00000,001,0000,0006,1,"
        End If
        strData = Split(mXml画面定義.XmlCREDIT_KAI, ",")
        Call sub各項目定義変換処理(strData, 112)

        '-----------------------------------------
        'システムまたは條文データから取得する項目
        '-----------------------------------------
        strData = Split(mXml画面定義.Xml店舗初期, ",")
        ' These slots hold values taken from system data or the command string rather than from
        ' screen items. They still use the same nine-field layout.
        Call sub各項目定義変換処理(strData, 151)

        strData = Split(mXml画面定義.Xmlレジ初期, ",")
        Call sub各項目定義変換処理(strData, 152)

        strData = Split(mXml画面定義.Xml対象日付, ",")
        Call sub各項目定義変換処理(strData, 153)

        strData = Split(mXml画面定義.Xml明細開始, ",")
        Call sub各項目定義変換処理(strData, 154)

        '-----------------------------------------
        'その他項目
        '-----------------------------------------
        strData = Split(mXml画面定義.Xml読込ファイル, ",")
        ' The read, normal-output and error-output file entries use the same nine-field layout in
        ' slots 201 to 203.
        Call sub各項目定義変換処理(strData, 201)

        strData = Split(mXml画面定義.Xml正常ファイル, ",")
        Call sub各項目定義変換処理(strData, 202)

        strData = Split(mXml画面定義.Xmlエラーファイル, ",")
        Call sub各項目定義変換処理(strData, 203)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' The report header entry goes to a separate table through its own converter, which reads
        ' fields 1 to 30 instead of the item layout.
        Call sub帳票ヘッダー項目定義変換処理(strData, 0)

        ' The printer name is stored as the raw entry, without splitting or trimming.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'カレント
        strWk = mstrCommand
        ' The command string is split positionally, and the parser copies up to five fields into
        ' gudtCommandData slots 1 to 5.
        strData = Split(strWk, ",")
        '条文対応
        Call ParseCommandDefinition(strData)
        '条文データ取得　 -> 項目Data

        If gudtCommandData(1).mstrCommand = "1" Then
            ' Auto-run is enabled only when the first command field is exactly "1", untrimmed. Any
            ' other value leaves gblnAutoRun as it was rather than setting it to False.
            gblnAutoRun = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the nine positional fields of one entry into a slot. The fields are 0 dummy, 1
    ''' trimmed name, 2 flag, 3 column, 4 check digit, 5 numeric, 6 zero, 7 byte length and 8 null.
    ''' Fields 2 to 8 go through CInt, so a non-numeric field throws, and fewer than nine fields
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .strDummy = strData(0)
            .strName = Trim(strData(1))
            .intFlag = CInt(strData(2))
            .intColumn = CInt(strData(3))
#If True Then   'UPD 2008/02/07 ----------------------------<<<
            .intCheck = CInt(strData(4))    'チェックデジット
#End If         'UPD 2008/02/07 ----------------------------<<<
            .intNumeric = CInt(strData(5))
            .intZero = CInt(strData(6))
            .intByte = CInt(strData(7))
            .intNull = CInt(strData(8))

            ' Only items with a positive flag count toward gintMaxColumn. For example, with the
            ' maximum at 9, an item with flag 1 and column 12 raises it to 12, while one with flag
            ' 0 and column 40 leaves it at 9.
            If .intFlag > 0 Then
                If .intColumn > gintMaxColumn Then
                    gintMaxColumn = .intColumn
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Command fields 0 to 4 map to gudtCommandData slots 1 to 5 and are stored untrimmed. Fields
    ''' past index 4 are ignored, and when fewer fields arrive the remaining slots keep their
    ''' previous values.
    ''' </summary>
    Private Sub ParseCommandDefinition(ByVal strData() As String)

        For I As Integer = 0 To strData.GetUpperBound(0)
            Select Case I
                Case 0  '起動条件
                    gudtCommandData(1).mstrCommand = strData(0)

                Case 1  '処理年月日
                    gudtCommandData(2).mstrCommand = strData(1)


                Case 2  '起動時動作
                    gudtCommandData(3).mstrCommand = strData(2)

                Case 3  '呼出元
                    gudtCommandData(4).mstrCommand = strData(3)

                Case 4  '前回値呼出
                    gudtCommandData(5).mstrCommand = strData(4)

            End Select
        Next I
    End Sub

    ''' <summary>
    ''' Field 0 is skipped and fields 1 to 30 become header names 1 to 30 without trimming, unlike
    ''' item names. The entry needs at least 31 fields, or an IndexOutOfRangeException is thrown.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理 _
            (ByVal strData() As String, ByVal intI As Integer)

        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub

    ''' <summary>
    ''' Each builder adds columns to a shared global table. Running this a second time against the
    ''' same tables would make DataColumnCollection.Add throw DuplicateNameException.
    ''' </summary>
    Private Sub SubDataTable_set()

        SubDataTable_Tenpo()
        SubDataTable_bumon()
        SubDataTable_maker()
        SubDataTable_Class()
        SubDataTable_Siire()
        SubDataTable_Hinban()
        SubDataTable_Tanto()
        SubDataTable_Sname()
        SubDataTable_RegMF()
        SubDataTable_MixMT()
        SubDataTable_Err_Chk()


    End Sub

    ''' <summary>
    ''' Builds the store table with an integer CD primary key and an NM name column that defaults to
    ''' an empty string. It then fills the table through the store object filtered by the configured
    ''' company.
    ''' </summary>
    Private Sub SubDataTable_Tenpo()
        Dim dcKey(0) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbTenpo.Columns.Add("CD", GetType(Integer))
        ' The primary key is what lets Rows.Find in FncTenpo_Check and FncTenpo_NM_Get look up a
        ' store code. Without a key, Find throws MissingPrimaryKeyException.
        gdtbTenpo.PrimaryKey = dcKey

        gdtbTenpo.Columns.Add("NM", GetType(String)).DefaultValue = ""

        '***** Where設定 *****
        With gobjTenpo
            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbTenpo)
        End With

        ' The combo box is bound after the fill, and it shows NM for each store row.
        Me.CboTENPO.DataSource = gdtbTenpo
        Me.CboTENPO.DisplayMember = "NM"

    End Sub

    ''' <summary>
    ''' The department table is keyed on an integer CD so FncBumon_Check can find a code, and the
    ''' fill is filtered by company.
    ''' </summary>
    Private Sub SubDataTable_bumon()
        Dim dcKey(0) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbBumon.Columns.Add("CD", GetType(Integer))
        gdtbBumon.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjBumon
            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbBumon)
        End With

    End Sub

    ''' <summary>
    ''' The maker table is keyed on an integer CD so FncMaker_Check can find a code, and the fill is
    ''' filtered by company.
    ''' </summary>
    Private Sub SubDataTable_maker()
        Dim dcKey(0) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbMaker.Columns.Add("CD", GetType(Integer))
        gdtbMaker.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjMaker
            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbMaker)
        End With

    End Sub
    ''' <summary>
    ''' Same pattern as the other masters: an integer CD key, then a company-filtered fill.
    ''' </summary>
    Private Sub SubDataTable_Class()
        Dim dcKey(0) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbClass.Columns.Add("CD", GetType(Integer))
        gdtbClass.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjClass
            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbClass)
        End With

    End Sub

    Private Sub SubDataTable_Siire()
        Dim dcKey(0) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbSiire.Columns.Add("CD", GetType(Integer))
        gdtbSiire.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjSiire
            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbSiire)
        End With

    End Sub

    ''' <summary>
    ''' The item-number table has a composite key of maker and item number. A Find on it needs both
    ''' values, in that order, and an integer maker with a string item number.
    ''' </summary>
    Private Sub SubDataTable_Hinban()
        Dim dcKey(1) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbHinban.Columns.Add("MAKER", GetType(Integer))
        dcKey(1) = gdtbHinban.Columns.Add("HINBAN", GetType(String))
        gdtbHinban.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjHinban
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbHinban)
        End With
    End Sub

    Private Sub SubDataTable_Tanto()
        Dim dcKey(0) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbTanto.Columns.Add("CD", GetType(Long))
        gdtbTanto.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjTanto
            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbTanto)
        End With

    End Sub

    ''' <summary>
    ''' Two integer parts, Main and Sub, form the key, so a lookup needs both.
    ''' </summary>
    Private Sub SubDataTable_Sname()
        Dim dcKey(1) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbSname.Columns.Add("Main", GetType(Integer))
        dcKey(1) = gdtbSname.Columns.Add("Sub", GetType(Integer))
        gdtbSname.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjSname
            .mintKaisya = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbSname)
        End With

    End Sub
    Private Sub SubDataTable_RegMF()
        Dim dcKey(1) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbRegMF.Columns.Add("TENPO", GetType(Integer))
        dcKey(1) = gdtbRegMF.Columns.Add("REGNO", GetType(Integer))
        gdtbRegMF.PrimaryKey = dcKey

        '***** Where設定 *****
        With gobjRegMF
            .mintKaisya = gintIni会社
            ' Registers are keyed per store by store and register number, and this table is filled
            ' through a different loader than the other masters.
            .FncREGMF_DataTable_Get_2(gdtbRegMF)
        End With

    End Sub

    Private Sub SubDataTable_MixMT()
        Dim dcKey(1) As DataColumn


        '***** Data Column *****
        dcKey(0) = gdtbMixMT.Columns.Add("TENPO", GetType(Integer))
        dcKey(1) = gdtbMixMT.Columns.Add("CD", GetType(Integer))
        gdtbMixMT.PrimaryKey = dcKey


        '***** Where設定 *****
        With gobjMIXMT
            .mintKAISYA = gintIni会社

            .fncSQL_DataTable_Index_Get(gdtbMixMT)
        End With

    End Sub

    ''' <summary>
    ''' The two error tables only get key columns here and are not filled. Slip errors are keyed by
    ''' date, store, register, type and slip number, and line errors add the line number. Adding a
    ''' second row with the same key raises ConstraintException, so each slip or line is recorded
    ''' once.
    ''' </summary>
    Private Sub SubDataTable_Err_Chk()
        Dim dcKey(4) As DataColumn
        Dim dcKey2(5) As DataColumn

        '***** Data Column *****
        dcKey(0) = gdtbDenpErr.Columns.Add("SDATE", GetType(Integer))
        dcKey(1) = gdtbDenpErr.Columns.Add("TENPO", GetType(Integer))
        dcKey(2) = gdtbDenpErr.Columns.Add("REGNO", GetType(Integer))
        dcKey(3) = gdtbDenpErr.Columns.Add("KUBN", GetType(Integer))
        dcKey(4) = gdtbDenpErr.Columns.Add("DENP", GetType(Integer))
        gdtbDenpErr.PrimaryKey = dcKey

        '***** Data Column *****
        dcKey2(0) = gdtbGyoErr.Columns.Add("SDATE", GetType(Integer))
        dcKey2(1) = gdtbGyoErr.Columns.Add("TENPO", GetType(Integer))
        dcKey2(2) = gdtbGyoErr.Columns.Add("REGNO", GetType(Integer))
        dcKey2(3) = gdtbGyoErr.Columns.Add("KUBN", GetType(Integer))
        dcKey2(4) = gdtbGyoErr.Columns.Add("DENP", GetType(Integer))
        dcKey2(5) = gdtbGyoErr.Columns.Add("GYO", GetType(Integer))
        gdtbGyoErr.PrimaryKey = dcKey2

    End Sub


    ''' <summary>
    ''' Returns True for zero, treated as no code entered, and for a code found in the store table.
    ''' It returns False only when a nonzero code is missing, so 0 gives True and an unknown 7 gives
    ''' False.
    ''' </summary>
    Private Function FncTenpo_Check(ByVal intCD As Integer) As Boolean
        Dim Adr(0) As Object
        Dim Wrow As DataRow

        FncTenpo_Check = True
        Adr(0) = Nothing

        If intCD = 0 Then
            Exit Function
        End If

        Adr(0) = intCD

        Wrow = gdtbTenpo.Rows.Find(Adr)

        If Wrow Is Nothing Then
            FncTenpo_Check = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Returns an empty string for zero or an unknown code. Otherwise it returns the NM value of
    ''' the matching store row.
    ''' </summary>
    Private Function FncTenpo_NM_Get(ByVal intCD As Integer) As String
        Dim Adr(0) As Object
        Dim Wrow As DataRow

        FncTenpo_NM_Get = ""
        Adr(0) = Nothing

        If intCD = 0 Then
            Exit Function
        End If

        Adr(0) = intCD

        Wrow = gdtbTenpo.Rows.Find(Adr)

        If Wrow Is Nothing Then
            Exit Function
        End If

        Return CType(Wrow.Item("NM"), String)

    End Function


    ''' <summary>
    ''' Same rule as the store check, applied to the department table: zero counts as valid, and a
    ''' nonzero code must exist.
    ''' </summary>
    Private Function FncBumon_Check(ByVal intCD As Integer) As Boolean
        Dim Adr(0) As Object
        Dim Wrow As DataRow

        FncBumon_Check = True
        Adr(0) = Nothing

        If intCD = 0 Then
            Exit Function
        End If

        Adr(0) = intCD

        Wrow = gdtbBumon.Rows.Find(Adr)

        If Wrow Is Nothing Then
            FncBumon_Check = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Same rule applied to the maker table, keyed on CD only. It does not use the composite maker
    ''' and item-number table.
    ''' </summary>
    Private Function FncMaker_Check(ByVal intCD As Integer) As Boolean
        Dim Adr(0) As Object
        Dim Wrow As DataRow

        FncMaker_Check = True
        Adr(0) = Nothing

        If intCD = 0 Then
            Exit Function
        End If

        Adr(0) = intCD

        Wrow = gdtbMaker.Rows.Find(Adr)

        If Wrow Is Nothing Then
            FncMaker_Check = False
            Exit Function
        End If

    End Function


#End Region
End Class
