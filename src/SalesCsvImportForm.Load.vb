' Runs the form's start-up: starts the common DB class, opens or adopts an Oracle connection, and
' hands that connection and the common DB object to each shared master object in the main module.
' It then copies the system date and the XML initial settings into module globals. Next it reads
' the company master and one settings row, and finally builds the form's DataTables. The order
' matters, because each step uses state the step before it sets on the shared objects.
Option Strict On
Option Explicit On

Imports System.Data
Imports Oracle.DataAccess.Client

Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so handlers elsewhere in the partial class can attach to it with a
    ''' Handles clause.
    ''' </summary>
    Public WithEvents lblTenpoNM As System.Windows.Forms.Label

    ''' <summary>
    ''' Runs once when the form first loads; if common start or the database open fails, a message
    ''' is shown and End stops the whole application at once, so no later step here runs.
    ''' </summary>
    Private Sub mFrmH0596OH_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' *** この部分より下へ処理を記述して下さい *** »

        '共通クラスに
        ModH0596OH_Main.gstrVER = "Ver " & Me.ProductVersion '(製品のバージョン（外部プロパティ）
        ' The startup path is stored and given to the common DB class as mstrPATH before pfc共通開始
        ' runs, so the path is already set when the common start begins.
        ModH0596OH_Main.gstrAPL_PATH = Application.StartupPath() '実行パス
        ModH0596OH_Main.gobjCommDB.mstrPATH = ModH0596OH_Main.gstrAPL_PATH
        If ModH0596OH_Main.gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' If the form's own connection is closed, the common class opens one and the form takes it
        ' over, with mblnDBOpen set True; if the form already holds an open connection, that
        ' connection is pushed into the common class instead and the flag is False.
        If mcnnMate.State = ConnectionState.Closed Then
            'データベースオープン
            If ModH0596OH_Main.gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate   'Add 20140430
            mblnDBOpen = True               'Add 20140430
        Else
            ModH0596OH_Main.gobjCommDB.mcnnMate = mcnnMate   'Add 20140430
            mblnDBOpen = False              'Add 20140430
        End If

        '共通クラス設定
        '共通クラスの初期化が必要
        ModH0596OH_Main.gobjTenpo.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ' Every shared master object, and the store selection form, gets the same connection
        ' object, so this block must follow the open-or-adopt step above; run earlier, they would
        ' receive the connection before it was set.
        ModH0596OH_Main.gobjBumon.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjTanto.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjSiire.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjSystm.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjMaker.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjClass.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjHinban.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjSname.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjSyohn.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjTaxMF.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjRegMF.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjKMF.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        'Add Start 2012/10/10　仕様番号:96770_2
        ModH0596OH_Main.gobjMIXMT.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        'Add End 2012/10/10 
        'Add Start 2016/06/14　仕様番号:122665_2
        ModH0596OH_Main.gobjEOSCD.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        'Add End 2016/06/014 
        ModH0596OH_Main.gFrm店舗選択.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjURTZ.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate
        ModH0596OH_Main.gobjURTZ配列.mcnnMate = ModH0596OH_Main.gobjCommDB.mcnnMate

        '共通クラス設定
        '共通クラスの初期化が必要
        ModH0596OH_Main.gobjTenpo.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ' The same objects also get a reference to the one common DB object; on the store
        ' selection form the field is named gobjcommDB, not mobjcommDB.
        ModH0596OH_Main.gobjBumon.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjTanto.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjSiire.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjSystm.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjMaker.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjClass.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjHinban.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjSname.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjSyohn.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjTaxMF.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjRegMF.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjKMF.mobjcommDB = ModH0596OH_Main.gobjCommDB
        'Add Start 2012/10/10　仕様番号:96770_2
        ModH0596OH_Main.gobjMIXMT.mobjcommDB = ModH0596OH_Main.gobjCommDB
        'Add End 2012/10/10 
        'Add Start 2016/06/14　仕様番号:122665_2
        ModH0596OH_Main.gobjEOSCD.mobjcommDB = ModH0596OH_Main.gobjCommDB
        'Add End 2016/06/014 
        ModH0596OH_Main.gFrm店舗選択.gobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjURTZ.mobjcommDB = ModH0596OH_Main.gobjCommDB
        ModH0596OH_Main.gobjURTZ配列.mobjcommDB = ModH0596OH_Main.gobjCommDB

        'システム日付取得
        ModH0596OH_Main.gobjCommDB.pfcGetSysdate()
        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, so the call must come before these
        ' two reads, which keep the values as the start date and time.
        ModH0596OH_Main.gintSTART_Date = ModH0596OH_Main.gobjCommDB.mintSYSDATE
        ModH0596OH_Main.gintSTART_Time = ModH0596OH_Main.gobjCommDB.mintSYSDATE_Time

        'XML初期設定退避
        ModH0596OH_Main.gintIni会社 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml会社)
        ' The XML settings are copied into module globals; numeric and boolean values go through
        ' CInt, CLng or CBool, which throw InvalidCastException on text they cannot convert, so a
        ' bad value in the settings file stops the load here.
        ModH0596OH_Main.gintIni店舗 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml店舗)
        ModH0596OH_Main.gstrIni名称 = ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml名称
        ModH0596OH_Main.gintIni端末 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml端末)
        ModH0596OH_Main.gstrIni端末名称 = ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml端末名称
        ModH0596OH_Main.glngIni担当者 = CLng(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml担当者)
        ModH0596OH_Main.gintIni複数起動 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml複数起動)
        ModH0596OH_Main.gstrIniオラクル = ModH0596OH_Main.gobjCommDB.Xml初期設定.Xmlオラクル
        ModH0596OH_Main.gstrIniCSV_READ_PATH = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        ModH0596OH_Main.gstrIniCSV_READ_PATHLast = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        ModH0596OH_Main.gintIniCSV_READ_Last = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        ModH0596OH_Main.gstrIniCSV_WRITE_PATH = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        ModH0596OH_Main.gstrIniCSV_WRITE_PATHLast = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        ModH0596OH_Main.gintIniCSV_WRITE_Last = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        ModH0596OH_Main.gstrIniEXCEL_PATH = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        ModH0596OH_Main.gstrIniPDF_PATH = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlPDF_PATH
        ModH0596OH_Main.gstrIniLOG_PATH = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlLOG_PATH
        ModH0596OH_Main.gstrIniLOG = ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlLOG
        ModH0596OH_Main.gintIni端末Level = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml端末Level)
        ModH0596OH_Main.gintIni担当Level = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml担当Level)
        ModH0596OH_Main.gintIniメンテMode = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlメンテMode)
        ModH0596OH_Main.gblnIni実行chk = CBool(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml実行チェック)
        ModH0596OH_Main.gintIniSuperPassWord = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlSuperPassWord)
        ModH0596OH_Main.gintIniPrintNo = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlPrintNo)
        ModH0596OH_Main.gintIni検索 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml検索)
        ModH0596OH_Main.gintIni処理店舗 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml処理店舗)
        ModH0596OH_Main.gstrIniプリンター = ModH0596OH_Main.gobjCommDB.Xml初期設定.Xmlプリンター
        ModH0596OH_Main.gintIni週開始曜日 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml週開始曜日)
        ModH0596OH_Main.gintIni下代表示 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml下代表示)
        ModH0596OH_Main.gintIniTotalPage = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.XmlTotalPage)
        ModH0596OH_Main.gintIni履歴実行 = CInt(ModH0596OH_Main.gobjCommDB.Xml初期設定.Xml履歴実行)

        ' Reset to 0 first so it stays 0 when the company master read below fails.
        mintHasu = 0
        '会社マスタ
        With ModH0596OH_Main.gobjSystm
            '条件を設定する
            Call .subシステム_Clear_All()
            ' subシステム_Clear_All clears the buffer, and the company code from the settings is then
            ' set in row 0 as the key that fncシステム_get reads by.
            .mudtSYSTM(0).mintKAISYA = ModH0596OH_Main.gintIni会社
            '会社マスタから読込
            If .fncシステム_get() Then
                ' Add Start 2011/11/08 集計端数 複数行集計(仮)
                mintHasu = .mudtSYSTM(0).mintHASU
                ' Add End 2011/11/08 集計端数 複数行集計(仮)

                ' **　売上日はレジ用取引年月日（1〜99)　*** Ver.11.21.02.00 "WHERE URIHD.DATA_KBN = " & CInt(cfSGYO.売上)３桁しかない為レジ用取引年月日か
                ModH0596OH_Main.gintURDENGYO = .mudtSYSTM(0).mintURDENGYO
                ' A stored value of 0 becomes 98, and any other value is lowered by 2; for
                ' example, a stored 10 gives 8. If the company read fails, gintURDENGYO is left
                ' unchanged.
                If ModH0596OH_Main.gintURDENGYO = 0 Then            '0データの場合
                    ModH0596OH_Main.gintURDENGYO = 98
                Else
                    ModH0596OH_Main.gintURDENGYO = ModH0596OH_Main.gintURDENGYO - 2
                End If
            End If
        End With

        'Add Start 2014/07/10 No.1337
        '基本情報マスタ　商品登録時、店舗を固定する設定
        ModH0596OH_Main.gobjSyohn.mintSyohnTenpoLock = 0
        ' The lock defaults to 0 above and keeps that value unless this lookup, keyed by company
        ' code, main 999 and sub 40, finds a row.
        With ModH0596OH_Main.gobjSname
            .mudtSNAME(0).mintKAISYA = ModH0596OH_Main.gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get() = True Then
                ' CInt rounds the decimal VALUE1 to the nearest whole number, with halves going to
                ' the even number, so 1.5 gives 2 and 0.5 gives 0.
                ModH0596OH_Main.gobjSyohn.mintSyohnTenpoLock = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        'Add End   2014/07/10 No.1337

        'EOSCD,SYOHNのDataTable設定
        SubEOSCDSYOHN_DataTable_Set()
        '共通クラス初期値設定
        SubDataTable_set()

        ' *** この部分より上へ処理を記述して下さい *** »

    End Sub

End Class
