Imports CsvImportScreen.frmMASTER_GET
Imports CsvImportScreen.FrmMCalendar

''' <summary>Staff, store, calendar, F11, F9, Shift+F9 and Shift+F5.</summary>
Public Class DialogTests

    ''' <summary>
    ''' Picks the list row whose text equals code and presses OK; Single fails the test if no row,
    ''' or more than one row, has that text.
    ''' </summary>
    Private Shared Sub Choose(code As String)
        OnDialog(Of mfrmMASTER_GET)(Sub(f)
                                        Dim lst = Named(Of ListView)(f, "lstMaster")
                                        lst.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = code).Selected = True
                                        Named(Of Button)(f, "btnOK").PerformClick()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Types the given password into the dialog and presses OK.
    ''' </summary>
    Private Shared Sub Password(typed As String)
        OnDialog(Of FrmPassWord)(Sub(f)
                                     Named(Of TextBox)(f, "txtPassWord").Text = typed
                                     Named(Of Button)(f, "btnOK").PerformClick()
                                 End Sub)
    End Sub

    <Fact>
    Public Sub UnknownStaffOpensSearchAndAStaffWithPasswordMustGiveIt()
        ' The dialog handlers below are set up in the order the test expects the dialogs: search,
        ' wrong password 1111 with its message, search again, then password 1234.
        Prepare(staff:="00077")
        Dim messages As New List(Of String)
        Dim masters As New List(Of Integer)
        OnDialog(Of mfrmMASTER_GET)(Sub(f)
                                        ' Only this first search records its mintInMaster, because
                                        ' the later Choose does not, so the list checked at the
                                        ' end holds a single value.
                                        masters.Add(f.mintInMaster)
                                        Named(Of ListView)(f, "lstMaster").Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "2").Selected = True
                                        Named(Of Button)(f, "btnOK").PerformClick()
                                    End Sub)
        Password("1111")
        OnMessage(DialogResult.OK, messages)
        Choose("2")
        Password("1234")
        Run(Sub(frm)
                ' The code is padded to five digits before it is compared, while after shift+F1 it
                ' is compared as stored, so the second check also requires the stored code to be
                ' 00001 already.
                Assert.Equal({"00002", "試験 二郎"}, {Format(CLng(frm.CntHP.mcntHP_NAME(8)), "00000"), frm.CntHP.mcntHP_NAME(9)})
                ' Set up before shift+F1, which is expected to open the search where row 1 is
                ' chosen.
                Choose("1")
                Keys("shift+F1")
                Assert.Equal({"00001", "試験 一郎"}, {frm.CntHP.mcntHP_NAME(8), frm.CntHP.mcntHP_NAME(9)})
            End Sub)
        ' There is a single entry: the first search was opened with master type 14.
        Assert.Equal({14}, masters)
        Assert.Equal({"パスワードが違います。担当者入力できません"}, messages)
    End Sub

    <Fact>
    Public Sub StoreCodeShowsItsNameAndHomeOpensTheStoreSearch()
        Prepare()
        Run(Sub(frm)
                ' BackSpace first clears the field. A known code shows its store name, while an
                ' empty code and the unknown code 77 both leave the name blank.
                Keys("BackSpace", "2", "Return")
                Assert.Equal("テスト二号店", frm.lblTenpoNM.Text)
                frm.txtTENPO.Focus()
                Keys("BackSpace", "Return")
                Assert.Equal("", frm.lblTenpoNM.Text)
                frm.txtTENPO.Focus()
                Keys("BackSpace", "7", "7", "Return")
                Assert.Equal("", frm.lblTenpoNM.Text)
                frm.txtTENPO.Focus()
                ' Set up before Home, which is expected to open the store search; choosing 3 must
                ' fill both the code and the name.
                Choose("3")
                Keys("Home")
                Assert.Equal({"3", "テスト三号店"}, {frm.txtTENPO.Text, frm.lblTenpoNM.Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub StoreComboFillsCodeAndName()
        Prepare()
        Run(Sub(frm)
                ' The first click opens the drop-down. The second lands at Height + 1.5 ×
                ' ItemHeight, the middle of the second row of a list that opens right below the
                ' box; with ItemHeight 16 that is 24 below the box's bottom edge.
                Click(frm.CboTENPO, 8, 10)
                Click(frm.CboTENPO, 20, frm.CboTENPO.Height + frm.CboTENPO.ItemHeight * 3 \ 2)
                Assert.Equal({"2", "テスト二号店"}, {frm.txtTENPO.Text, frm.lblTenpoNM.Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickOnTheDateOpensTheCalendarAndTheChoiceIsWritten()
        Prepare()
        ' Not today: today's cell is drawn selected.
        Dim day = New Date(Now.Year, Now.Month, If(Now.Day = 15, 14, 15))
        Dim textPixels = 0
        OnDialog(Of mFrmMCalendar)(Sub(f)
                                       Dim cal = f.mclMCalendar1
                                       ' Every second pixel in each direction is hit-tested, a
                                       ' quarter of all points, and only the points in the Date
                                       ' area of the chosen day are kept.
                                       Dim cell = (From y In Enumerable.Range(0, cal.Height \ 2) From x In Enumerable.Range(0, cal.Width \ 2)
                                                   Let hit = cal.HitTest(x * 2, y * 2)
                                                   Where hit.HitArea = MonthCalendar.HitArea.Date AndAlso hit.Time.Date = day
                                                   Select New Drawing.Point(x * 2, y * 2)).ToList()
                                       Using shot As New Drawing.Bitmap(cal.Width, cal.Height)
                                           cal.DrawToBitmap(shot, New Drawing.Rectangle(0, 0, cal.Width, cal.Height))
                                           ' The bounding box of the hits is widened by 1 so the
                                           ' last hit column and row lie inside it. Min and Max
                                           ' throw if the day was not found, which fails the test.
                                           Dim box = Drawing.Rectangle.FromLTRB(cell.Min(Function(p) p.X), cell.Min(Function(p) p.Y), cell.Max(Function(p) p.X) + 1, cell.Max(Function(p) p.Y) + 1)
                                           ' Pixels with brightness under 0.3 count as strokes of
                                           ' the day's number.
                                           textPixels = (From y In Enumerable.Range(box.Top, box.Height) From x In Enumerable.Range(box.Left, box.Width)
                                                         Where shot.GetPixel(x, y).GetBrightness() < 0.3F).Count()
                                       End Using
                                       ' Clicking the first hit point picks the day in the dialog.
                                       Click(cal, cell(0).X, cell(0).Y)
                                   End Sub)
        Run(Sub(frm)
                ' The double-click is expected to open the calendar handled above, and the chosen
                ' day must come back as yyyy/MM/dd.
                Click(frm.txtSDATE, count:=2)
                Assert.Equal(Format(day, "yyyy/MM/dd"), frm.txtSDATE.Text)
            End Sub)
        ' Checked after Run, because textPixels is set inside the dialog handler.
        Assert.True(textPixels > 0, "the day's number is drawn in its cell")
    End Sub

    <Fact>
    Public Sub F11ChoosesTheFileThatF10Reads()
        Prepare()
        Dim chosen = Path.Combine(Work, "out", "other.csv")
        ' The file holds only the first two lines of the standard CSV, in the system default
        ' encoding; reading it must give 2 read and 1 counted as OK.
        File.WriteAllLines(chosen, StandardCsv.Take(2), Text.Encoding.Default)
        ' Answers the file dialog that F11 opens with the new file.
        OnFileDialog(chosen)
        Run(Sub(frm)
                Keys("F11")
                Assert.Equal(chosen, frm.txtRead_File.Text)
                Keys("F10")
                Assert.Equal({"2", "1"}, {frm.lblRead_Co.Text.Trim(), frm.OkCountLabel.Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub F9ShowsTheDefinitionReadOnly()
        Prepare()
        Run(Sub(frm)
                ' Set up before F9 opens the dialog. The grid must be read-only, saving must be
                ' disabled, and the 数量 row must hold 006 in its fourth cell.
                OnDialog(Of FrmH0596OH_変更)(Sub(f)
                                               Dim grid = Named(Of DataGridView)(f, "dgvDefine")
                                               Assert.True(grid.ReadOnly)
                                               Assert.False(Named(Of Button)(f, "btnSave").Enabled)
                                               Assert.Equal("006", grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.HeaderCell.Value.ToString().Contains("数量")).Cells(3).Value)
                                               Named(Of Button)(f, "btnClose").PerformClick()
                                           End Sub)
                Keys("F9")
            End Sub)
    End Sub

    <Fact>
    Public Sub ShiftF9SavesAChangedDefinitionThatTheNextStartReads()
        Prepare()
        Run(Sub(frm)
                ' Set to 9 so that the check after shift+F9 shows the value changed to 2.
                frm.txtMeisai.Text = "9"
                OnDialog(Of FrmH0596OH_変更)(Sub(f)
                                               Dim grid = Named(Of DataGridView)(f, "dgvDefine")
                                               ' With 007, the next read must take the quantity
                                               ' from the seventh column: in the row written below
                                               ' that is 数量2 = 5 rather than 数量 = 2, and 5 is the
                                               ' value gudtURTZ(2).mdecKOSU is checked against.
                                               grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.HeaderCell.Value.ToString().Contains("数量")).Cells(3).Value = "007"
                                               Named(Of Button)(f, "btnSave").PerformClick()
                                           End Sub)
                Keys("shift+F9")
                Assert.Equal("2", frm.txtMeisai.Text)
            End Sub)
        ' The definition file, read as Shift_JIS, must hold the new value so that the next start
        ' reads it.
        Assert.Contains("数量,0001,007,", File.ReadAllText(DefinitionFile, ShiftJis))
        WriteCsv("区分,EOS,名称,税込,税抜,数量,数量2", "A,12001,せんべい,1080,1000,2,5")
        Run(Sub(frm)
                Keys("F10")
                Assert.Equal(5D, gudtURTZ(2).mdecKOSU)
            End Sub)
    End Sub

    <Fact>
    Public Sub ShiftF5SavesSettingsUsedAtTheNextStart()
        Prepare()
        Dim folder = Path.Combine(Work, "in")
        Run(Sub(frm)
                OnDialog(Of FrmH0596OH_設定)(Sub(f)
                                               Dim grid = Named(Of DataGridView)(f, "dgvSetting")
                                               ' The row is found by its colName; Single fails the
                                               ' test if XmlCSV_WRITE_PATH is missing or appears
                                               ' more than once.
                                               grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("colName").Value) = "XmlCSV_WRITE_PATH").Cells("colValue").Value = folder
                                               Named(Of Button)(f, "btnOK").PerformClick()
                                           End Sub)
                Keys("shift+F5")
            End Sub)
        WriteCsv(StandardCsv)
        Dim seenFolder As String = Nothing
        Run(Sub(frm)
                Keys("F10")
                ' Set up before F8. It records the InitialDirectory of the file dialog that F8
                ' opens, which must be the folder saved in the previous run.
                OnFileDialog(Nothing, Sub(f) seenFolder = FileDialogOf(f).InitialDirectory)
                Keys("F8")
            End Sub)
        Assert.Equal(folder, seenFolder)
    End Sub

End Class
