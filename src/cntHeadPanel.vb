Namespace cntHeadPanel

    '-------------------------------------------------------------------
    '  ヘッダーパネル
    '   (0)タイトル (1)プログラムID (2)バージョン
    '   (3)/(4)店舗 (5)/(6)端末 (7)/(8)担当者コード (9)担当者名
    '-------------------------------------------------------------------
    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>
        ''' Label text changes only when mcntHP_Disp is called after these entries are set.
        ''' </summary>
        Public mcntHP_NAME(9) As String

        ''' <summary>
        ''' One label per entry, using the same index as mcntHP_NAME.
        ''' </summary>
        Private mlblHP(9) As Label

        Public Sub New()

            Dim intI As Integer
            ' Created once and shared by every label. Labels 0 to 2 are given their own fonts
            ' below.
            Dim fntItem As New Font("MS UI Gothic", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))

            Me.SuspendLayout()

            For intI = 0 To 9
                mlblHP(intI) = New Label()
                mlblHP(intI).Name = "lblHP" & intI
                mlblHP(intI).Font = fntItem
                mlblHP(intI).TextAlign = ContentAlignment.MiddleLeft
            Next

            ' タイトル
            mlblHP(0).Font = New Font("MS UI Gothic", 20.25!, FontStyle.Bold, GraphicsUnit.Point, CType(128, Byte))
            mlblHP(0).ForeColor = Color.Navy
            mlblHP(0).TextAlign = ContentAlignment.MiddleCenter
            mlblHP(0).SetBounds(200, 10, 612, 40)

            ' プログラムID・バージョン
            mlblHP(1).Font = New Font("MS UI Gothic", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
            mlblHP(1).SetBounds(820, 10, 90, 18)
            ' Label 2 shares label 1's font object, so both are drawn alike.
            mlblHP(2).Font = mlblHP(1).Font
            mlblHP(2).SetBounds(912, 10, 96, 18)

            ' 下段（左下は画面側の処理区分表示と重なるので空ける）
            mlblHP(3).TextAlign = ContentAlignment.MiddleRight
            ' Labels 3, 5 and 7 are right-aligned, so their text ends next to labels 4, 6 and 8
            ' just to their right.
            mlblHP(3).SetBounds(280, 64, 90, 24)
            mlblHP(4).SetBounds(372, 64, 70, 24)
            mlblHP(5).TextAlign = ContentAlignment.MiddleRight
            mlblHP(5).SetBounds(450, 64, 90, 24)
            mlblHP(6).SetBounds(542, 64, 60, 24)
            mlblHP(7).TextAlign = ContentAlignment.MiddleRight
            mlblHP(7).SetBounds(610, 64, 76, 24)
            mlblHP(8).SetBounds(688, 64, 70, 24)
            mlblHP(9).SetBounds(760, 64, 248, 24)

            For intI = 0 To 9
                Me.Controls.Add(mlblHP(intI))
            Next

            ' The width matches cntFkeyPanel, so the two panels line up when placed on the same
            ' screen.
            Me.Size = New Size(1012, 96)
            Me.ResumeLayout(False)

            ' Runs after the labels are added, so every label starts with blank text.
            Call mcntHP_Init()

        End Sub

        '-------------------------------------------------------------------
        '  機能： 表示項目のクリア
        '-------------------------------------------------------------------
        Public Sub mcntHP_Init()

            Dim intI As Integer

            For intI = 0 To 9
                ' Empty strings rather than Nothing, so Disp blanks each label.
                mcntHP_NAME(intI) = ""
            Next

            Call mcntHP_Disp()

        End Sub

        '-------------------------------------------------------------------
        '  機能： 表示
        '-------------------------------------------------------------------
        Public Sub mcntHP_Disp()

            Dim intI As Integer

            For intI = 0 To 9
                ' Copies all ten entries each time, so a caller can set any subset and then call
                ' this once.
                mlblHP(intI).Text = mcntHP_NAME(intI)
            Next

        End Sub

    End Class

End Namespace
