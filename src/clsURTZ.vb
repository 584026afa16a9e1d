Imports System.Reflection
Imports Oracle.DataAccess.Client

Namespace Global.clsURTZ

    ''' <summary>
    ''' 売上（URTZ）の共通オブジェクト：接続と共通処理だけを持つ。
    ''' </summary>
    Public Class clsURTZ
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CsvImportScreen.cls共通処理
    End Class

    ''' <summary>
    ''' 売上明細（URTZM）と売上伝票（URTZT）の配列。画面が 0 ～ gintMax - 1 の行を埋め、
    ''' FncURTZM_InSert配列 ほかがその行を mtrnOracle の中で URTZM / URTZT（履歴 URPRM / URPRT）に追加する。
    ''' 配列名は Mm / Tm ＋型（int/lng/dec/Dec/str）＋列名（SDATE は列 S_DATE）。
    ''' </summary>
    Public Class clsURTZ配列
        ''' <summary>
        ''' Every insert command runs on this connection inside mtrnOracle.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CsvImportScreen.cls共通処理
        ''' <summary>
        ''' Must be begun on mcnnMate before any insert. After an insert returns False it has
        ''' already been rolled back.
        ''' </summary>
        Public mtrnOracle As OracleTransaction
        ''' <summary>追加する行数（行 0 ～ gintMax - 1）</summary>
        Public gintMax As Integer

#Region "URTZM 配列"
        ''' <summary>
        ''' sub配列_Size finds these arrays by reflection, using the "Mm" prefix and the fact that
        ''' they are public instance arrays. A new public array starting with Mm is resized with
        ''' them, but it is inserted only once it is also added to FncM列一覧.
        ''' </summary>
        Public MmintPRSEQ(), MmintPRMODE(), MmintPRTYPE(), MmintKAISYA(), MmintSDATE(), MmintTENPO(), MmintREGNO(), MmintKUBN() As Integer
        Public MmintMKUBN(), MmintDDATE(), MmintDENP(), MmintGYO(), MmintBGYO() As Integer
        Public MmintSIIRE(), MmintMAKER(), MmintBUMON(), MmintKYKSU(), MmintMIX(), MmintITAK(), MmintTOKUBAI(), MmintTAXKUBN() As Integer
        Public MmintNKUBN(), MmintKYKSO(), MmintKYKSO1(), MmintUTIME(), MmintZKOSIN(), MmintCOLONO(), MmintSIZENO(), MmintKISETU() As Integer
        Public MmintSENDFLAG(), MmintPACKFLAG(), MmintPROMOTE(), MmintRMOM(), MmintSTORECD_MAIN(), MmintCHARGECB() As Integer
        Public MmintDATEPAIED(), MmintAPPLYPOINT(), MmintCLASS(), MmintHINBAN_N(), MmintCOLOR_N() As Integer
        Public MmintSETDATE(), MmintHENDATE(), MmintDELDATE(), MmintKOSDATE(), MmintKOSTIME(), MmintTNMTNO() As Integer
        Public MmlngKYAKU(), MmlngCCD(), MmlngTANTO(), MmlngJAN() As Long
        Public MmdecKOSU(), MmdecDKIN(), MmdecDKINS(), MmdecUKIN(), MmdecUKINS(), MmdecURKIN(), MmdecURKINS() As Decimal
        Public MmdecDKEI(), MmdecDKEIS(), MmdecUKEI(), MmdecUKEIS(), MmdecURKEI(), MmdecURKEIS() As Decimal
        Public MmdecNEBK(), MmdecNEBKS(), MmdecSKEIANBN(), MmdecMIXANBN(), MmdecTAXANBN() As Decimal
        ''' <summary>
        ''' After a resize, string elements are Nothing, and FncInSert配列 binds them as "".
        ''' </summary>
        Public MmstrHINBAN(), MmstrCOLOR(), MmstrSSIZE(), MmstrPGMID() As String
#End Region

#Region "URTZT 配列"
        ''' <summary>
        ''' The "Tm" prefix is matched by ordinal comparison, which is case sensitive, so the TmDec
        ''' arrays below are still resized with these.
        ''' </summary>
        Public TmintPRSEQ(), TmintPRMODE(), TmintKAISYA(), TmintSDATE(), TmintTENPO(), TmintREGNO(), TmintKUBN() As Integer
        Public TmintDDATE(), TmintDENP(), TmintGYO(), TmintKYKSO(), TmintUTIME(), TmintDKUBN(), TmintSENDFLAG() As Integer
        Public TmintSETDATE(), TmintHENDATE(), TmintDELDATE(), TmintKOSDATE(), TmintKOSTIME(), TmintTNMTNO() As Integer
        Public TmlngKYAKU(), TmlngCCD(), TmlngTANTO() As Long
        Public TmDecDATA1(), TmDecDATA2(), TmDecDATA3(), TmDecDATA4() As Decimal
        Public TmDecDATA7(), TmDecDATA8(), TmDecDATA9(), TmDecDATA10(), TmDecDATA11(), TmDecDATA12(), TmDecDATA13() As Decimal
        Public TmstrMEMO1(), TmstrMEMO2(), TmstrPGMID() As String
#End Region

#Region "列一覧（列名と配列、表の列順）"
        ''' <summary>URTZM / URPRM の列と、その値を持つ配列。</summary>
        Private Function FncM列一覧() As Object(,)
            ' Each entry holds the array object itself, and the list is rebuilt on every insert,
            ' so arrays replaced by a ReDim are picked up. The order of entries fixes the column
            ' order of the INSERT.
            Return New Object(,) {
                {"PRSEQ", MmintPRSEQ}, {"PRMODE", MmintPRMODE}, {"PRTYPE", MmintPRTYPE}, {"KAISYA", MmintKAISYA},
                {"S_DATE", MmintSDATE}, {"TENPO", MmintTENPO}, {"REGNO", MmintREGNO}, {"KUBN", MmintKUBN},
                {"MKUBN", MmintMKUBN}, {"KYAKU", MmlngKYAKU}, {"CCD", MmlngCCD}, {"DDATE", MmintDDATE},
                {"DENP", MmintDENP}, {"GYO", MmintGYO}, {"BGYO", MmintBGYO}, {"TANTO", MmlngTANTO},
                {"SIIRE", MmintSIIRE}, {"MAKER", MmintMAKER}, {"BUMON", MmintBUMON}, {"KYKSU", MmintKYKSU},
                {"JAN", MmlngJAN}, {"MIX", MmintMIX}, {"ITAK", MmintITAK}, {"TOKUBAI", MmintTOKUBAI},
                {"TAXKUBN", MmintTAXKUBN}, {"KOSU", MmdecKOSU}, {"DKIN", MmdecDKIN}, {"DKINS", MmdecDKINS},
                {"UKIN", MmdecUKIN}, {"UKINS", MmdecUKINS}, {"URKIN", MmdecURKIN}, {"URKINS", MmdecURKINS},
                {"DKEI", MmdecDKEI}, {"DKEIS", MmdecDKEIS}, {"UKEI", MmdecUKEI}, {"UKEIS", MmdecUKEIS},
                {"URKEI", MmdecURKEI}, {"URKEIS", MmdecURKEIS}, {"NKUBN", MmintNKUBN}, {"NEBK", MmdecNEBK},
                {"NEBKS", MmdecNEBKS}, {"SKEIANBN", MmdecSKEIANBN}, {"MIXANBN", MmdecMIXANBN}, {"TAXANBN", MmdecTAXANBN},
                {"KYKSO", MmintKYKSO}, {"KYKSO1", MmintKYKSO1}, {"UTIME", MmintUTIME}, {"ZKOSIN", MmintZKOSIN},
                {"HINBAN", MmstrHINBAN}, {"COLONO", MmintCOLONO}, {"SIZENO", MmintSIZENO}, {"KISETU", MmintKISETU},
                {"COLOR", MmstrCOLOR}, {"SSIZE", MmstrSSIZE}, {"SENDFLAG", MmintSENDFLAG}, {"PACKFLAG", MmintPACKFLAG},
                {"PROMOTE", MmintPROMOTE}, {"RMOM", MmintRMOM}, {"STORECD_MAIN", MmintSTORECD_MAIN}, {"CHARGECB", MmintCHARGECB},
                {"DATEPAIED", MmintDATEPAIED}, {"APPLYPOINT", MmintAPPLYPOINT}, {"CLASS", MmintCLASS}, {"HINBAN_N", MmintHINBAN_N},
                {"COLOR_N", MmintCOLOR_N}, {"SETDATE", MmintSETDATE}, {"HENDATE", MmintHENDATE}, {"DELDATE", MmintDELDATE},
                {"KOSDATE", MmintKOSDATE}, {"KOSTIME", MmintKOSTIME}, {"TNMTNO", MmintTNMTNO}, {"PGMID", MmstrPGMID}}
        End Function

        ''' <summary>URTZT / URPRT の列と、その値を持つ配列。</summary>
        Private Function FncT列一覧() As Object(,)
            ' Same layout as FncM列一覧, but with the URTZT columns.
            Return New Object(,) {
                {"PRSEQ", TmintPRSEQ}, {"PRMODE", TmintPRMODE}, {"KAISYA", TmintKAISYA}, {"S_DATE", TmintSDATE},
                {"TENPO", TmintTENPO}, {"REGNO", TmintREGNO}, {"KUBN", TmintKUBN}, {"KYAKU", TmlngKYAKU},
                {"CCD", TmlngCCD}, {"DDATE", TmintDDATE}, {"DENP", TmintDENP}, {"GYO", TmintGYO},
                {"TANTO", TmlngTANTO}, {"KYKSO", TmintKYKSO}, {"UTIME", TmintUTIME}, {"DKUBN", TmintDKUBN},
                {"DATA1", TmDecDATA1}, {"DATA2", TmDecDATA2}, {"DATA3", TmDecDATA3}, {"DATA4", TmDecDATA4},
                {"DATA7", TmDecDATA7}, {"DATA8", TmDecDATA8}, {"DATA9", TmDecDATA9}, {"DATA10", TmDecDATA10},
                {"DATA11", TmDecDATA11}, {"DATA12", TmDecDATA12}, {"DATA13", TmDecDATA13},
                {"MEMO1", TmstrMEMO1}, {"MEMO2", TmstrMEMO2}, {"SENDFLAG", TmintSENDFLAG},
                {"SETDATE", TmintSETDATE}, {"HENDATE", TmintHENDATE}, {"DELDATE", TmintDELDATE},
                {"KOSDATE", TmintKOSDATE}, {"KOSTIME", TmintKOSTIME}, {"TNMTNO", TmintTNMTNO}, {"PGMID", TmstrPGMID}}
        End Function
#End Region

#Region "配列のクリア・再定義"
        ''' <summary>URTZM の配列をすべて空（0 行）にする。</summary>
        Public Sub SubUrtzM_配列_Clear()
            ' Leaves empty arrays rather than Nothing. An insert with gintMax 0 then adds nothing,
            ' while an insert with gintMax above 0 fails on the first element and rolls back.
            Call sub配列_Size("Mm", 0)
        End Sub

        ''' <summary>URTZT の配列をすべて空（0 行）にする。</summary>
        Public Sub SubUrtzT_配列_Clear()
            Call sub配列_Size("Tm", 0)
        End Sub

        ''' <summary>URTZM の配列をすべて intMax 行（添字 0 ～ intMax - 1）の新しい配列にする。</summary>
        Public Sub SubUrtzM_配列_ReDim(ByVal intMax As Integer)
            ' Existing values are discarded, so ReDim(3) gives indices 0 to 2, all 0 or Nothing.
            ' gintMax is not changed and must not exceed intMax.
            Call sub配列_Size("Mm", intMax)
        End Sub

        ''' <summary>URTZT の配列をすべて intMax 行（添字 0 ～ intMax - 1）の新しい配列にする。</summary>
        Public Sub SubUrtzT_配列_ReDim(ByVal intMax As Integer)
            Call sub配列_Size("Tm", intMax)
        End Sub

        ''' <summary>
        ''' 名前が strPrefix で始まる配列フィールドすべてを、intRows 行の初期値（0 / Nothing）の配列に置き換える。
        ''' </summary>
        Private Sub sub配列_Size(ByVal strPrefix As String, ByVal intRows As Integer)
            ' Only public instance fields are scanned. mcnnMate, mobjcommDB and mtrnOracle do not
            ' start with Mm or Tm, so they are left alone.
            For Each fld As FieldInfo In Me.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
                ' The IsArray check skips any non-array field that happens to share the prefix.
                If fld.Name.StartsWith(strPrefix, StringComparison.Ordinal) AndAlso fld.FieldType.IsArray Then
                    ' CreateInstance builds a zero-based array of intRows elements with default
                    ' values. A negative count throws.
                    fld.SetValue(Me, Array.CreateInstance(fld.FieldType.GetElementType(), intRows))
                End If
            Next
        End Sub
#End Region

#Region "追加"
        ''' <summary>URTZM に行 0 ～ gintMax - 1 を追加する。</summary>
        Public Function FncURTZM_InSert配列() As Boolean
            ' URTZM and URPRM share FncM列一覧, so both tables must have every listed column.
            Return FncInSert配列("URTZM", FncM列一覧())
        End Function

        ''' <summary>URTZT に行 0 ～ gintMax - 1 を追加する。</summary>
        Public Function FncURTZT_InSert配列() As Boolean
            Return FncInSert配列("URTZT", FncT列一覧())
        End Function

        ''' <summary>履歴 URPRM に行 0 ～ gintMax - 1 を追加する（URTZM と同じ列）。</summary>
        Public Function FncURPRM_InSert配列() As Boolean
            Return FncInSert配列("URPRM", FncM列一覧())
        End Function

        ''' <summary>履歴 URPRT に行 0 ～ gintMax - 1 を追加する（URTZT と同じ列）。</summary>
        Public Function FncURPRT_InSert配列() As Boolean
            Return FncInSert配列("URPRT", FncT列一覧())
        End Function

        ''' <summary>
        ''' strTable に行 0 ～ gintMax - 1 を mtrnOracle の中で１行ずつ追加する。
        ''' 失敗したときはトランザクションをロールバックし、SQL をログに出して False を返す。
        ''' 文字列の Nothing は "" として追加する。
        ''' </summary>
        Private Function FncInSert配列(ByVal strTable As String, ByVal obj列(,) As Object) As Boolean
            Dim strSQL As String
            Dim strCol As String = ""
            Dim strVal As String = ""
            Dim objValue As Object
            Dim intI As Integer
            Dim intJ As Integer

            ' GetUpperBound(0) is the number of entries minus 1. For example, entries PRSEQ and
            ' PRMODE give strCol "PRSEQ,PRMODE" and strVal ":PRSEQ,:PRMODE".
            For intJ = 0 To obj列.GetUpperBound(0)
                If intJ > 0 Then
                    strCol &= ","
                    strVal &= ","
                End If
                strCol &= obj列(intJ, 0)
                strVal &= ":" & obj列(intJ, 0)
            Next
            ' Built once and reused for every row, with only the parameter values changing.
            strSQL = " INSERT INTO " & strTable & " (" & strCol & ") VALUES (" & strVal & ")"

            Try
                Using cmdMate As New OracleCommand()
                    cmdMate.Connection = mcnnMate
                    cmdMate.Transaction = mtrnOracle
                    cmdMate.CommandText = strSQL
                    ' Every listed array must hold at least gintMax elements, or GetValue throws
                    ' and the whole transaction is rolled back.
                    For intI = 0 To gintMax - 1
                        ' パラメータは SQL の列と同じ順に付ける（名前でも位置でも合う）
                        cmdMate.Parameters.Clear()
                        For intJ = 0 To obj列.GetUpperBound(0)
                            ' GetValue boxes the element, so Integer, Long, Decimal and String
                            ' arrays are read the same way.
                            objValue = DirectCast(obj列(intJ, 1), Array).GetValue(intI)
                            ' Only String elements can be Nothing here; numeric elements box to 0.
                            If objValue Is Nothing Then
                                objValue = ""
                            End If
                            cmdMate.Parameters.Add(obj列(intJ, 0), objValue)
                        Next
                        ' One round trip per row. If row k fails, rows 0 to k-1 were already sent
                        ' within the transaction.
                        cmdMate.ExecuteNonQuery()
                    Next
                End Using
            Catch ex As Exception
                ' This rolls back the whole transaction, including rows that earlier calls added
                ' to other tables, for example URTZM rows when URTZT then fails.
                mtrnOracle.Rollback()
                ' Only the SQL text is logged, not the values of the failing row.
                mobjcommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
                Return False
            End Try

            Return True
        End Function
#End Region

    End Class

End Namespace
