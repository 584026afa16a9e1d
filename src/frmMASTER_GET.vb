Imports Oracle.DataAccess.Client

Namespace frmMASTER_GET

    ''' <summary>
    ''' マスタ検索画面：mintInMaster のマスタ（3 店舗 TENPO、14 担当者 TANTO）のコードと名称を
    ''' 会社 mintInKaisya について一覧にし、選ばれた行のコードを mlngOutCD に返す。
    ''' 呼び出し側は New の後で入力項目を設定するので、一覧は表示のたびに読む。
    ''' </summary>
    Public Class mfrmMASTER_GET
        Inherits System.Windows.Forms.Form

#Region "入力項目"
        ''' <summary>
        ''' Used only when reading the master fails, to write the error log. It must be set before
        ''' the form is shown.
        ''' </summary>
        Public mobjCmn As cls共通処理 '   共通処理（エラーログ用）
        ''' <summary>
        ''' Must be open before the form is shown, because subMaster_Read uses it directly.
        ''' </summary>
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection '   SQL接続

        ''' <summary>
        ''' When both flags are set, both BETWEEN conditions apply, so only codes inside both ranges
        ''' are listed.
        ''' </summary>
        Public mblnInCond1_Flag As Boolean '   範囲指定1 有無
        Public mstrInCond1_Name As String '   範囲指定1 名称
        ''' <summary>
        ''' The bounds are inclusive; a From greater than To yields no rows.
        ''' </summary>
        Public mlngInCond1_From As Long '   範囲指定1 コード開始
        Public mlngInCond1_To As Long '   範囲指定1 コード終了

        Public mblnInCond2_Flag As Boolean '   範囲指定2 有無
        Public mstrInCond2_Name As String '   範囲指定2 名称
        Public mlngInCond2_From As Long '   範囲指定2 コード開始
        Public mlngInCond2_To As Long '   範囲指定2 コード終了

        ''' <summary>
        ''' Any other number gives an empty list and leaves the title as it was.
        ''' </summary>
        Public mintInMaster As Integer '   マスタ番号（3:店舗 14:担当者）
        Public mintInKaisya As Integer '   会社
#End Region

#Region "出力項目"
        Public mblnOutFlag As Boolean '   選択有 = True
        Public mlngOutCD As Long '   選択されたコード
#End Region

        Friend WithEvents lstMaster As System.Windows.Forms.ListView
        Friend WithEvents pnlButton As System.Windows.Forms.Panel
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button

        Public Sub New()

            lstMaster = New System.Windows.Forms.ListView
            pnlButton = New System.Windows.Forms.Panel
            btnOK = New System.Windows.Forms.Button
            btnCancel = New System.Windows.Forms.Button

            Me.SuspendLayout()

            '一覧
            lstMaster.Name = "lstMaster"
            lstMaster.Dock = DockStyle.Fill
            lstMaster.View = View.Details
            lstMaster.FullRowSelect = True
            ' Single selection keeps SelectedItems(0) as the only possible choice in subSelect.
            lstMaster.MultiSelect = False
            ' Keeps the chosen row highlighted while focus is on a button.
            lstMaster.HideSelection = False
            lstMaster.GridLines = True
            lstMaster.HeaderStyle = ColumnHeaderStyle.Nonclickable
            lstMaster.Columns.Add("コード", 100, HorizontalAlignment.Right)
            lstMaster.Columns.Add("名称", 260, HorizontalAlignment.Left)

            'ボタン
            btnOK.Name = "btnOK"
            btnOK.Text = "選択"
            btnOK.Size = New Size(90, 30)
            btnOK.Location = New Point(180, 8)

            btnCancel.Name = "btnCancel"
            btnCancel.Text = "キャンセル"
            btnCancel.Size = New Size(90, 30)
            btnCancel.Location = New Point(280, 8)
            ' This closes a modal dialog with Cancel on its own; btnCancel_Click sets the same
            ' result and also clears the flag.
            btnCancel.DialogResult = DialogResult.Cancel

            pnlButton.Name = "pnlButton"
            pnlButton.Dock = DockStyle.Bottom
            pnlButton.Height = 46
            pnlButton.Controls.Add(btnOK)
            pnlButton.Controls.Add(btnCancel)

            Me.Name = "mfrmMASTER_GET"
            Me.Text = "マスタ検索"
            Me.ClientSize = New Size(390, 400)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            ' btnOK has no DialogResult, so Enter always goes through subSelect, which closes the
            ' form only when a row is selected.
            Me.AcceptButton = btnOK '   Enter で選択
            Me.CancelButton = btnCancel '   Esc で取消

            'Fill は最後に重ねる（Top/Bottom の残りを埋める）
            Me.Controls.Add(lstMaster)
            Me.Controls.Add(pnlButton)

            Me.ResumeLayout(False)

        End Sub

        ''' <summary>
        ''' 表示のたびに出力項目をクリアし、マスタを読み直す。
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)

            ' Reacts only to becoming visible, so hiding or closing never reloads the list.
            If Me.Visible = False Then
                Exit Sub
            End If

            ' Cleared on every showing, so a cancelled or closed dialog never returns the previous
            ' choice.
            mblnOutFlag = False
            mlngOutCD = 0

            Select Case mintInMaster
                Case 3
                    Me.Text = "店舗検索"
                Case 14
                    Me.Text = "担当者検索"
            End Select

            Call subMaster_Read()

            ' The first row is preselected and focused, so pressing Enter at once returns the
            ' lowest code.
            If lstMaster.Items.Count > 0 Then
                lstMaster.Items(0).Selected = True
                lstMaster.Items(0).Focused = True
            End If
            lstMaster.Focus()

        End Sub

        ''' <summary>
        ''' マスタ番号のテーブル名（3:TENPO 14:TANTO）。その他は空白。
        ''' </summary>
        Private Function fncTable_Name() As String
            Select Case mintInMaster
                Case 3
                    Return "TENPO"
                Case 14
                    Return "TANTO"
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' 会社 mintInKaisya のコード CD と名称 NM を CD 順に読み、一覧に入れる。
        ''' 範囲指定がある時は CD をその範囲に絞る。
        ''' </summary>
        Private Sub subMaster_Read()
            Dim strTable As String
            Dim strSQL As String = ""
            Dim cmdMate As OracleCommand
            Dim drdMate As OracleDataReader = Nothing
            Dim itmMaster As ListViewItem

            lstMaster.Items.Clear()

            strTable = fncTable_Name()
            ' An unknown master number leaves the list empty and runs no query.
            If strTable = "" Then
                Exit Sub
            End If

            cmdMate = New OracleCommand
            lstMaster.BeginUpdate()
            Try
                ' The table name can only be one of the fixed values from fncTable_Name, while the
                ' company and ranges go in as bound parameters.
                strSQL = "SELECT CD, NM FROM " & strTable & " WHERE KAISYA = :KAISYA"
                ' ODP.NET binds by position unless BindByName is set, so each Add follows the
                ' order in which its placeholder appears in strSQL.
                cmdMate.Parameters.Add("KAISYA", mintInKaisya)
                If mblnInCond1_Flag = True Then
                    strSQL &= " AND CD BETWEEN :COND1_FROM AND :COND1_TO"
                    cmdMate.Parameters.Add("COND1_FROM", mlngInCond1_From)
                    cmdMate.Parameters.Add("COND1_TO", mlngInCond1_To)
                End If
                If mblnInCond2_Flag = True Then
                    strSQL &= " AND CD BETWEEN :COND2_FROM AND :COND2_TO"
                    cmdMate.Parameters.Add("COND2_FROM", mlngInCond2_From)
                    cmdMate.Parameters.Add("COND2_TO", mlngInCond2_To)
                End If
                strSQL &= " ORDER BY CD"

                cmdMate.Connection = mcnnMate
                cmdMate.CommandText = strSQL
                drdMate = cmdMate.ExecuteReader()

                Do While drdMate.Read()
                    ' CD is shown as text, and the Tag keeps it as a Long for returning. A NULL NM
                    ' is shown blank.
                    itmMaster = New ListViewItem(CStr(drdMate("CD")))
                    itmMaster.SubItems.Add(If(IsDBNull(drdMate("NM")), "", CStr(drdMate("NM"))))
                    itmMaster.Tag = CLng(drdMate("CD"))
                    lstMaster.Items.Add(itmMaster)
                Loop

            Catch ex As Exception
                ' The SQL text goes to the log. Rows read before the failure stay in the list.
                mobjCmn.psbログ出力ERR(gstrPGMID, strSQL, ex)
                MsgBox("マスタを読めませんでした。" & vbCrLf & ex.Message)
            Finally
                ' Always closes the reader, disposes the command and ends the update, so
                ' BeginUpdate is always paired with EndUpdate even after an error.
                If drdMate IsNot Nothing Then
                    drdMate.Close()
                End If
                cmdMate.Dispose()
                lstMaster.EndUpdate()
            End Try

        End Sub

        ''' <summary>
        ''' 選択中の行のコードを返して閉じる。行が無い時は何もしない。
        ''' </summary>
        Private Sub subSelect()
            ' With no selection, for example an empty list, Enter or a double-click leaves the
            ' dialog open.
            If lstMaster.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            ' The Tag holds the CD read by subMaster_Read, converted back to Long.
            mlngOutCD = CLng(lstMaster.SelectedItems(0).Tag)
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Call subSelect()
        End Sub

        Private Sub lstMaster_DoubleClick(sender As Object, e As EventArgs) Handles lstMaster.DoubleClick
            Call subSelect()
        End Sub

        Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
            ' The flag is already False from OnVisibleChanged; it is cleared again here so a
            ' cancel never returns True.
            mblnOutFlag = False
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

    End Class

End Namespace
