' Imports sales records already parsed into gudtURTZ (indexed from 1 by input line) into the URTZM
' and URTZT tables, and copies history rows when the settings ask for it. Fnc実行処理_Main first sizes
' the shared gobjURTZ配列 arrays with SubURTZ_配列_Max_Get and then fills them with
' SubURTZ_配列_Data_set. It inserts them inside the single transaction held in mtrnOracle, which it
' also hands to gobjURTZ配列, and commits only if every insert succeeded. Fnc実行後処理 then closes the
' open files, sorts every input line into the OK or NG result CSV and deletes the input file. The
' remaining routines logically delete one store/date/register's rows in their own transaction and
' fill txtSDATE from a calendar dialog.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Color
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Document.Section

Partial Public Class SalesCsvImportForm
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the URTZT array slot at the current gintUrtzT_Co index from record intLine, with
    ''' intGyo as the row number; it does not advance gintUrtzT_Co itself. DATA-1 takes the running
    ''' total gdecURKEIS, the other DATA fields are zeroed and both memos get a single space.
    ''' </summary>
    Private Sub SubURTZT_配列_Set2(ByVal intLine As Integer, ByVal intGyo As Integer)
        With gudtURTZ(intLine)
            gobjURTZ配列.TmintKAISYA(gintUrtzT_Co) = gintIni会社                        ' 会社
            gobjURTZ配列.TmintSDATE(gintUrtzT_Co) = .mintSDATE                          ' 処理日
            gobjURTZ配列.TmintTENPO(gintUrtzT_Co) = .mintTENPO                          ' 店舗
            gobjURTZ配列.TmintREGNO(gintUrtzT_Co) = .mintREGNO                          ' レジ№
            gobjURTZ配列.TmintKUBN(gintUrtzT_Co) = .mintKUBN                            ' 操作区分        
            gobjURTZ配列.TmlngKYAKU(gintUrtzT_Co) = .mlngKYAKU                          ' 客層
            gobjURTZ配列.TmlngCCD(gintUrtzT_Co) = .mlngCCD                              ' CCD№
            gobjURTZ配列.TmintDDATE(gintUrtzT_Co) = .mintDDATE                          ' チケット日
            gobjURTZ配列.TmintDENP(gintUrtzT_Co) = .mintDENP                            ' 伝票№
            gobjURTZ配列.TmintGYO(gintUrtzT_Co) = intGyo                                ' 行№
            '担当者チェック
            If gudt項目Data(13).intFlag = 1 Then
                gobjURTZ配列.TmlngTANTO(gintUrtzT_Co) = .mlngTANTO                      ' 担当者
            Else
                gobjURTZ配列.TmlngTANTO(gintUrtzT_Co) = CType(CntHP.mcntHP_NAME(8), Long)
            End If
            gobjURTZ配列.TmintKYKSO(gintUrtzT_Co) = .mintKYKSO                          ' 客層パラメータ層
            gobjURTZ配列.TmintUTIME(gintUrtzT_Co) = .mintUTIME                          ' 更新時間
            gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 1                                   ' データ区分   
            gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gdecURKEIS                          ' DATA-1
            gobjURTZ配列.TmDecDATA2(gintUrtzT_Co) = 0                                   ' DATA-2
            gobjURTZ配列.TmDecDATA3(gintUrtzT_Co) = 0                                   ' DATA-3
            gobjURTZ配列.TmDecDATA4(gintUrtzT_Co) = 0                                   ' DATA-4
            gobjURTZ配列.TmDecDATA7(gintUrtzT_Co) = 0                                   ' DATA-7
            gobjURTZ配列.TmDecDATA8(gintUrtzT_Co) = 0                                   ' DATA-8
            gobjURTZ配列.TmDecDATA9(gintUrtzT_Co) = 0                                   ' DATA-9
            gobjURTZ配列.TmDecDATA10(gintUrtzT_Co) = 0                                  ' DATA-10
            gobjURTZ配列.TmDecDATA11(gintUrtzT_Co) = 0                                  ' DATA-11
            gobjURTZ配列.TmDecDATA12(gintUrtzT_Co) = 0                                  ' DATA-12
            gobjURTZ配列.TmDecDATA13(gintUrtzT_Co) = 0                                  ' DATA-13
            gobjURTZ配列.TmstrMEMO1(gintUrtzT_Co) = " "                                 ' メモ-1
            gobjURTZ配列.TmstrMEMO2(gintUrtzT_Co) = " "                                 ' メモ-2
            gobjURTZ配列.TmintSENDFLAG(gintUrtzT_Co) = 0                                ' 送信フラグ
        End With
    End Sub

	''' <summary>
	''' Returns False only when Fnc実行後処理_Go does, and in that case the input file is kept.
	''' </summary>
	Private Function Fnc実行後処理() As Boolean
		Fnc実行後処理 = True
        '入力ファイルのクローズ
        If gblnRead_File_Lock = True Then
            Fs_READ.Close()
            gblnRead_File_Lock = False
        End If
        '出力ファイルのクローズ
		If gblnOK_File_Lock = True Then
            Fs_OK.Close()
            gblnOK_File_Lock = False
        End If
        If gblnNG_File_Lock = True Then
            Fs_NG.Close()
            gblnNG_File_Lock = False
        End If

        If Fnc実行後処理_Go() = True Then
            ' The input file is deleted only after every line has been copied to the OK or NG
            ' file.
            Dim fleTarget As System.IO.FileInfo = New System.IO.FileInfo(gstrReadFile)
            fleTarget.Delete()
        Else
            Fnc実行後処理 = False
        End If
	End Function

	''' <summary>
	''' Re-reads the input file line by line and writes each line, prefixed with its status, to the
	''' OK or NG CSV through gobjCommDB. The line counter matches the gudtURTZ index, so record N
	''' holds the result for data line N.
	''' </summary>
	Private Function Fnc実行後処理_Go() As Boolean
		Fnc実行後処理_Go = True
        Dim stfinp As System.IO.StreamReader
        Dim strLine As String
		Dim intLine As Integer
		intLine = 0
		stfinp = New System.IO.StreamReader(gstrReadFile, System.Text.Encoding.Default)

		CntFP.mcntFPstrMsg = "後処理中です。"
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()

		'件数計算の初期化
		CntFP.mcntFPintPbar(0) = CType(Trim(Me.lblRead_Co.Text), Integer)
		CntFP.mcntFPintPbar(1) = 0
		CntFP.cntsubFP_Disp(6)
		CntFP.Refresh()

		'入力ファイルチェック 2007/11/04
		If gint1LineFlag > 0 And gint2LineFlag > 0 Then
			intLine = -2
			GoTo Fnc実行後処理_End
		ElseIf gint1LineFlag > 0 Then
			intLine = -1
			GoTo Fnc実行後処理_End
		ElseIf gint2LineFlag > 0 Then
			intLine = -1
			GoTo Fnc実行後処理_End
		End If
		' Jumps to the end-of-file test before the first read, so an empty file writes nothing.
		GoTo Fnc実行後処理_End

Fnc実行後処理_Main:
		strLine = stfinp.ReadLine
		intLine = intLine + 1
		If intLine > 0 Then
			'エラーデータかの判定
			If gudtURTZ(intLine).mintERR = 0 Then
				gobjCommDB.mstrCSV_Write_File_Name = gstrOKFile
				' An OK line is "正常", the line number, the 8-digit processing date, the processing
				' time and the original line. The time is an HHmmss integer padded to eight
				' digits, so 93005 becomes "00093005".
				strLine = "正常" & "," & Format(intLine, "#0") & "," & _
				 Format(gudtURTZ(intLine).mintSyoriDate, "00000000") & "," & _
				 Format(gudtURTZ(intLine).mintSyoriTime, "00000000") & "," & _
				 strLine
				gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strLine)
			Else
				gobjCommDB.mstrCSV_Write_File_Name = gstrNGFile
				' mintERR 9 marks records that the insert pass skipped (it takes only values below
				' 9); any other nonzero value is labelled a processing error. Commas are removed
				' from the error text so that it does not add extra CSV columns.
				If gudtURTZ(intLine).mintERR = 9 Then
					strLine = "未処理エラー" & "," & Format(intLine, "#0") & "," & Replace(gudtURTZ(intLine).mstrErr, ",", "") & "," & strLine
				Else
					strLine = "処理エラー" & "," & Format(intLine, "#0") & "," & Replace(gudtURTZ(intLine).mstrErr, ",", "") & "," & strLine
				End If
				gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strLine)
			End If
			CntFP.mcntFPintPbar(1) = intLine
			CntFP.cntsubFP_Disp(6)
		End If
Fnc実行後処理_End:
		' Peek returning -1 means end of file; otherwise control goes back to read the next line.
		If stfinp.Peek <> -1 Then
			GoTo Fnc実行後処理_Main
		End If
		stfinp.Close()
		CntFP.mcntFPstrMsg = ""
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()
    End Function
	
	Private Sub SubDelete_Syori()
		Dim strMsg As String '  確認メッセージ用
		Dim iRtn As DialogResult '  MessageBoxの戻り値を受ける
		
		'確認メッセージ表示
        strMsg = "データーを削除してもよいですか"
        iRtn = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
		'「はい」が選択されたとき
		If iRtn <> DialogResult.No Then
            mtrnOracle = mcnnMate.BeginTransaction  ' トランザクション開始
            ' There is no Rollback here on failure, because FncSQL_Write_Exec_NO has already
            ' rolled back the transaction when an update failed.
            If FncDelete_Syori_Go() = True Then
                mtrnOracle.Commit()
                MsgBox("削除されました。")
            Else
                MsgBox("削除できませんでした。")
            End If
        End If
	End Sub
	
	''' <summary>
	''' Runs the URTZM update and then the URTZT update, and stops at the first failure, so URTZT is
	''' not touched if URTZM fails.
	''' </summary>
	Private Function FncDelete_Syori_Go() As Boolean
		FncDelete_Syori_Go = True
		If FncUrtzm_Delete = True Then
		Else
			FncDelete_Syori_Go = False
			Exit Function
		End If
		If FncUrtzt_Delete = True Then
		Else
			FncDelete_Syori_Go = False
			Exit Function
		End If
	End Function
	
	''' <summary>
	''' Deletion is logical: DELDATE is set to today's yyyyMMdd and the change date and time are
	''' stamped. Only rows whose DELDATE is still 0 match, so rows deleted earlier keep their first
	''' deletion date.
	''' </summary>
	Private Function FncUrtzm_Delete() As Boolean
		Dim strSQL As String
		strSQL = ""
        strSQL = strSQL & " UPDATE URTZM  SET  "
		strSQL = strSQL & "  DELDATE    = " & Format(Now, "yyyyMMdd")
		strSQL = strSQL & " ,KOSDATE    = " & Format(Now, "yyyyMMdd")
		strSQL = strSQL & " ,KOSTIME    = " & Format(Now, "HHmmss")
		strSQL = strSQL & "   WHERE KAISYA  = " & gintIni会社
		strSQL = strSQL & "     AND TENPO   = " & gintTenpoH
		strSQL = strSQL & "     AND S_DATE  = " & gintSdateH
		strSQL = strSQL & "     AND REGNO   = " & gintRegnoH
		strSQL = strSQL & "     AND DELDATE = 0 "
		FncUrtzm_Delete = FncSQL_Write_Exec_NO(strSQL)
	End Function
	
	''' <summary>
	''' Same logical delete as FncUrtzm_Delete, applied to the detail table with the same company,
	''' store, date and register keys.
	''' </summary>
	Private Function FncUrtzt_Delete() As Boolean
		Dim strSQL As String
		strSQL = ""
        strSQL = strSQL & " UPDATE URTZT SET "
		strSQL = strSQL & "  DELDATE    = " & Format(Now, "yyyyMMdd")
		strSQL = strSQL & " ,KOSDATE    = " & Format(Now, "yyyyMMdd")
		strSQL = strSQL & " ,KOSTIME    = " & Format(Now, "HHmmss")
		strSQL = strSQL & "   WHERE KAISYA  = " & gintIni会社
		strSQL = strSQL & "     AND TENPO   = " & gintTenpoH
		strSQL = strSQL & "     AND S_DATE  = " & gintSdateH
		strSQL = strSQL & "     AND REGNO   = " & gintRegnoH
		strSQL = strSQL & "     AND DELDATE = 0 "
		FncUrtzt_Delete = FncSQL_Write_Exec_NO(strSQL)
	End Function

    '=============================================================================
    ' 機能      : Oracle用SQL文実行(データ追加・変更)処理関数
    '
    ' 返り値    :True    = 成功、False  = 失敗
    '
    ' 機能説明  :mcmdMateコマンドでcnnMateコネクションに対し、SQLを実行する（更新系）
    '=============================================================================
    Public Function FncSQL_Write_Exec_NO(ByVal strSQL As String) As Boolean
        ' The command is bound to mtrnOracle on every call, so each statement joins the
        ' transaction the caller opened.
        Try
            mcmdMate.Transaction = mtrnOracle
            With mcmdMate
                .CommandType = System.Data.CommandType.Text
                .Connection = mcnnMate
                .CommandText = strSQL
            End With
            mcmdMate.ExecuteNonQuery()
            FncSQL_Write_Exec_NO = True

        Catch ex As Exception
            ' Any failure rolls back the whole transaction, not just this statement, so callers
            ' must not Commit after a False result. The SQL text is logged.
            mtrnOracle.Rollback()
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
            FncSQL_Write_Exec_NO = False
        End Try
    End Function

	Private Sub txtSDATE_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSDATE.DoubleClick
		subHome_Key_Down(153) 'カレンダー起動
	End Sub
	
	Private Sub subCalendar_Syori()
		Dim Frm As FrmMCalendar.mFrmMCalendar
		Frm = New FrmMCalendar.mFrmMCalendar
		
		' Values 1 to 7 map to Sunday through Saturday; any other value leaves the calendar's own
		' default first day.
		Select Case gintIni週開始曜日
			Case 1
				Frm.mclMCalendar1.FirstDayOfWeek = System.Windows.Forms.Day.Sunday
			Case 2
				Frm.mclMCalendar1.FirstDayOfWeek = System.Windows.Forms.Day.Monday
			Case 3
				Frm.mclMCalendar1.FirstDayOfWeek = System.Windows.Forms.Day.Tuesday
			Case 4
				Frm.mclMCalendar1.FirstDayOfWeek = System.Windows.Forms.Day.Wednesday
			Case 5
				Frm.mclMCalendar1.FirstDayOfWeek = System.Windows.Forms.Day.Thursday
			Case 6
				Frm.mclMCalendar1.FirstDayOfWeek = System.Windows.Forms.Day.Friday
			Case 7
				Frm.mclMCalendar1.FirstDayOfWeek = System.Windows.Forms.Day.Saturday
		End Select
		
		Dim po As System.Drawing.Point
		Dim ob As System.Windows.Forms.TextBox
		ob = Nothing
		
		Frm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		' The calendar opens on the typed date only if, with the slashes removed, the text is
		' numeric and re-formats as 0000/00/00 into a valid date; otherwise it opens on
		' gintSTART_Date.
		If IsNumeric(Replace(txtSDATE.Text, "/", "")) AndAlso IsDate(Format(CLng(Replace(txtSDATE.Text, "/", "")), "0000/00/00")) = True Then
			'フォーマッチが正常の場合(Nowを設定しない)
			Frm.mclMCalendar1.SelectionEnd = CDate(Format(Format(CInt(Replace(txtSDATE.Text, "/", "")), "0000/00/00")))
		Else
			'フォーマッチが正常でない場合(Nowを設定する)
			Frm.mclMCalendar1.SelectionEnd = CDate(Format(gintSTART_Date, "0000/00/00"))
		End If
		Frm.Text = "年月日の選択"
		ob = txtSDATE
		If ob Is Nothing = False Then  'オブジェクト指定がある時は、その座標
			' Places the dialog just below the text box, in screen coordinates; this overrides the
			' CenterScreen setting above.
			po = ob.PointToScreen(New System.Drawing.Point(0, ob.Height))
			Frm.Location = po
		End If
		Frm.ShowDialog(Me)
		' The text box changes only when the dialog reports that a date was chosen.
		If Frm.mblnOutFlag Then
            txtSDATE.Text = Format(Frm.mdtmOutDate, "yyyy/MM/dd")
		End If
		Frm = Nothing
		Me.Refresh()
	End Sub
	
	Private Function Fnc実行処理() As Boolean
		Fnc実行処理 = True
		Fnc実行処理 = Fnc実行処理_Main
	End Function
	
	Private Function Fnc実行処理_Main() As Boolean
		Fnc実行処理_Main = True
		gintWrite_Co = 0
		gintTouroku_Co = 0
		lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
        lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")
		
		gobjCommDB.psbログ出力("実行処理開始しました。")
		
		CntFP.mcntFPstrMsg = "実行処理中です。"
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()
		
		' The order matters: the counts from SubURTZ_配列_Max_Get size the arrays, and
		' SubURTZ_配列_Data_set must fill them before the inserts read them.
		With gobjURTZ配列
            '配列クリア
            .SubUrtzM_配列_Clear()
            .SubUrtzT_配列_Clear()
            gintUrtzM_Max = 0
            gintUrtzT_Max = 0
            SubURTZ_配列_Max_Get()
            .SubUrtzM_配列_ReDim(gintUrtzM_Max)
            .SubUrtzT_配列_ReDim(gintUrtzT_Max)
            ' Both slot counters are reset to -1 before the fill pass.
            gintUrtzM_Co = -1
            gintUrtzT_Co = -1
            SubURTZ_配列_Data_set()
            ' The same transaction object is given to gobjURTZ配列 so that its inserts and the later
            ' Commit cover the same work.
            mtrnOracle = mcnnMate.BeginTransaction
            gobjURTZ配列.mtrnOracle = mtrnOracle
            .gintMax = gintUrtzM_Max
            ' URTZT is inserted only if URTZM succeeded. gintMax is switched to the size of each
            ' array before the insert that reads it.
            If .FncURTZM_InSert配列 = True Then
                .gintMax = gintUrtzT_Max
                If .FncURTZT_InSert配列 = True Then
                Else
                    Fnc実行処理_Main = False
                End If
            Else
                Fnc実行処理_Main = False
            End If
            '履歴の処理
            If Fnc実行処理_Main = True Then
                ' History rows (URPRM, then URPRT) are written only when gintIni履歴実行 is 1 and both
                ' main inserts succeeded.
                If gintIni履歴実行 = 1 Then
                    .gintMax = gintUrtzM_Max
                    If .FncURPRM_InSert配列 = True Then
                        .gintMax = gintUrtzT_Max
                        If .FncURPRT_InSert配列 = True Then
                        Else
                            Fnc実行処理_Main = False
                        End If
                    Else
                        Fnc実行処理_Main = False
                    End If
                End If
            End If
		End With
        lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
        lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")

        CntFP.mcntFPstrMsg = ""
		CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        ' Commit happens only on full success. Result CSV writing and deletion of the input file
        ' run only after the commit.
        If Fnc実行処理_Main = True Then
            mtrnOracle.Commit()
        End If

        If Fnc実行処理_Main = True Then
			Fnc実行処理_Main = Fnc実行後処理
		End If

        If Fnc実行処理_Main = True Then
            If gblnAutoRun = False Then
                MsgBox("実行処理を終了しました。")
                gobjCommDB.psbログ出力("実行処理を終了しました。")
            Else
                gobjCommDB.psbログ出力("実行処理を終了しました。")
                ' In an automatic run, no message is shown; FrmH0596OH_Shown closes the form.
            End If

        Else
            If gblnAutoRun = False Then
                MsgBox("実行中にエラーが発生しました。")
                gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
            Else
                gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
            End If
        End If

        ' Function key 12 is disabled and the function-key display is refreshed, on both success
        ' and error.
        Me.Fkey(12) = False
        Call subFkey_Function()
	End Function
	
	''' <summary>
	''' Counts the slots needed before the arrays are allocated, covering only records with mintERR
	''' below 9. Each such record needs one URTZM slot plus mintSETKB_CO more. Slip records
	''' (mintLine 999) also add URTZT slots through subURTZT_Max_get.
	''' </summary>
	Private Sub SubURTZ_配列_Max_Get()
		Dim intI As Integer
		
		intI = CInt(lblRead_Co.Text)
		
		For i = 1 To intI
			If gudtURTZ(i).mintERR < 9 Then
                gintUrtzM_Max = gintUrtzM_Max + 1                       'URTZM(単票数)
                gintUrtzM_Max = gintUrtzM_Max + gudtURTZ(i).mintSETKB_CO    '  〃
                '税区分＆客層単位(単票内に複数行存在するため)
                If FncMax_Get_Main(i) = True Then
                Else
                End If
			End If
		Next 
	End Sub

	Private Function FncMax_Get_Main(ByVal intLine As Integer) As Boolean
		FncMax_Get_Main = True
		With gudtURTZ(intLine)
            If .mintLine = 999 Then
                subURTZT_Max_get(intLine)
            End If
		End With
	End Function
	
	''' <summary>
	''' Adds one URTZT slot for the record itself, plus either one dummy slot when the ten totals
	''' sum to 0, or one slot for each nonzero total. With KEI1 = 100 and KEI3 = -50 the sum is 50,
	''' so 1 + 2 = 3 slots. With KEI1 = 100 and KEI2 = -100 the sum is 0, so only 1 + 1 = 2 slots.
	''' </summary>
	Private Sub subURTZT_Max_get(ByVal intLine As Integer)
		Dim decKEI As Decimal
		With gudtURTZ(intLine)
			gintUrtzT_Max = gintUrtzT_Max + 1
			decKEI = .mdecKEI1 + .mdecKEI2 + .mdecKEI3 + .mdecKEI4 + .mdecKEI5 + .mdecKEI6 + .mdecKEI7 + .mdecKEI8 + .mdecKEI9 + .mdecKEI10
            If decKEI = 0 Then '合計値が０の時は、ダミーデータの作成
                gintUrtzT_Max = gintUrtzT_Max + 1
            Else
                If .mdecKEI1 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI2 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI3 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI4 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI5 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI6 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI7 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI8 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI9 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI10 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
            End If
		End With
	End Sub
	
	''' <summary>
	''' Walks the same record range and filter as SubURTZ_配列_Max_Get, so the fill stays within the
	''' sizes allocated from it.
	''' </summary>
	Private Sub SubURTZ_配列_Data_set()
		Dim intI As Integer
		intI = CInt(lblRead_Co.Text)

		gintWrite_Co = 0
		gintTouroku_Co = 0
        gintUrtzM_Co = -1
        gintUrtzT_Co = -1
		For i = 1 To intI
			If gudtURTZ(i).mintERR < 9 Then
				gintWrite_Co = gintWrite_Co + 1
				If FncWrite_Item_main(i) = True Then
                    ' The processing date and time stamped here are what Fnc実行後処理_Go writes into
                    ' each OK line.
                    gudtURTZ(i).mintSyoriDate = CInt(Format(Now, "yyyyMMdd"))
                    gudtURTZ(i).mintSyoriTime = CInt(Format(Now, "HHmmss"))
                Else
                End If
			End If
			' The labels refresh whenever the count is a multiple of 100, including 0, so they
			' also refresh on every record until the first count.
			If (gintWrite_Co Mod 100) = 0 Then
                lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
                lblSyori_Co.Refresh()
            End If
			If (gintTouroku_Co Mod 100) = 0 Then
                lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")
                lblTouroku_Co.Refresh()
            End If
			CntFP.mcntFPintPbar(1) = i
			CntFP.cntsubFP_Disp(6)
		Next 
	End Sub

	Private Function FncWrite_Item_main(ByVal intLine As Integer) As Boolean
		FncWrite_Item_main = True
		With gudtURTZ(intLine)
			' A slip record (mintLine 999) builds both the header and the detail rows. The running
			' totals are then zeroed so that the next slip's detail rows start from 0.
			If .mintLine = 999 Then '納品書データ

                subURTZM_Set(intLine)
                subURTZT_Set(intLine)


                gdecKOSU = 0 '個数の初期化//ADD 2009/01/29
                gdecURKEIS = 0 'URKEISの初期化//ADD 2009/01/29
                gdecNEBK = 0 '値引き金額の初期化//ADD 2009/01/29
                gdecSTAX_ALL = 0 '消費税額の初期化
                gdecUTAX_ALL = 0 '内消費税額の初期化
                gdecHTAX_ALL = 0 '外消費税額の初期化
                gdecSTAX = 0 '消費税額の初期化
                gdecUTAX = 0 '内消費税額の初期化
            Else
                ' Non-slip records add only URTZM rows.
                subURTZM_Set(intLine)
            End If
		End With
	End Function
End Class
