Namespace cntFkeyPanel

    '-------------------------------------------------------------------
    '  ファンクションキーパネル
    '  配列は 0～24 で、1～12 が通常段、13～24 が Shift 段。
    '  ボタンは btnF1～btnF12 の12個を両段で共用する。
    '-------------------------------------------------------------------
    Public Class cntFkeyPanel
        Inherits UserControl

        '///// キー情報（添字 1～24）
        Public mcntFPintF_FUNC(24) As Boolean       ' キー有効
        Public mcntFPstrL_NAME(24) As String        ' キー名称（F1 等）
        Public mcntFPstrB_NAME(24) As String        ' 機能名称（終了 等）
        Public mcntFPcolBColor(24) As Color         ' 背景色
        Public mcntFPcolFColor(24) As Color         ' 文字色
        Public mcntFPstrMsg As String               ' メッセージ
        ''' <summary>
        ''' cntsubFP_Disp(6) clamps these values before applying them, so negative or excessive
        ''' numbers are tolerated.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer          ' (0)=最大値 (1)=現在値

        ''' <summary>
        ''' cntFkey_Down carries a key number from 1 to 24 and is raised only for enabled keys.
        ''' cntFkey_Mouse carries True on enter and False on leave, plus the key number on the
        ''' displayed row.
        ''' </summary>
        Public Event cntFkey_Down(e As Integer)
        Public Event cntFkey_Mouse(e As Boolean, intI As Integer)

        ''' <summary>
        ''' Element 0 is unused. Both rows share these twelve buttons, so each Tag holds 1 to 12,
        ''' and the row offset is added whenever a button event is handled.
        ''' </summary>
        Private mbtnFkey(12) As Button              ' 添字 1～12
        Private lblMsg As Label
        Private pbrFP As ProgressBar
        ''' <summary>
        ''' Changed only by cntsubFP_Disp modes 1 and 2. It decides which half of the arrays a
        ''' click, an Enter or a mouse event maps to.
        ''' </summary>
        Private mintRow As Integer = 1              ' 表示中の段（1 or 2）

        Public Sub New()

            Dim intI As Integer
            Dim intX As Integer

            Me.SuspendLayout()

            lblMsg = New Label()
            lblMsg.Name = "lblMsg"
            lblMsg.Location = New Point(4, 2)
            lblMsg.Size = New Size(796, 22)
            lblMsg.Font = New Font("MS UI Gothic", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
            lblMsg.ForeColor = Color.Blue
            lblMsg.TextAlign = ContentAlignment.MiddleLeft
            Me.Controls.Add(lblMsg)

            pbrFP = New ProgressBar()
            pbrFP.Name = "pbrFP"
            pbrFP.Location = New Point(806, 4)
            pbrFP.Size = New Size(200, 18)
            pbrFP.Minimum = 0
            pbrFP.Maximum = 0
            pbrFP.Value = 0
            Me.Controls.Add(pbrFP)

            ' Buttons are 80 wide and step 82 apart, with 10 more after every fourth. F1 is at x=5
            ' and F4 at 251, so F5 lands at 251+82+10=343, and F12 at 927 ends at 1007, inside the
            ' 1012 width.
            intX = 5
            For intI = 1 To 12
                mbtnFkey(intI) = New Button()
                With mbtnFkey(intI)
                    .Name = "btnF" & intI
                    .Tag = intI
                    .Location = New Point(intX, 28)
                    .Size = New Size(80, 64)
                    .Font = New Font("MS UI Gothic", 10.0!, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
                    .TabStop = False                ' Enter での移動先にしない
                    .UseVisualStyleBackColor = False
                    ' Buttons start disabled. mcntFP_Init at the end of New applies the cleared
                    ' arrays, so they stay disabled until a caller sets mcntFPintF_FUNC and
                    ' redisplays.
                    .Enabled = False
                End With
                AddHandler mbtnFkey(intI).Click, AddressOf subBtn_Click
                AddHandler mbtnFkey(intI).MouseEnter, AddressOf subBtn_MouseEnter
                AddHandler mbtnFkey(intI).MouseLeave, AddressOf subBtn_MouseLeave
                AddHandler mbtnFkey(intI).KeyDown, AddressOf subBtn_KeyDown
                Me.Controls.Add(mbtnFkey(intI))

                intX += 82
                If intI Mod 4 = 0 Then intX += 10   ' 4個ずつ区切る
            Next

            Me.Size = New Size(1012, 100)
            Me.ResumeLayout(False)

            Call mcntFP_Init()

        End Sub

        '-------------------------------------------------------------------
        '  機能： 全キー情報、メッセージ、プログレスバーのクリア
        '-------------------------------------------------------------------
        Public Sub mcntFP_Init()

            Dim intI As Integer

            ' Element 0 is cleared as well, although no button maps to it.
            For intI = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next

            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0

            ' Always shows the normal row, so after Init the Shift row is no longer displayed.
            Call cntsubFP_Disp(1)
            Call cntsubFP_Disp(5)
            Call cntsubFP_Disp(6)

        End Sub

        '-------------------------------------------------------------------
        '  機能： 表示
        '   1:通常段(1～12)  2:Shift段(13～24)  5:メッセージ  6:プログレスバー
        '-------------------------------------------------------------------
        Public Sub cntsubFP_Disp(intMode As Integer)

            Select Case intMode
                Case 1, 2
                    Dim intI As Integer
                    Dim intNo As Integer

                    mintRow = intMode
                    For intI = 1 To 12
                        ' On row 2, button 1 maps to index 13 and button 12 to index 24.
                        intNo = intI + (mintRow - 1) * 12
                        With mbtnFkey(intI)
                            .Text = mcntFPstrL_NAME(intNo) & vbCrLf & mcntFPstrB_NAME(intNo)
                            .BackColor = mcntFPcolBColor(intNo)
                            .ForeColor = mcntFPcolFColor(intNo)
                            ' Disabled buttons ignore clicks, and cntFkey_Down_Chk checks the same
                            ' flag for calls that come from the keyboard.
                            .Enabled = mcntFPintF_FUNC(intNo)
                        End With
                    Next

                Case 5
                    lblMsg.Text = mcntFPstrMsg

                Case 6
                    ' A negative maximum becomes 0, and the value is clamped into 0..maximum. With
                    ' maximum 100 and value 150 the bar shows 100; with maximum -5 it shows an
                    ' empty bar.
                    Dim intMax As Integer = Math.Max(0, mcntFPintPbar(0))
                    Dim intVal As Integer = Math.Min(Math.Max(0, mcntFPintPbar(1)), intMax)

                    ' Lowering Value first keeps it no higher than the new Maximum when that is
                    ' assigned, since a ProgressBar rejects a Value outside its range. The last
                    ' assignment is within range because intVal ≤ intMax.
                    pbrFP.Value = Math.Min(pbrFP.Value, intMax)
                    pbrFP.Maximum = intMax
                    pbrFP.Value = intVal

            End Select

        End Sub

        '-------------------------------------------------------------------
        '  機能： Ｆキー押下チェック（intKey = 1～12、表示中の段で番号を決める）
        '-------------------------------------------------------------------
        Public Sub cntFkey_Down_Chk(intKey As Integer)

            Dim intNo As Integer

            ' Keys 1 to 12 are mapped through the displayed row, so 3 on row 2 gives 15. Keys 13
            ' to 24 are taken as absolute numbers, and anything else is ignored.
            If intKey >= 1 And intKey <= 12 Then
                intNo = intKey + (mintRow - 1) * 12
            ElseIf intKey >= 13 And intKey <= 24 Then
                intNo = intKey
            Else
                Exit Sub
            End If

            ' A disabled function is ignored without any event.
            If mcntFPintF_FUNC(intNo) Then
                RaiseEvent cntFkey_Down(intNo)
            End If

        End Sub

        '-------------------------------------------------------------------
        '  機能： 指定キーのボタンにフォーカス（1～24）
        '-------------------------------------------------------------------
        Public Sub cntsubFP_Focus(intNo As Integer)

            If intNo < 1 Or intNo > 24 Then Exit Sub

            ' Maps 1 to 24 onto the shared buttons whatever row is shown, so 13 and 1 both focus
            ' btnF1.
            mbtnFkey(((intNo - 1) Mod 12) + 1).Focus()

        End Sub

        Private Sub subBtn_Click(sender As Object, e As EventArgs)

            ' The Tag is 1 to 12, so a click goes through the same row mapping as a physical
            ' F-key.
            Call cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))

        End Sub

        ' フォーカスのあるボタン上の Enter はクリックと同じ。
        ' （.NET ではフォームが既定ボタンとして処理するためここへは来ない。Mono 用）
        Private Sub subBtn_KeyDown(sender As Object, e As KeyEventArgs)

            If e.KeyCode = Keys.Enter Then
                ' Marking the key handled and suppressed stops the same Enter from also reaching
                ' the form.
                e.Handled = True
                e.SuppressKeyPress = True
                Call cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
            End If

        End Sub

        Private Sub subBtn_MouseEnter(sender As Object, e As EventArgs)

            ' The row offset makes this number match the one cntFkey_Down would raise for the same
            ' button; the leave event below does the same.
            RaiseEvent cntFkey_Mouse(True, CInt(CType(sender, Button).Tag) + (mintRow - 1) * 12)

        End Sub

        Private Sub subBtn_MouseLeave(sender As Object, e As EventArgs)

            RaiseEvent cntFkey_Mouse(False, CInt(CType(sender, Button).Tag) + (mintRow - 1) * 12)

        End Sub

    End Class

End Namespace
