Imports System.Text
Imports System.Threading
Imports Oracle.DataAccess.Client

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the real screen as Sub Main does (objects created, form run in a message loop) and runs a
''' test's script on the UI thread once the screen is shown; answers the dialogs the script opens.
''' </summary>
Public Module Screen
    ''' <summary>
    ''' Folder of the built program. The INI files, the settings and the unattended run are all
    ''' found from here.
    ''' </summary>
    Public ReadOnly AppDir As String = Path.GetDirectoryName(GetType(SalesCsvImportForm).Assembly.Location)
    ''' <summary>
    ''' Scratch folder shared by all tests and wiped by each Prepare. For this reason the assembly
    ''' attribute above turns off parallel test runs.
    ''' </summary>
    Public Const Work As String = "/tmp/csvimport-test"
    Public ReadOnly SettingsFile As String = Path.Combine(AppDir, "INI", "初期設定.xml")
    Public ReadOnly DefinitionFile As String = Path.Combine(AppDir, "INI", "H0596OH_売上売掛CSV取込.xml")
    Public ReadOnly ShiftJis As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public Const ConnectionString As String = "Host=localhost;Port=5439;Database=mate;Username=mate;Password=mate"
    ''' <summary>
    ''' Walks up four folders from the build output to the source INI folder. The shipped files are
    ''' read once, and each Prepare writes edited copies over the built ones.
    ''' </summary>
    Private ReadOnly SourceIni As String = Path.Combine(AppDir, "..", "..", "..", "..", "src", "INI")
    Private ReadOnly ShippedSettings As String = File.ReadAllText(Path.Combine(SourceIni, "初期設定.xml"), ShiftJis)
    Private ReadOnly ShippedDefinition As String = File.ReadAllText(Path.Combine(SourceIni, "H0596OH_売上売掛CSV取込.xml"), ShiftJis)

    ''' <summary>Test company 9: settings, definition (start line 2) and folders of its own.</summary>
    Public Sub Prepare(Optional staff As String = "00001", Optional history As String = "0")
        ' Deleting and recreating the folders means every OK, NG, output and log file a test sees
        ' was written by that test.
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
        For Each d In {"in", "ok", "ng", "out", "log"}
            Directory.CreateDirectory(Path.Combine(Work, d))
        Next
        ' Edits the settings by exact text replacement: company 1 becomes 9, and staff and history
        ' come from the arguments. Every /tmp folder then points to out, and the log path, just
        ' turned into out, is moved on to log. The last Replace matches only because it runs after
        ' the /tmp one.
        File.WriteAllText(SettingsFile, ShippedSettings _
            .Replace("<Xml会社>1<", "<Xml会社>9<").Replace("<Xml担当者>00001<", "<Xml担当者>" & staff & "<") _
            .Replace("<Xml履歴実行>0<", "<Xml履歴実行>" & history & "<") _
            .Replace(">/tmp<", ">" & Work & "/out<").Replace("<XmlLOG_PATH>" & Work & "/out<", "<XmlLOG_PATH>" & Work & "/log<"), ShiftJis)
        ' Points the definition's input, OK and NG folders into Work and changes the detail start
        ' from 0012 to 0002, matching the one-line title of the test CSVs.
        File.WriteAllText(DefinitionFile, ShippedDefinition.Replace(">/tmp,URIAGE", ">" & Work & "/in,URIAGE") _
            .Replace(">/tmp,OK_", ">" & Work & "/ok,OK_").Replace(">/tmp,NG_", ">" & Work & "/ng,NG_") _
            .Replace("明細開始 :,0012,", "明細開始 :,0002,"), ShiftJis)
        ' The masters are reset after the files, so each test also starts from the same database
        ' rows.
        Db.LoadMasters()
    End Sub

    Public ReadOnly Property InputFile As String
        Get
            Return Path.Combine(Work, "in", "URIAGE.CSV")
        End Get
    End Property

    Public ReadOnly Property LogText As String
        Get
            Dim f = Path.Combine(Work, "log", "H0596OH.log")
            ' Gives an empty string when no log was written, so the regex assertions fail to match
            ' instead of throwing.
            Return If(File.Exists(f), File.ReadAllText(f), "")
        End Get
    End Property

    ''' <summary>title, good, short, unknown EOS code, set product, as the program reads them (Encoding.Default).</summary>
    Public Sub WriteCsv(ParamArray lines As String())
        ' Overwrites any earlier input file.
        File.WriteAllLines(InputFile, lines, Encoding.Default)
    End Sub

    Public ReadOnly StandardCsv As String() = {
        "区分,EOS,名称,税込,税抜,数量",
        "A,12001,せんべい,1080,1000,2",
        "A,12001,短い行",
        "A,99001,未登録,100,100,1",
        "A,13001,詰合せ,3300,3000,1"}

    ''' <summary>
    ''' Set by CloseAll when no form is left, which ends the pump in Run even if the screen never
    ''' reached the disposed state.
    ''' </summary>
    Private abandoned As Boolean

    ''' <summary>
    ''' Only the first exception from the script, the thread exception handler or the watchdog is
    ''' kept. It is rethrown after the pump has ended and all handlers and timers are released.
    ''' </summary>
    Public Sub Run(script As Action(Of SalesCsvImportForm))
        Dim failure As Exception = Nothing
        Dim frm As SalesCsvImportForm
        Dim onError As ThreadExceptionEventHandler = Sub(s, e)
                                                         If failure Is Nothing Then failure = e.Exception
                                                         CloseAll()
                                                     End Sub
        ' First tick at 30 s, then every 3 s. Each tick closes only the top form, so nested
        ' dialogs come down one per tick until the pump loop ends.
        Dim watchdog As New Windows.Forms.Timer With {.Interval = 30000}
        AddHandler watchdog.Tick, Sub()
                                      watchdog.Interval = 3000
                                      If failure Is Nothing Then failure = New TimeoutException("screen still open after 60 s: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType().Name & "/" & f.Text & "/" & f.Visible)))
                                      CloseAll()
                                  End Sub
        AddHandler Application.ThreadException, onError
        Try
            subObject_Create()
            frm = New SalesCsvImportForm()
            ' The script starts from a 20 ms timer, so it runs inside the pump after Shown
            ' returns. The form is closed after the script even when the script failed.
            AddHandler frm.Shown, Sub() Later(Sub()
                                                  Try
                                                      script(frm)
                                                  Catch ex As Exception
                                                      If failure Is Nothing Then failure = ex
                                                  End Try
                                                  If Not frm.IsDisposed Then frm.Close()
                                              End Sub)
            watchdog.Start()
            ' The harness pumps the screen's messages itself: Mono loses the quit of Application.Run
            ' when the screen closes inside a nested pump (a key press handled by the script).
            abandoned = False
            frm.Show()
            ' Pumps every 5 ms until the screen is disposed or CloseAll found nothing left to
            ' close.
            Do Until frm.IsDisposed OrElse abandoned
                Application.DoEvents()
                Threading.Thread.Sleep(5)
            Loop
        Finally
            watchdog.Dispose()
            RemoveHandler Application.ThreadException, onError
            ' Unused answers are dropped and the poller disposed, so nothing leaks into the next
            ' test; the next OnForm creates a new poller.
            pending.Clear()
            If poller IsNot Nothing Then poller.Dispose()
            poller = Nothing
        End Try
        ' The original exception stays reachable as the inner exception.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Sub CloseAll()
        ' A modal dialog ends its own loop by its DialogResult; the screen closes once none is left.
        Dim top = Application.OpenForms.Cast(Of Form).LastOrDefault()
        If top Is Nothing Then
            abandoned = True
            Exit Sub
        End If
        ' Setting DialogResult ends a modal form's ShowDialog so its caller goes on. A non-modal
        ' form is simply closed.
        If top.Modal Then top.DialogResult = DialogResult.Cancel Else top.Close()
    End Sub

    ''' <summary>
    ''' One-shot timer. It is stopped and disposed before the action runs, so it cannot fire again
    ''' while the action pumps messages.
    ''' </summary>
    Public Sub Later(action As Action, Optional ms As Integer = 20)
        Dim t As New Windows.Forms.Timer With {.Interval = ms}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               t.Dispose()
                               action()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Answers are strictly first in, first out. Only the head is tested, so a later answer never
    ''' runs before an earlier one, even if its form is already open.
    ''' </summary>
    Private ReadOnly pending As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private poller As Windows.Forms.Timer

    ''' <summary>Queues an answer: when a shown form matches the first queued answer, it runs on it once.</summary>
    Public Sub OnForm(match As Func(Of Form, Boolean), answer As Action(Of Form))
        pending.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(match, answer))
        ' One 50 ms poller serves every queued answer until Run disposes it.
        If poller IsNot Nothing Then Exit Sub
        poller = New Windows.Forms.Timer With {.Interval = 50}
        AddHandler poller.Tick, Sub()
                                    If pending.Count = 0 Then Exit Sub
                                    Dim head = pending.Peek()
                                    ' Picks the last visible open form that matches the head; with
                                    ' no match it waits for the next tick.
                                    Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso head.Key.Invoke(x))
                                    If f Is Nothing Then Exit Sub
                                    ' Dequeued before the answer runs, so an answer that pumps
                                    ' messages or opens another dialog cannot be applied twice.
                                    pending.Dequeue()
                                    head.Value.Invoke(f)
                                End Sub
        poller.Start()
    End Sub

    Public Sub OnDialog(Of T As Form)(answer As Action(Of T))
        OnForm(Function(f) TypeOf f Is T, Sub(f) answer(DirectCast(f, T)))
    End Sub

    ''' <summary>Answers the next message box; its text goes to the list.</summary>
    Public Sub OnMessage(result As DialogResult, Optional texts As List(Of String) = Nothing)
        ' Matches the message box form by its type name and reads its text through the private
        ' field msgbox_text. Setting DialogResult closes the box with that answer.
        OnForm(Function(f) f.GetType().Name = "MessageBoxForm",
               Sub(f)
                   If texts IsNot Nothing Then texts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)))
                   f.DialogResult = result
               End Sub)
    End Sub

    ''' <summary>Answers the next open/save file dialog with a path (Nothing: cancel).</summary>
    Public Sub OnFileDialog(path As String, Optional seen As Action(Of Form) = Nothing)
        ' Matches a DialogForm whose private owner field holds a FileDialog; FileDialogOf returns
        ' Nothing for any other form.
        OnForm(Function(f) f.GetType().Name = "DialogForm" AndAlso TypeOf FileDialogOf(f) Is FileDialog,
               Sub(f)
                   If seen IsNot Nothing Then seen(f)
                   If path Is Nothing Then
                       ' Closing without a choice is how the program sees a cancel.
                       f.Close()
                   Else
                       ' Puts the path into the dialog's private file name box and clicks its
                       ' open/save button, as a user would.
                       GetType(FileDialog).GetField("fileNameComboBox", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(FileDialogOf(f)).Text = path
                       DirectCast(GetType(FileDialog).GetField("openSaveButton", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(FileDialogOf(f)), Button).PerformClick()
                   End If
               End Sub)
    End Sub

    Public Function FileDialogOf(f As Form) As FileDialog
        Return TryCast(f.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), FileDialog)
    End Function

    ''' <summary>
    ''' Depth-first search: each control is tested, then its children, before its next sibling.
    ''' Returns the first match, or Nothing when none is found.
    ''' </summary>
    Public Function Find(Of T As Control)(parent As Control, Optional match As Func(Of T, Boolean) = Nothing) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso (match Is Nothing OrElse match(DirectCast(c, T))) Then Return DirectCast(c, T)
            Dim inner = Find(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Function Named(Of T As Control)(parent As Control, name As String) As T
        ' Single throws unless exactly one control below parent has the name, so a mistyped or
        ' doubled name fails the test.
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Presses keys (X key names such as F10, shift+F1, Home) as the keyboard does, through X.</summary>
    Public Sub Keys(ParamArray names As String())
        ' Keys always go to the last open form, for example a dialog opened by an earlier key.
        Dim top = Application.OpenForms(Application.OpenForms.Count - 1)
        top.Activate()
        ' Mono leaves no control focused once a dialog has closed; a user clicks back into the form.
        If Not top.ContainsFocus Then
            If top.ActiveControl IsNot Nothing Then top.ActiveControl.Focus() Else top.Focus()
        End If
        Application.DoEvents()
        ' With no window manager the keyboard goes to the window under the pointer.
        Dim center = top.PointToScreen(New Drawing.Point(top.ClientSize.Width \ 2, top.ClientSize.Height \ 2))
        ' One xdotool call moves the pointer, focuses the window by its handle and types all keys
        ' with 30 ms between them.
        Xdotool("mousemove " & center.X & " " & center.Y & " windowfocus " & top.Handle.ToInt64() & " key --delay 30 " & String.Join(" ", names))
    End Sub

    ''' <summary>Clicks (count times) at a point of a control with the mouse, through X.</summary>
    Public Sub Click(target As Control, Optional x As Integer = 10, Optional y As Integer = 10, Optional count As Integer = 1)
        Dim p = target.PointToScreen(New Drawing.Point(x, y))
        ' Mouse button 1 is clicked count times, 80 ms apart.
        Xdotool("mousemove " & p.X & " " & p.Y & " click --repeat " & count & " --delay 80 1")
    End Sub

    Public Sub Xdotool(args As String)
        ' Waits for xdotool to exit, then pumps messages for about half a second so the form has
        ' handled the X events before the script goes on.
        Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        For i = 1 To 50
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

End Module

''' <summary>Rows of test company 9, written and read through the Oracle client as the program uses it.</summary>
Public Module Db
    ''' <summary>
    ''' Each call opens its own connection. Arguments are added in order as P0, P1 and so on, and
    ''' the affected row count is returned.
    ''' </summary>
    Public Function Exec(sql As String, ParamArray args As Object()) As Integer
        Using cnn As New OracleConnection(ConnectionString), cmd As New OracleCommand(sql, cnn)
            cnn.Open()
            For i = 0 To args.Length - 1
                cmd.Parameters.Add("P" & i, args(i))
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' The whole result is loaded into a DataTable, so the connection is closed before the caller
    ''' reads the rows.
    ''' </summary>
    Public Function Rows(sql As String) As DataTable
        Using cnn As New OracleConnection(ConnectionString), cmd As New OracleCommand(sql, cnn)
            cnn.Open()
            Dim dt As New DataTable
            Using r = cmd.ExecuteReader()
                dt.Load(r)
            End Using
            Return dt
        End Using
    End Function

    Public Sub LoadMasters()
        ' Removes company 9 from every table, posted ones included, before the masters are
        ' inserted; rows of other companies stay.
        For Each table In {"SYSTM", "TENPO", "REGMF", "TANTO", "BUMON", "SIIRE", "TAXMF", "SNAME", "EOSCD", "SYOHN", "SETMF", "URTZM", "URTZT", "URPRM", "URPRT"}
            Exec("DELETE FROM " & table & " WHERE KAISYA = 9")
        Next
        Exec("INSERT INTO SYSTM VALUES (9, 'テスト商事', 0, 10)")
        Exec("INSERT INTO TENPO VALUES (9, 1, 'テスト本店'), (9, 2, 'テスト二号店'), (9, 3, 'テスト三号店')")
        Exec("INSERT INTO REGMF VALUES (9, 1, 901, 'R')")
        Exec("INSERT INTO TANTO VALUES (9, 1, '試験 一郎', 1, 0), (9, 2, '試験 二郎', 9, 1234)")
        Exec("INSERT INTO BUMON VALUES (9, 10, '食品', 1, 1)")
        ' Codes 12001 and 12002 map to the two plain products and 13001 to the set. No row has
        ' 99001, so that CSV line is reported as unknown.
        Exec("INSERT INTO EOSCD VALUES (9, 1, 12, 12001, 4901234567894), (9, 1, 12, 12002, 4901234567900), (9, 1, 13, 13001, 4900000000001)")
        Exec("INSERT INTO SYOHN VALUES (9, 1, 4901234567894, 'A', 10, 100, 12, 80, 88, 0, 0), (9, 1, 4901234567900, 'B', 10, 100, 12, 120, 132, 0, 0), " &
             "(9, 1, 4900000000001, 'SET', 10, 100, 13, 300, 330, 1, 0)")
        ' Two component rows for the set JAN. Their 1 and 2 match the component quantities the
        ' import test reads back from URTZM.
        Exec("INSERT INTO SETMF VALUES (9, 1, 4900000000001, 1, 4901234567894, 1, 100, 108, 80, 88), (9, 1, 4900000000001, 2, 4901234567900, 2, 150, 162, 120, 132)")
    End Sub
End Module
