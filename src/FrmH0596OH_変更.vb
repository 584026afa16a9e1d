Imports System.IO
Imports System.Reflection

''' <summary>
''' 画面定義（H0596OH_売上売掛CSV取込.xml）の参照・変更画面。
''' F9 は参照のみ（gblnRead_only = True）、Shift+F9 は変更して保存できる。
''' XmlData の各項目を一行に、カンマ区切りの各欄を列に表示する。
''' </summary>
Public Class FrmH0596OH_変更
    Inherits Form

#Region "宣言"
    '** XMLﾄﾞｷｭﾒﾝﾄ項目構造体（New で定義ファイルから読込む。呼出し側が上書きすることがある）
    Public mXml画面定義 As SalesCsvImportForm.XmlData

    ''' <summary>True: 参照のみ（変更・保存不可）</summary>
    Public gblnRead_only As Boolean

    ''' <summary>保存した時 True（保存せずに閉じた時は False）</summary>
    Public gblnSetFlag As Boolean

    ' 定義を読んだ画面（定義ファイル名・シリアライザ・Shift_JIS を共に使う）
    Private ReadOnly mfrm画面 As SalesCsvImportForm = Application.OpenForms.OfType(Of SalesCsvImportForm)().First()

    ' 列見出し（通常項目の欄の並び）
    Private ReadOnly mstr列名() As String = {"Dummy", "名称", "Flag", "col", "Check", "Num", "Zero", "Byte", "NULL"}

    ''' <summary>
    ''' Each public field of XmlData becomes one row, with the field name in the row header and its
    ''' comma-separated pieces spread across the columns; each row's Tag keeps the original piece
    ''' count for btnSave_Click.
    ''' </summary>
    Private WithEvents dgvDefine As DataGridView
    Private pnlButton As Panel
    Private WithEvents btnSave As Button
    Private WithEvents btnClose As Button
#End Region

    ''' <summary>
    ''' The controls are built before the file is read. The file is read only when it exists;
    ''' otherwise mXml画面定義 keeps its default value and every row starts empty.
    ''' </summary>
    Public Sub New()

        Call subControl_Create()

        'XMLファイルの読み取り
        If File.Exists(mfrm画面.mstrXml画面定義_File) = True Then
            Using objSR As New StreamReader(mfrm画面.mstrXml画面定義_File, mfrm画面.Shift_JIS)
                ' The parent form's serializer and encoding are used here, so btnSave_Click writes
                ' the file back in the same format it was read in.
                mXml画面定義 = CType(mfrm画面.serializer.Deserialize(objSR), SalesCsvImportForm.XmlData)
            End Using
        End If

    End Sub

    ''' <summary>コントロール作成</summary>
    Private Sub subControl_Create()

        Me.Name = "FrmH0596OH_変更"
        Me.Text = "画面定義"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(1000, 600)
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        dgvDefine = New DataGridView
        With dgvDefine
            .Name = "dgvDefine"
            .Dock = DockStyle.Fill
            ' Users cannot add or delete rows, so row index i always matches field i from
            ' fncXml項目_Get, which btnSave_Click relies on.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .AllowUserToOrderColumns = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            ' Columns fit all cell contents, so long values widen their column rather than being
            ' cut off.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End With

        btnSave = New Button
        With btnSave
            .Name = "btnSave"
            .Text = "保存"
            .Size = New Size(100, 30)
            .Location = New Point(10, 8)
        End With

        btnClose = New Button
        With btnClose
            .Name = "btnClose"
            .Text = "閉じる"
            .Size = New Size(100, 30)
            .Location = New Point(120, 8)
        End With

        pnlButton = New Panel
        With pnlButton
            .Name = "pnlButton"
            .Dock = DockStyle.Bottom
            .Height = 46
            .Controls.Add(btnSave)
            .Controls.Add(btnClose)
        End With

        ' Fill を先に追加（後から追加した Bottom が先にドッキングされる）
        Me.Controls.Add(dgvDefine)
        Me.Controls.Add(pnlButton)
        ' Esc triggers btnClose, which closes without saving, so gblnSetFlag stays False.
        Me.CancelButton = btnClose

    End Sub

    ''' <summary>XmlData の項目（宣言順）</summary>
    Private Function fncXml項目_Get() As FieldInfo()
        ' Sorting by metadata token gives a stable order, and subGrid_Set and btnSave_Click both
        ' depend on it. Row i is written back to field i, so both calls must return the same
        ' order.
        Return GetType(SalesCsvImportForm.XmlData).GetFields(BindingFlags.Public Or BindingFlags.Instance) _
            .OrderBy(Function(f) f.MetadataToken).ToArray()
    End Function

    ''' <summary>表示時に一覧を作る（New の後に呼出し側が設定した値を表示する）</summary>
    Private Sub FrmH0596OH_変更_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Only btnSave_Click sets this to True, so the caller sees False unless a save finished.
        gblnSetFlag = False

        If gblnRead_only = True Then
            Me.Text = "画面定義　参照"
        Else
            Me.Text = "画面定義　変更"
        End If

        ' The grid is built in Load rather than New, so a value the caller put in mXml画面定義 or
        ' gblnRead_only after construction is what gets shown and locked.
        Call subGrid_Set()

        ' These flags are applied after the grid is filled. In read-only mode the cells cannot be
        ' edited and the save button is disabled.
        dgvDefine.ReadOnly = gblnRead_only
        btnSave.Enabled = Not gblnRead_only

    End Sub

    ''' <summary>mXml画面定義 を一覧に表示する</summary>
    Private Sub subGrid_Set()

        Dim objFields() As FieldInfo = fncXml項目_Get()
        Dim objData As Object = mXml画面定義
        Dim strValues(objFields.Length - 1)() As String
        ' intMax starts at the header count (9), so at least 9 columns always appear even if every
        ' field is shorter; it only grows.
        Dim intMax As Integer = mstr列名.Length
        Dim intWidth As Integer = 40

        For intI As Integer = 0 To objFields.Length - 1
            ' CStr of a Nothing field gives Nothing, and that field gets zero pieces.
            Dim strValue As String = CStr(objFields(intI).GetValue(objData))
            If strValue Is Nothing Then
                strValues(intI) = New String() {}
            Else
                ' 最後のカンマの後の空欄も残す（"," で結合すると元に戻る）
                strValues(intI) = strValue.Split(","c)
            End If
            ' A field such as "a,b,c,d,e,f,g,h,i,j" splits into 10 pieces and raises intMax to 10;
            ' the extra column is headed "9".
            If strValues(intI).Length > intMax Then intMax = strValues(intI).Length
        Next

        With dgvDefine
            ' Clearing first lets this run again on a later Load without stacking old rows and
            ' columns.
            .Rows.Clear()
            .Columns.Clear()

            For intC As Integer = 0 To intMax - 1
                Dim objCol As New DataGridViewTextBoxColumn
                objCol.Name = "col" & intC.ToString()
                ' Columns past the named headers show their index as the heading.
                If intC < mstr列名.Length Then
                    objCol.HeaderText = mstr列名(intC)
                Else
                    objCol.HeaderText = intC.ToString()
                End If
                objCol.SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns.Add(objCol)
            Next

            For intI As Integer = 0 To objFields.Length - 1
                Dim intRow As Integer = .Rows.Add()
                Dim objRow As DataGridViewRow = .Rows(intRow)
                objRow.HeaderCell.Value = objFields(intI).Name
                ' 元の欄数（Nothing の項目は -1）
                If CStr(objFields(intI).GetValue(objData)) Is Nothing Then
                    ' -1 keeps Nothing apart from an empty string. An empty string splits into one
                    ' empty piece (Tag 1), so btnSave_Click writes "" back for it instead of
                    ' Nothing.
                    objRow.Tag = -1
                Else
                    objRow.Tag = strValues(intI).Length
                End If
                For intC As Integer = 0 To strValues(intI).Length - 1
                    objRow.Cells(intC).Value = strValues(intI)(intC)
                Next
                ' 行見出し（項目名）が全部見える幅
                intWidth = Math.Max(intWidth, TextRenderer.MeasureText(objFields(intI).Name, .Font).Width + 30)
            Next
            .RowHeadersWidth = intWidth
        End With

    End Sub

    ''' <summary>保存</summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' The button is already disabled in read-only mode; this check also stops a save that
        ' reaches this handler some other way.
        If gblnRead_only = True Then Exit Sub

        ' EndEdit commits the cell that is still being edited, so its text is included when the
        ' rows are read.
        dgvDefine.EndEdit()

        Dim objFields() As FieldInfo = fncXml項目_Get()
        ' 構造体をボックス化して SetValue する（Object 型の変数では VB が代入・引数渡しで写しを作るので ValueType 型）
        Dim objData As ValueType = mXml画面定義

        For Each objRow As DataGridViewRow In dgvDefine.Rows
            Dim intI As Integer = objRow.Index
            ' The Tag was set by subGrid_Set. Rows cannot be added, so every row carries one.
            Dim intOrg As Integer = CInt(objRow.Tag)

            ' 元の欄数まで、それより右に入力があればその欄まで
            Dim intCount As Integer = intOrg
            ' The scan goes right to left and stops at the last non-empty cell. The piece count is
            ' kept at no less than the original. Example: original "A,B" (Tag 2) with X typed in
            ' column 4 gives a count of 5 and "A,B,,,X". Clearing B still gives "A,". An
            ' originally Nothing field with nothing typed stays at -1.
            For intC As Integer = objRow.Cells.Count - 1 To 0 Step -1
                If Convert.ToString(objRow.Cells(intC).Value) <> "" Then
                    If intC + 1 > intCount Then intCount = intC + 1
                    Exit For
                End If
            Next

            If intCount < 0 Then
                ' 元が Nothing で入力も無い
                objFields(intI).SetValue(objData, Nothing)
            Else
                ' Convert.ToString turns a Nothing cell into "", so untouched cells become empty
                ' pieces between the commas.
                Dim strCells(intCount - 1) As String
                For intC As Integer = 0 To intCount - 1
                    strCells(intC) = Convert.ToString(objRow.Cells(intC).Value)
                Next
                objFields(intI).SetValue(objData, String.Join(",", strCells))
            End If
        Next

        ' The boxed copy holds the edited fields and is copied back into the field before it is
        ' serialized.
        mXml画面定義 = CType(objData, SalesCsvImportForm.XmlData)

        'XMLファイル作成（シリアライズ）  ----+++++++++++++++++++++++++++++++++++++++++++++++
        '書込み先ファイルを開く(引数に「False」を指定し上書き)
        Dim objSW As New StreamWriter(mfrm画面.mstrXml画面定義_File, False, mfrm画面.Shift_JIS)
        '保存
        mfrm画面.serializer.Serialize(objSW, mXml画面定義)
        '閉じる
        objSW.Close()
        '----------------------------------------------------------------------

        gblnSetFlag = True
        ' gblnSetFlag is already True at this point, so the caller can tell after the dialog
        ' closes that the file was rewritten.
        Me.Close()

    End Sub

    ''' <summary>閉じる（保存しない）</summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' No data is touched, so gblnSetFlag keeps the False set in Load.
        Me.Close()
    End Sub

End Class
