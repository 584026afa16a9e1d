' Resets the sales CSV import screen, deletes old OK output files by age, and runs a PDF save
' dialog through the shared gobjCommDB helper. The reset takes label names and default values from
' gudt項目Data entries 151 to 154 and file paths from globals. It then applies the Fkey flags
' through subFkey_Function and clears the CntFP message and progress displays. The PDF routine
' configures gobjCommDB, shows the dialog, then turns the returned status into a status-bar
' message.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.SectionReportModel

Imports System.IO
Imports System.Runtime.InteropServices


Partial Public Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the screen back to its start state: file boxes come from the global paths, count labels
    ''' go blank, and focus ends on the store code box.
    ''' </summary>
    Public Sub sub画面初期化()

        ' 各種値クリア
        txtRead_File.Text = gstrReadFile
        txtOK_File.Text = gstrOKFile
        txtNG_File.Text = gstrNGFile

        lblRead_Co.Text = ""
        OkCountLabel.Text = ""
        lblOKNG_Co.Text = ""
        NgCountLabel.Text = ""
        lblSyori_Co.Text = ""

        ' エラーデータがある場合、メッセージ表示する
        If System.IO.File.Exists(gstrNGFile) = True Then
            lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Else
            lblERR_Memo.Text = ""
        End If

        If gint1LineFlag = 1 AndAlso gstr種別 = "" Then
        End If

        If gint2LineFlag = 1 Then
        End If

        lblTouroku_Co.Text = ""

        ' The store-selection form gets its name text before subProc_Ｇ全解除 is called on it.
        gFrm店舗選択.mstr名称 = "対象店舗自由"
        gFrm店舗選択.subProc_Ｇ全解除()

        lblTenpo.Text = gudt項目Data(151).strName
        ' Format with "0" writes the stored number as plain digits (a flag of 3 gives "3"), so the
        ' CInt on the next line always receives an integer string here.
        txtTENPO.Text = Format(gudt項目Data(151).intFlag, "0")
        lblTenpoNM.Text = FncTenpo_NM_Get(CInt(txtTENPO.Text))

        lblREGNO.Text = gudt項目Data(152).strName
        txtREGNO.Text = Format(gudt項目Data(152).intFlag, "0")

        lblSDATE.Text = gudt項目Data(153).strName
        ' Unlike the other three entries, the date always starts at today rather than at a stored
        ' value.
        txtSDATE.Text = Format(Now, "yyyy/MM/dd")

        lblMeisai.Text = gudt項目Data(154).strName
        txtMeisai.Text = Format(gudt項目Data(154).intFlag, "0")

        ' Only the indices set here are changed; subFkey_Function runs after all of them, so it
        ' sees the final set of flags.
        Fkey(1) = True
        Fkey(3) = True
        Fkey(5) = False
        Fkey(4) = True
        Fkey(6) = False
        Fkey(7) = False
        Fkey(8) = False
        Fkey(10) = True
        Fkey(9) = True
        Fkey(11) = True
        Fkey(12) = False
        Fkey(13) = True
        Fkey(17) = True

        Fkey(21) = True

        Call Me.subFkey_Function()

        ' Mode 5 redraws the message text and mode 6 redraws the two progress values, so each
        ' display is refreshed only after its field is set.
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        CntFP.mcntFPintPbar(0) = 0
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

        txtTENPO.Focus()
        txtTENPO.SelectAll()

    End Sub

    ''' <summary>
    ''' Deletes the OK files (folder of entry 202, name of entry 202 & "_yyyyMMdd.csv") dated more
    ''' than entry 202's Flag days before today. A Flag of 0 keeps them all.
    ''' </summary>
    Private Sub SubOK_File_Delete()
        ' The cutoff is today minus Flag days as yyyyMMdd; eight-digit yyyyMMdd strings sort in
        ' date order, so the string comparison below matches date order.
        Dim strLimit As String = Format(Now.AddDays(-gudt項目Data(202).intFlag), "yyyyMMdd")
        Dim strDate As String

        If gudt項目Data(202).intFlag = 0 OrElse Not Directory.Exists(gudt項目Data(202).strDummy) Then Exit Sub
        ' With a name of "SALES" the pattern is "SALES_*.csv", and the Substring skips 5
        ' characters plus the underscore to leave the date part.
        For Each strFile As String In Directory.GetFiles(gudt項目Data(202).strDummy, gudt項目Data(202).strName & "_*.csv")
            strDate = Path.GetFileNameWithoutExtension(strFile).Substring(gudt項目Data(202).strName.Length + 1)
            ' Only an exactly eight-digit suffix is compared; a file dated exactly on the cutoff
            ' is kept because the test is strictly less than.
            If strDate Like "########" AndAlso strDate < strLimit Then
                File.Delete(strFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the dialog status: 0 saved, 1 cancelled, 2 invalid destination, anything else other.
    ''' It shows message 29, 21, 22 or 20 to match.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        ' 初期処理
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        ' The default name is the spaceless title, an underscore, gstrPGMID and ".PDF".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' ＣＳＶ書込み画面表示
        gobjCommDB.pfcCSV_Write_Main()

        ' Read only after the save dialog returns, because it sets the status.
        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status

        ' 書込み状況表示
        Select Case intStatus
            Case 0                  ' YES

                With gobjCommDB
                    ' The message text changes only when FncGET_MSG returns True; otherwise
                    ' cntsubFP_Disp shows whatever text CntFP already held.
                    If .FncGET_MSG(29, 29) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP.cntsubFP_Disp(5)

            Case 1                  ' キャンセル
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                    CntFP.cntsubFP_Disp(5)
                End With

            Case 2                  ' 書込み先が無効(存在しない、書込み不可など)

                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                    CntFP.cntsubFP_Disp(5)
                End With

            Case Else               ' その他
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                    CntFP.cntsubFP_Disp(5)
                End With

        End Select

        ' 書込み状況を返す
        Return intStatus

    End Function


#Region " XmlData構造体 "
    ''' <summary>
    ''' A structure of string fields only; nothing in this part reads or writes it.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml種別 As String
        Public Xmlヘダー As String
        Public Xml処理日付 As String
        Public Xml店舗 As String
        Public Xmlレジ As String
        Public Xml区分 As String
        Public Xml履歴 As String
        Public Xmlカード As String
        Public Xml伝票日付 As String
        Public Xml伝票番号 As String
        Public Xml行番号 As String
        Public Xml担当者 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml部門 As String
        Public Xml部門客数 As String
        Public Xml商品 As String
        Public Xmlミックス As String
        Public Xml委託 As String
        Public Xml特売 As String
        Public Xml税区分 As String
        Public Xml数量 As String
        Public Xml原価 As String
        Public Xml原価S As String
        Public Xml売価 As String
        Public Xml売価S As String
        Public Xml売上売価 As String
        Public Xml売上売価S As String
        Public Xml原価合計 As String
        Public Xml原価合計S As String
        Public Xml売価合計 As String
        Public Xml売価合計S As String
        Public Xml売上売価合計 As String
        Public Xml売上売価合計S As String
        Public Xml値引区分 As String
        Public Xml値引 As String
        Public Xml値引S As String
        Public Xml小計按分 As String
        Public Xmlミックス按分 As String
        Public Xml税金按分 As String
        Public Xml客層 As String
        Public Xml客層1 As String
        Public Xml売上時刻 As String
        Public Xml在庫更新 As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xmlカラー名称 As String
        Public Xmlサイズ名称 As String
        Public XmlDummy As String
        Public Xml計1 As String
        Public Xml計2 As String
        Public Xml計3 As String
        Public Xml計4 As String
        Public Xml計5 As String
        Public Xml計6 As String
        Public Xml計7 As String
        Public Xml計8 As String
        Public Xml計9 As String
        Public Xml計10 As String
        Public XmlCREDIT_No As String
        Public XmlCREDIT_KAI As String
        Public Xml店舗初期 As String
        Public Xmlレジ初期 As String
        Public Xml対象日付 As String
        Public Xml明細開始 As String
        Public Xml読込ファイル As String
        Public Xml正常ファイル As String
        Public Xmlエラーファイル As String
        Public Xml帳票ヘッダーA As String
        Public Xmlプリンター As String
    End Structure
#End Region

End Class
