Imports System.Reflection

''' <summary>
''' 初期設定（gobjCommDB.Xml初期設定）の参照・変更画面（Shift+F5）。
''' OK で初期設定ファイルに書込む（値は次回の起動から有効）。キャンセルは何も変えない。
''' </summary>
Public Class FrmH0596OH_設定
    Inherits Form

#Region "宣言"
    ''' <summary>
    ''' Two columns: the setting's field name (read-only) and its current value (editable).
    ''' </summary>
    Private WithEvents dgvSetting As DataGridView
    Private pnlButton As Panel
    Private WithEvents btnOK As Button
    Private WithEvents btnCancel As Button
#End Region

    ''' <summary>
    ''' The layout is built once here; the rows are filled again on every Load.
    ''' </summary>
    Public Sub New()

        Me.Name = "FrmH0596OH_設定"
        Me.Text = "初期設定"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(600, 600)
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        dgvSetting = New DataGridView
        With dgvSetting
            .Name = "dgvSetting"
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            ' Row headers are hidden because the field name is already shown in colName.
            .RowHeadersVisible = False

            Dim objColName As New DataGridViewTextBoxColumn
            objColName.Name = "colName"
            objColName.HeaderText = "項目"
            objColName.ReadOnly = True
            objColName.Width = 200
            objColName.SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Add(objColName)

            Dim objColValue As New DataGridViewTextBoxColumn
            objColValue.Name = "colValue"
            objColValue.HeaderText = "設定値"
            ' The value column takes whatever width is left after the fixed 200 px name column.
            objColValue.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            objColValue.SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Add(objColValue)
        End With

        btnOK = New Button
        With btnOK
            .Name = "btnOK"
            .Text = "OK"
            .Size = New Size(100, 30)
            .Location = New Point(10, 8)
        End With

        btnCancel = New Button
        With btnCancel
            .Name = "btnCancel"
            .Text = "キャンセル"
            .Size = New Size(100, 30)
            .Location = New Point(120, 8)
        End With

        pnlButton = New Panel
        With pnlButton
            .Name = "pnlButton"
            .Dock = DockStyle.Bottom
            .Height = 46
            .Controls.Add(btnOK)
            .Controls.Add(btnCancel)
        End With

        ' Fill を先に追加（後から追加した Bottom が先にドッキングされる）
        Me.Controls.Add(dgvSetting)
        Me.Controls.Add(pnlButton)
        ' Esc triggers btnCancel, which closes without touching the settings.
        Me.CancelButton = btnCancel

    End Sub

    ''' <summary>cls初期設定 の項目（宣言順）</summary>
    Private Function fnc設定項目_Get() As FieldInfo()
        ' btnOK_Click maps each row index back to the field at the same index in this array, so
        ' the Load and OK handlers must see the same order.
        Return GetType(cls初期設定).GetFields(BindingFlags.Public Or BindingFlags.Instance) _
            .OrderBy(Function(f) f.MetadataToken).ToArray()
    End Function

    ''' <summary>表示する度に現在の初期設定を一覧にする（写しを編集する）</summary>
    Private Sub FrmH0596OH_設定_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Clearing on each Load stops rows from being added twice when the same instance is shown
        ' again.
        dgvSetting.Rows.Clear()

        For Each objField As FieldInfo In fnc設定項目_Get()
            ' Each row holds the field's current value. Edits reach gobjCommDB.Xml初期設定 only when
            ' btnOK_Click writes them back.
            dgvSetting.Rows.Add(objField.Name, objField.GetValue(gobjCommDB.Xml初期設定))
        Next

    End Sub

    ''' <summary>OK：初期設定に戻して書込む</summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Commits the cell being edited so its last typed text is read.
        dgvSetting.EndEdit()

        Dim objFields() As FieldInfo = fnc設定項目_Get()

        For Each objRow As DataGridViewRow In dgvSetting.Rows
            Dim objValue As Object = objRow.Cells("colValue").Value
            ' 元が Nothing で触っていない項目は Nothing のまま（消した欄は ""）
            If objValue Is Nothing Then
                objFields(objRow.Index).SetValue(gobjCommDB.Xml初期設定, Nothing)
            Else
                ' Every edited value is written as a String, so each field must accept a String
                ' for SetValue to succeed.
                objFields(objRow.Index).SetValue(gobjCommDB.Xml初期設定, Convert.ToString(objValue))
            End If
        Next

        '初期設定ファイル書込み（次回起動から有効）
        gobjCommDB.psb初期設定_Write()

        ' The values were written to the file just above; the form simply closes.
        Me.Close()

    End Sub

    ''' <summary>キャンセル：何も変えずに閉じる</summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' The grid is dropped and the next Load reloads it from the current settings.
        Me.Close()
    End Sub

End Class
