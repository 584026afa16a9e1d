Imports System.Drawing.Printing
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

''' <summary>
''' エラーリスト帳票。表示の種類は画面が New の後に設定する gintPrintType で決まり、画面表示時に読む。
''' 1: 画面にプレビュー表示（閉じるまで開いたまま）、2: プリンター gstrPrinterNm（空なら通常使うプリンター）へ印刷して閉じる、
''' 3: gobjCommDB.mstrCSV_Write_File_Name へ PDF を書き出して閉じる。
''' 明細は gudtURTZ(1 ～ Length - 1) のうち mintERR が 0 でない行（CSV 書出しと同じ項目）。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

#Region "帳票レイアウト（単位：1/100 インチ、A4 縦）"
    ' Mono のプレビューは用紙の横向きを扱わないため縦で作る
    Private Const mintPAGE_W As Integer = 827           ' 用紙幅
    Private Const mintPAGE_H As Integer = 1169          ' 用紙高さ
    Private Const mintMARGIN As Integer = 50            ' 余白
    ''' <summary>
    ''' With these sizes a full page ends inside the bottom margin: 50 margin + 50 title band + 23
    ''' header row + 50 × 19 detail rows = 1073, below 1169 − 50 = 1119.
    ''' </summary>
    Private Const mintLINE_MAX As Integer = 50          ' 1ページの明細行数
    Private Const mintLINE_H As Integer = 19            ' 明細1行の高さ
    ''' <summary>
    ''' At 150 dpi each PDF page is drawn on a bitmap of 1240 × 1753 pixels (827 × 150 \ 100 and
    ''' 1169 × 150 \ 100).
    ''' </summary>
    Private Const mintPDF_DPI As Integer = 150          ' PDF に貼る画像の解像度
    ''' <summary>
    ''' fncFont_Get looks this name up, and uses the control default font when no installed family
    ''' matches it.
    ''' </summary>
    Private Const mstrFONT_NAME As String = "IPAGothic"
    ' 各列の幅（ライン, 処理日, 店舗, レジ番号, 伝票番号, 行, 商品, エラータイプ, エラー内容）。合計は用紙幅 - 余白 × 2
    Private ReadOnly mintColW() As Integer = {45, 70, 40, 55, 65, 35, 115, 85, 217}
    ' 右寄せする列（数値）
    Private ReadOnly mblnColRight() As Boolean = {True, True, True, True, True, True, True, False, False}
#End Region

    Private WithEvents ppcReport As PrintPreviewControl
    Private WithEvents btnPrev As Button
    Private WithEvents btnNext As Button
    Private WithEvents btnClose As Button
    Private pnlButton As Panel
    Private WithEvents mdocReport As PrintDocument

    Private mlstLine As List(Of String())     ' 明細（1行 = 9項目）
    Private mintPageMax As Integer            ' 総ページ数
    ''' <summary>
    ''' BeginPrint resets this to 1, so every preview render and every print starts again from the
    ''' first page.
    ''' </summary>
    Private mintPrintPage As Integer          ' PrintPage で次に描くページ
    ''' <summary>
    ''' PrintPage reads this to choose its coordinate setup, so it must be set before the preview or
    ''' print starts.
    ''' </summary>
    Private mblnPrinter As Boolean            ' True: プリンターへ印刷中、False: プレビュー

    Public Sub New()

        Me.Name = "mFrmRptPrint"
        Me.Text = gHeaderTitle
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(1000, 720)
        Me.ShowInTaskbar = False

        ppcReport = New PrintPreviewControl()
        ppcReport.Name = "ppcReport"
        ppcReport.Dock = DockStyle.Fill
        ppcReport.AutoZoom = False
        ppcReport.Zoom = 1.0
        ppcReport.Columns = 1
        ppcReport.Rows = 1

        btnPrev = New Button()
        btnPrev.Name = "btnPrev"
        btnPrev.Text = "前頁"
        btnPrev.SetBounds(10, 8, 90, 28)

        btnNext = New Button()
        btnNext.Name = "btnNext"
        btnNext.Text = "次頁"
        btnNext.SetBounds(110, 8, 90, 28)

        btnClose = New Button()
        btnClose.Name = "btnClose"
        btnClose.Text = "閉じる"
        btnClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClose.SetBounds(900, 8, 90, 28)

        ' 右寄せの閉じるボタンの位置が合うよう、先にフォームの幅にしておく
        pnlButton = New Panel()
        pnlButton.Name = "pnlButton"
        pnlButton.Size = New Size(1000, 44)
        pnlButton.Dock = DockStyle.Bottom
        pnlButton.Controls.Add(btnPrev)
        pnlButton.Controls.Add(btnNext)
        pnlButton.Controls.Add(btnClose)

        ' 後に追加した下部パネルが先に配置され、プレビューが残りを埋める
        Me.Controls.Add(ppcReport)
        Me.Controls.Add(pnlButton)
        Me.CancelButton = btnClose

        mdocReport = New PrintDocument()
        mdocReport.DefaultPageSettings.Landscape = False
        ' 827 × 1169 hundredths of an inch is 8.27 × 11.69 inches, the A4 size of 210 × 297 mm
        ' that the PDF pages also use.
        mdocReport.DefaultPageSettings.PaperSize = New PaperSize("A4", mintPAGE_W, mintPAGE_H)

    End Sub

    ''' <summary>
    ''' ShowDialog のたびに、表示されてから subReport_Run を動かす（Shown は最初の表示でしか起きない）。
    ''' </summary>
    Private Sub mFrmRptPrint_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires with Visible False when the form hides or closes, and only the
        ' change to visible starts a run.
        If Me.Visible Then
            ' Queued with BeginInvoke so the report runs after the form has finished becoming
            ' visible, which lets the print and PDF paths close the form from inside
            ' subReport_Run.
            Me.BeginInvoke(New MethodInvoker(AddressOf subReport_Run))
        End If
    End Sub

    ''' <summary>
    ''' gintPrintType を読み、表示・印刷・PDF 書出しをする。
    ''' </summary>
    Private Sub subReport_Run()

        Me.Text = gHeaderTitle
        mdocReport.DocumentName = gHeaderTitle
        ' The detail rows and page count are rebuilt from the current gudtURTZ on every run,
        ' before any of the three outputs, since all of them read mlstLine and mintPageMax.
        Call subLine_Set()

        Try
            Select Case gintPrintType
                Case 1          ' 画面表示
                    mblnPrinter = False
                    ' Going back to the first page and invalidating makes the preview control
                    ' render the document again, which raises BeginPrint and PrintPage with
                    ' mblnPrinter False.
                    ppcReport.StartPage = 0
                    ppcReport.Document = mdocReport
                    ppcReport.InvalidatePreview()
                    Call subButton_Set()

                Case 2          ' 印刷
                    mblnPrinter = True
                    ' Appending an empty string turns Nothing into "", so a missing or blank
                    ' printer name leaves the default printer in place.
                    If Trim(gstrPrinterNm & "") <> "" Then
                        mdocReport.PrinterSettings.PrinterName = gstrPrinterNm
                    End If
                    ' StandardPrintController prints without showing a status window.
                    mdocReport.PrintController = New StandardPrintController()
                    ' Print returns only after every page has been sent, so closing straight after
                    ' it does not cut the job short.
                    mdocReport.Print()
                    Me.Close()

                Case 3          ' PDF 書出し
                    ' The PDF goes to the file name that the CSV output uses.
                    Call subPDF_Write(gobjCommDB.mstrCSV_Write_File_Name)
                    Me.Close()

                Case Else
                    ' Any type other than 1, 2 or 3 only closes the form, with no output.
                    Me.Close()
            End Select

        Catch ex As Exception
            ' A failure in any of the outputs, preview included, is logged under the program ID,
            ' shown to the user and closes the form.
            gobjCommDB.psbログ出力ERR(gstrPGMID, "mFrmRptPrint", ex)
            MsgBox(ex.Message)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' 明細と総ページ数を作る（fncCSV_Write_Item と同じ行・項目）。
    ''' </summary>
    Private Sub subLine_Set()

        Dim ri As Integer

        mlstLine = New List(Of String())
        For ri = 1 To gudtURTZ.Length - 1
            With gudtURTZ(ri)
                If .mintERR <> 0 Then
                    ' mintERR 9 gives the text 未処理エラー and any other non-zero value gives 処理エラー; a
                    ' null mstrErr becomes an empty string through the appended "".
                    mlstLine.Add(New String() {
                        Format(ri, "#0"),
                        Format(.mintSDATE, "#0"),
                        Format(.mintTENPO, "#0"),
                        Format(.mintREGNO, "#0"),
                        Format(.mintDENP, "#0"),
                        Format(.mintGYO, "#0"),
                        Format(.mlngJAN, "#0"),
                        If(.mintERR = 9, "未処理エラー", "処理エラー"),
                        .mstrErr & ""})
                End If
            End With
        Next ri

        ' 明細が無くても見出しだけの1ページを出す
        mintPageMax = Math.Max(1, (mlstLine.Count + mintLINE_MAX - 1) \ mintLINE_MAX)

    End Sub

    Private Sub mdocReport_BeginPrint(sender As Object, e As PrintEventArgs) Handles mdocReport.BeginPrint
        ' Raised at the start of each print and each preview render, so the page counter begins
        ' again at 1.
        mintPrintPage = 1
    End Sub

    Private Sub mdocReport_PrintPage(sender As Object, e As PrintPageEventArgs) Handles mdocReport.PrintPage

        ' 既定の Display 単位がプレビューでも印刷でも 1/100 インチ。ただし Mono（libgdiplus）の印刷では
        ' 文字の位置だけがポイント扱いになってずれるため、印刷はポイント単位に 0.72 倍を掛けて同じ座標にする
        ' （プレビューにこれを掛けると逆に Mono で文字がずれる）
        If mblnPrinter Then
            e.Graphics.PageUnit = GraphicsUnit.Point
            e.Graphics.ScaleTransform(0.72F, 0.72F)
        End If
        Call subPage_Draw(e.Graphics, mintPrintPage)
        mintPrintPage += 1
        ' Pages continue while the counter has not passed the total: with 3 pages, after page 3 is
        ' drawn the counter is 4 and HasMorePages becomes False.
        e.HasMorePages = (mintPrintPage <= mintPageMax)

    End Sub

    ''' <summary>
    ''' 1ページを描く（印刷・プレビュー・PDF 共通）。g のワールド座標は 1/100 インチ、原点は用紙の左上。
    ''' </summary>
    Private Sub subPage_Draw(ByVal g As Graphics, ByVal intPage As Integer)

        Dim intX As Integer
        Dim intY As Integer
        Dim intI As Integer
        Dim intC As Integer
        ' The printable width is 827 − 2 × 50 = 727, which equals the sum of mintColW, so the nine
        ' columns fill it exactly.
        Dim intW As Integer = mintPAGE_W - mintMARGIN * 2
        Dim strHead() As String

        ' The nine header captions come from the first element of gudt帳票ヘッダー項目Data, one for each
        ' column in mintColW order.
        With gudt帳票ヘッダー項目Data(0)
            strHead = New String() {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5,
                                    .mstrHeaderNm6, .mstrHeaderNm7, .mstrHeaderNm8, .mstrHeaderNm9}
        End With

        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Using fntTitle As Font = fncFont_Get(16, FontStyle.Bold),
              fntBody As Font = fncFont_Get(9, FontStyle.Regular),
              sfLeft As New StringFormat(),
              sfRight As New StringFormat(),
              sfCenter As New StringFormat()

            sfLeft.LineAlignment = StringAlignment.Center
            ' Only left-aligned cells get ellipsis trimming, so a long error text ends in an
            ' ellipsis inside its column. NoWrap on all three formats keeps every cell to one
            ' line.
            sfLeft.Trimming = StringTrimming.EllipsisCharacter
            sfLeft.FormatFlags = StringFormatFlags.NoWrap
            sfRight.LineAlignment = StringAlignment.Center
            sfRight.Alignment = StringAlignment.Far
            sfRight.FormatFlags = StringFormatFlags.NoWrap
            sfCenter.LineAlignment = StringAlignment.Center
            sfCenter.Alignment = StringAlignment.Center
            sfCenter.FormatFlags = StringFormatFlags.NoWrap

            ' タイトル・ページ
            intY = mintMARGIN
            ' The title, program ID and page number share one rectangle 40 high and differ only in
            ' alignment: centred, left and right.
            g.DrawString(gHeaderTitle & "", fntTitle, Brushes.Black, New RectangleF(mintMARGIN, intY, intW, 40), sfCenter)
            g.DrawString(gstrPGMID, fntBody, Brushes.Black, New RectangleF(mintMARGIN, intY, intW, 40), sfLeft)
            g.DrawString("ページ " & intPage & " / " & mintPageMax, fntBody, Brushes.Black,
                         New RectangleF(mintMARGIN, intY, intW, 40), sfRight)
            intY += 50

            ' 見出し
            g.FillRectangle(Brushes.Gainsboro, mintMARGIN, intY, intW, mintLINE_H + 4)
            intX = mintMARGIN
            For intC = 0 To 8
                g.DrawString(strHead(intC) & "", fntBody, Brushes.Black,
                             New RectangleF(intX, intY, mintColW(intC), mintLINE_H + 4), sfCenter)
                intX += mintColW(intC)
            Next intC
            intY += mintLINE_H + 4
            g.DrawLine(Pens.Black, mintMARGIN, intY, mintMARGIN + intW, intY)

            ' 明細
            For intI = (intPage - 1) * mintLINE_MAX To Math.Min(intPage * mintLINE_MAX, mlstLine.Count) - 1
                intX = mintMARGIN
                For intC = 0 To 8
                    ' Text is inset by 4 on each side of its column, so the 45-wide first column
                    ' gives a text box 37 wide.
                    g.DrawString(mlstLine(intI)(intC), fntBody, Brushes.Black,
                                 New RectangleF(intX + 4, intY, mintColW(intC) - 8, mintLINE_H),
                                 If(mblnColRight(intC), sfRight, sfLeft))
                    intX += mintColW(intC)
                Next intC
                intY += mintLINE_H
                g.DrawLine(Pens.Silver, mintMARGIN, intY, mintMARGIN + intW, intY)
            Next intI

        End Using

    End Sub

    ''' <summary>
    ''' sngSize ポイントの IPAGothic（日本語の字形がある）。無ければ既定のフォント。
    ''' </summary>
    Private Function fncFont_Get(ByVal sngSize As Single, ByVal fstStyle As FontStyle) As Font

        Dim strName As String = Control.DefaultFont.FontFamily.Name

        For Each ff As FontFamily In FontFamily.Families
            ' The match ignores case, and the family's own spelling is then used to create the
            ' font.
            If String.Compare(ff.Name, mstrFONT_NAME, True) = 0 Then
                strName = ff.Name
                Exit For
            End If
        Next ff

        ' 描画単位（1/100 インチ）で大きさを決め、印刷・画像のどちらでも同じ大きさにする
        Return New Font(strName, sngSize * 100.0F / 72.0F, fstStyle, GraphicsUnit.World)

    End Function

    ''' <summary>
    ''' 各ページを subPage_Draw で画像に描き、1ページ1画像の PDF を書く。
    ''' </summary>
    Private Sub subPDF_Write(ByVal strFileName As String)

        Dim intPage As Integer

        Using docPdf As New PdfDocument()
            docPdf.Info.Title = gHeaderTitle & ""

            For intPage = 1 To mintPageMax
                Using bmpPage As New Bitmap(mintPAGE_W * mintPDF_DPI \ 100, mintPAGE_H * mintPDF_DPI \ 100),
                      stmPng As New MemoryStream()

                    ' The bitmap is tagged with 150 dpi to match its pixel size, so 1240 pixels
                    ' stand for 8.27 inches.
                    bmpPage.SetResolution(mintPDF_DPI, mintPDF_DPI)
                    Using g As Graphics = Graphics.FromImage(bmpPage)
                        g.Clear(Color.White)
                        ' 1/100 インチ単位にする（Mono の libgdiplus は PageUnit Inch と PageScale では描けないため拡大で）
                        g.PageUnit = GraphicsUnit.Pixel
                        ' A scale of 1.5 maps the 1/100-inch coordinates of subPage_Draw to
                        ' pixels: the page width of 827 becomes 1240.5, which fills the 1240-pixel
                        ' bitmap.
                        g.ScaleTransform(mintPDF_DPI / 100.0F, mintPDF_DPI / 100.0F)
                        Call subPage_Draw(g, intPage)
                    End Using
                    bmpPage.Save(stmPng, Imaging.ImageFormat.Png)
                    ' The stream is rewound so that XImage reads the PNG from its start.
                    stmPng.Position = 0

                    Dim pagPdf As PdfPage = docPdf.AddPage()
                    ' 210 × 297 mm is the same A4 size as the 827 × 1169 layout, so the image
                    ' keeps its proportions.
                    pagPdf.Width = XUnit.FromMillimeter(210)
                    pagPdf.Height = XUnit.FromMillimeter(297)
                    Using xg As XGraphics = XGraphics.FromPdfPage(pagPdf),
                          ximPage As XImage = XImage.FromStream(stmPng)
                        ' The image is stretched over the whole PDF page, because the bitmap
                        ' already contains the margins.
                        xg.DrawImage(ximPage, 0, 0, xg.PageSize.Width, xg.PageSize.Height)
                    End Using
                End Using
            Next intPage

            ' The file is written only here, after every page has been added; an exception earlier
            ' writes no file.
            docPdf.Save(strFileName)
        End Using

    End Sub

    Private Sub subButton_Set()
        ' StartPage counts from 0 while pages count from 1, so the last page is mintPageMax − 1.
        ' With a single page both buttons are disabled.
        btnPrev.Enabled = (ppcReport.StartPage > 0)
        btnNext.Enabled = (ppcReport.StartPage < mintPageMax - 1)
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        If ppcReport.StartPage > 0 Then ppcReport.StartPage -= 1
        Call subButton_Set()
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        If ppcReport.StartPage < mintPageMax - 1 Then ppcReport.StartPage += 1
        Call subButton_Set()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Esc also reaches this handler, because btnClose is the form's CancelButton.
        Me.Close()
    End Sub

End Class
