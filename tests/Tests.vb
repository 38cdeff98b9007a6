Imports System.IO
Imports System.Threading
Imports Oracle.DataAccess.Client
Imports Xunit

''' <summary>
''' Each test starts the program from mFrmH0909YK as Sub Main does and works its dialog as a user
''' would; the modal boxes that come up are answered in turn from mAnswers.
''' </summary>
Public Class H0909YKTests

    ''' <summary>
    ''' Every file path is built from the folder the test assembly runs from, which InChild also
    ''' passes to each child as its working directory.
    ''' </summary>
    Private Shared ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly DefFile As String = Path.Combine(Dir, "INI", "H0909YK_売掛残高ﾒﾝﾃﾅﾝｽ.xml")
    Private Shared ReadOnly IniFile As String = Path.Combine(Dir, "INI", "初期設定.xml")
    ''' <summary>
    ''' The INI and definition files are read and written as Shift_JIS so their Japanese text comes
    ''' back unchanged, and the written definition declares that encoding.
    ''' </summary>
    Private Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Shared because Answer runs from a timer tick with no test instance. Run replaces the queue
    ''' on every call, and each entry answers one box in the order the boxes appear.
    ''' </summary>
    Private Shared mAnswers As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' Collects message box texts in the order they appear. Run clears it at the start, so after a
    ''' Run it holds only that run's boxes.
    ''' </summary>
    Private Shared mMessages As New List(Of String)

    ''' <summary>
    ''' In the test host: runs the calling test again in a child process (mono H0909YK.Tests.exe with
    ''' args as the program's command line), where Application.StartupPath is this folder and End
    ''' ends only the child, and checks that it passed. In the child: False, so the test goes on.
    ''' </summary>
    Private Shared Function InChild(Optional ByVal args As String = "", Optional ByVal expect As String = "passed", <Runtime.CompilerServices.CallerMemberName> Optional ByVal test As String = "") As Boolean
        If Environment.GetEnvironmentVariable("H0909YK_TEST") IsNot Nothing Then Return False
        ' The exe path is quoted in case Dir holds spaces. args is appended as is, so the program
        ' sees it as its command line.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Dir, "H0909YK.Tests.exe") & """ " & args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = Dir}
        ' The value is the calling test's method name, which the child's Main looks up by
        ' reflection.
        psi.EnvironmentVariables("H0909YK_TEST") = test
        Using p As Process = Process.Start(psi)
            ' The output is read to the end before waiting, so a child that fills the pipe cannot
            ' block both processes.
            Dim output As String = p.StandardOutput.ReadToEnd()
            ' 120000 ms is two minutes.
            Assert.True(p.WaitForExit(120000), "the program did not end")
            ' The child writes "passed" only after the test returns. When the program ends at End,
            ' the last thing written is the message text that Answer echoed, so expect can be that
            ' text.
            Assert.True(output.EndsWith(expect), output)
        End Using
        Return True
    End Function

    ''' <summary>The child process: runs the test named in H0909YK_TEST.</summary>
    <STAThread>
    Public Shared Sub Main()
        Try
            ' GetMethod finds only public methods, as the Facts are. Invoke wraps whatever the
            ' test throws in TargetInvocationException.
            GetType(H0909YKTests).GetMethod(Environment.GetEnvironmentVariable("H0909YK_TEST")).Invoke(New H0909YKTests, Nothing)
            Console.Write("passed")
        Catch ex As Reflection.TargetInvocationException
            ' The output then doesn't end with "passed", so the host's assertion fails and shows
            ' this stack trace as its message.
            Console.WriteLine(ex.InnerException.ToString())
        End Try
    End Sub

    ''' <summary>Starts the program as Sub Main does, runs steps once the dialog shows, then F1; True when it showed.</summary>
    Private Shared Function Run(ByVal steps As Action(Of Frmプリント範囲), ByVal ParamArray answers() As Action(Of Form)) As Boolean
        ' The globals are rebuilt on every Run so a second Run in the same child starts as fresh
        ' as Sub Main would.
        gobjCommDB = New clsCommDB
        gobjTanto = New clsTanto
        gobjSystm = New clsSystm
        gobjSNAME = New clsSNAME
        gobjTANFURI = New clsTANFURI
        gobjKmf = New clsKmf
        mcnnMate = New OracleConnection
        ' ReDim to 3 gives four elements, 0 to 3.
        ReDim gudtラジオボックス項目Data(3)
        gFrmプリント範囲 = New Frmプリント範囲
        mAnswers = New Queue(Of Action(Of Form))(answers)
        mMessages.Clear()
        ' Captured before Main so both timers act on this exact dialog instance.
        Dim dlg As Frmプリント範囲 = gFrmプリント範囲
        Dim err As Exception = Nothing
        Dim blnShown As Boolean = False
        ' Exceptions raised in UI-thread handlers, such as Answer's throw, reach
        ' Application.ThreadException while a handler is attached. They are kept in err instead of
        ' tearing down the message loop.
        Dim onError As ThreadExceptionEventHandler = Sub(s, e) err = e.Exception
        AddHandler Application.ThreadException, onError
        ' A Windows Forms timer ticks on the UI thread, including inside the nested loop of a
        ' modal box, so boxes shown with ShowDialog still get answered every 100 ms.
        Dim tmrBox As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
        AddHandler tmrBox.Tick, AddressOf Answer
        Dim tmrStep As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
        ' Polls every 200 ms until the dialog is visible, then stops so steps run only once.
        AddHandler tmrStep.Tick,
            Sub()
                If Not dlg.Visible Then Exit Sub
                tmrStep.Stop()
                blnShown = True
                Try
                    If steps IsNot Nothing Then steps(dlg)
                Catch ex As Exception
                    err = ex
                End Try
                ' Skipped when steps already closed the dialog, as EndClosesAndSavesRep does by
                ' pressing F1 itself.
                If dlg.Visible Then dlg.psbFkey(1)
            End Sub
        ' Blocks until the program ends. Both timers tick inside its message loop.
        mFrmH0909YK.Main()
        tmrBox.Dispose()
        tmrStep.Dispose()
        RemoveHandler Application.ThreadException, onError
        ' ExceptionDispatchInfo rethrows with the original stack trace.
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
        ' With steps Nothing, a dialog that never showed is allowed. The program may end before
        ' showing it, and the return value lets the test assert that.
        Assert.True(blnShown Or steps Is Nothing, "the dialog did not show")
        Return blnShown
    End Function

    ''' <summary>Answers the next modal box that shows, recording a message box's text.</summary>
    Private Shared Sub Answer()
        For Each frm As Form In Application.OpenForms
            ' The dialog and the main form are never treated as boxes to answer.
            If frm.Visible AndAlso Not TypeOf frm Is Frmプリント範囲 AndAlso Not TypeOf frm Is mFrmH0909YK Then
                ' Only message boxes have the private field msgbox_text. Other boxes, such as the
                ' settings form, record nothing.
                Dim fld = frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If fld IsNot Nothing Then
                    mMessages.Add(CStr(fld.GetValue(frm)))
                    ' Echoed so the host can match the text even when the program ends before
                    ' "passed" is written.
                    Console.Write(mMessages.Last())
                End If
                ' With no answer left, the box is closed so the program is not stuck, and the
                ' throw reaches the ThreadException handler as err.
                If mAnswers.Count = 0 Then
                    frm.Close()
                    Throw New InvalidOperationException("unexpected box: " & mMessages.LastOrDefault())
                End If
                mAnswers.Dequeue()(frm)
                ' At most one box is answered per tick; the next one waits for a later tick.
                Exit For
            End If
        Next
    End Sub

    Private Shared Function Press(ByVal strButton As String) As Action(Of Form)
        ' Matches the button text exactly. When no button matches, Find returns Nothing and
        ' PerformClick throws.
        Return Sub(frm) Find(Of Button)(frm, Function(b) b.Text = strButton).PerformClick()
    End Function

    Private Shared Function Enter(ByVal strText As String) As Action(Of Form)
        Return Sub(frm)
                   ' Takes the first TextBox found depth-first, which is enough for the one-field
                   ' input box.
                   Find(Of TextBox)(frm, Function(b) True).Text = strText
                   Press("OK")(frm)
               End Sub
    End Function

    ''' <summary>
    ''' Searches depth-first, checking each child before its own children, and returns the first
    ''' match, or Nothing when none matches.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal ctl As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each c As Control In ctl.Controls
            If TypeOf c Is T AndAlso match(CType(c, T)) Then Return CType(c, T)
            Dim found As T = Find(c, match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Keys in rep, customer and date and leaves the date box, as Enter does.</summary>
    Private Shared Sub Lookup(ByVal dlg As Frmプリント範囲, ByVal rep As String, ByVal cust As String, ByVal sdate As String)
        dlg.txt担当者From.Text = rep
        dlg.txt得意先From.Text = cust
        dlg.txt日付From.Text = sdate
        ' Focusing the date box and then the amount box is what moves focus out of the date box.
        ' Focusing only the amount box would not leave the date box.
        dlg.txt日付From.Focus()
        dlg.txtレポートFrom.Focus()
    End Sub

    ''' <summary>
    ''' Opens its own connection through clsCommDB with Dir as its path. It returns the first column
    ''' of the first row, or Nothing when there is no row, which is also the result for DELETE and
    ''' INSERT.
    ''' </summary>
    Private Shared Function Sql(ByVal strSQL As String) As Object
        Dim objCommDB As New clsCommDB With {.mstrPATH = Dir}
        objCommDB.pfc共通開始(Nothing)
        objCommDB.pfcDBOpen()
        Dim cmd As New OracleCommand(strSQL, objCommDB.mcnnMate)
        Dim dr As OracleDataReader = cmd.ExecuteReader()
        Sql = If(dr.Read(), dr(0), Nothing)
        dr.Close()
        objCommDB.mcnnMate.Close()
    End Function

    Private Shared Function KeyOn(ByVal dlg As Frmプリント範囲, ByVal intKey As Integer) As Boolean
        ' A function key counts as on when its label is Enabled.
        Return dlg.CntFP.mlblKey(intKey).Enabled
    End Function

    <Fact>
    Public Sub StartShowsHeaderAndKeys()
        If InChild() Then Exit Sub
        ' Deleting the definition file makes the program write and use its default one.
        File.Delete(DefFile)
        Run(Sub(dlg)
                Dim header = dlg.CntHP.Controls.Cast(Of Control).Select(Function(c) c.Text).ToList()
                Assert.Equal({"売掛残高ﾒﾝﾃﾅﾝｽ", "H0909YK"}, header.Take(2))
                Assert.Contains("担当者:", header)
                ' All four keys are visible, but only F1 is on before a lookup.
                For Each intKey In {1, 3, 9, 12}
                    Assert.True(dlg.CntFP.mlblKey(intKey).Visible)
                Next
                Assert.Equal("F1" & vbCrLf & "終了", dlg.CntFP.mlblKey(1).Text)
                Assert.True(KeyOn(dlg, 1))
                Assert.False(KeyOn(dlg, 9))
                Assert.False(KeyOn(dlg, 12))
            End Sub)
    End Sub

    <Fact>
    Public Sub LookupFindsRowOrNoneOrSkips()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        ' Removes any row for customer 400 so the second lookup finds none.
        Sql("DELETE FROM TANFURI WHERE KYAKU = 400")
        Run(Sub(dlg)
                ' The database is expected to hold a row for rep 1 and customer 100. When found,
                ' its amount shows with separators, F9 and F12 turn on, and the three key boxes
                ' lock.
                Lookup(dlg, "1", "100", "2026/12/01")
                Assert.Equal("1,234,567", dlg.txtレポートFrom.Text)
                Assert.True(KeyOn(dlg, 9) And KeyOn(dlg, 12))
                Assert.False(dlg.txt担当者From.Enabled Or dlg.txt得意先From.Enabled Or dlg.txt日付From.Enabled)
                dlg.psbFkey(3)
                ' With no row the amount shows 0, and F12 stays on to insert while F9 is off with
                ' nothing to delete.
                Lookup(dlg, "1", "400", "2026/12/01")
                Assert.Equal("0", dlg.txtレポートFrom.Text)
                Assert.True(KeyOn(dlg, 12))
                Assert.False(KeyOn(dlg, 9))
                dlg.psbFkey(3)
                ' Customer 0 makes no lookup, so F12 stays off and the date box stays editable.
                Lookup(dlg, "1", "0", "2026/12/01")
                Assert.False(KeyOn(dlg, 12))
                Assert.True(dlg.txt日付From.Enabled)
            End Sub)
    End Sub

    ''' <summary>The child shows the message and ends the program, and with it itself, at End.</summary>
    <Fact>
    Public Sub BrokenIniOrNoDatabaseEndsWithMessage()
        ' In the child the program ends before the dialog shows, so there are no steps, only the
        ' OK for the message box. End then stops the child before "passed" is written.
        If Environment.GetEnvironmentVariable("H0909YK_TEST") IsNot Nothing Then
            Run(Nothing, Press("OK"))
            Exit Sub
        End If
        ' The original text is kept so Finally restores the INI file even when an assertion fails.
        Dim strIni As String = File.ReadAllText(IniFile, SJIS)
        Try
            ' A truncated file makes the program fail at start.
            File.WriteAllText(IniFile, "<初期設定Data>", SJIS)
            InChild(expect:="プログラム開始できませんでした。強制終了いたします。")
            ' Pointing the connection at another port makes the database connection fail.
            File.WriteAllText(IniFile, strIni.Replace("localhost:5433", "localhost:5439"), SJIS)
            InChild(expect:="データベースに接続できませんでした。強制終了いたします。")
        Finally
            File.WriteAllText(IniFile, strIni, SJIS)
        End Try
    End Sub

    <Fact>
    Public Sub DefaultWrittenAndEditedFileUsed()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        ' The first Run writes the default definition, and the second Run reads the edited copy.
        Run(Nothing)
        Dim strDef As String = File.ReadAllText(DefFile, SJIS)
        Assert.Contains("encoding=""shift_jis""", strDef)
        Assert.Contains("Dummy,担当者*:   　,0001,011,0270,0100,", strDef)
        ' The last two numeric fields place the rep box: 0400,0120 becomes Location (400, 120).
        File.WriteAllText(DefFile, strDef.Replace("Dummy,担当者*:   　,0001,011,0270,0100,", "Dummy,営業担当:,0001,011,0400,0120,"), SJIS)
        Run(Sub(dlg)
                Assert.NotNull(Find(Of Label)(dlg, Function(l) l.Text = "営業担当:"))
                Assert.Equal(New Point(400, 120), dlg.txt担当者From.Location)
            End Sub)
    End Sub

    <Fact>
    Public Sub BrokenDefinitionShowsMessage90AndEnds()
        If InChild() Then Exit Sub
        ' The XML is well formed but lacks the expected content, so message 90 shows and the
        ' program ends before the dialog. Run then returns False.
        File.WriteAllText(DefFile, "<?xml version=""1.0"" encoding=""shift_jis""?><XmlData><Xml名称>x</Xml名称></XmlData>", SJIS)
        Assert.False(Run(Nothing, Press("OK")))
        ' The expected text is read from MSGMST rather than written into the test.
        Assert.Equal({Sql("SELECT MSG FROM MSGMST WHERE MSGNO = 90")}, mMessages)
        File.Delete(DefFile)
    End Sub

    ''' <summary>Runs in two children, with the command lines "3" and "x".</summary>
    <Fact>
    Public Sub CommandLinePresetsRadioGroup2()
        ' The host needs both children to pass. In a child the first InChild returns False,
        ' AndAlso skips the second, and the test runs under that child's command line.
        If InChild("3") AndAlso InChild("x") Then Exit Sub
        File.Delete(DefFile)
        Run(Nothing)
        File.WriteAllText(DefFile, File.ReadAllText(DefFile, SJIS).Replace("Dummy,0,期間指定", "Dummy,1,期間指定"), SJIS)
        Run(Sub(dlg)
                Dim rbn = Find(Of RadioButton)(dlg, Function(r) r.Checked)
                Assert.Equal(If(Command() = "3", "月　次", "期間指定"), rbn.Text)
                Find(Of RadioButton)(dlg, Function(r) r.Text = "週").Checked = True
                ' Checking 週 sets chkNm2 and clears chkNm6 in element 2.
                Assert.True(dlg.gudtラジオボックス項目Data(2).mblnchkNm2_Chk And Not dlg.gudtラジオボックス項目Data(2).mblnchkNm6_Chk)
            End Sub)
        File.Delete(DefFile)
    End Sub

    <Fact>
    Public Sub ExecuteInsertsUpdatesOrFailsWithMessage20()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        ' Clearing both customers makes the first F12 for 500 an insert.
        Sql("DELETE FROM TANFURI WHERE KYAKU IN (500, 501)")
        ' The log file is named after today's date.
        Dim strLog As String = Path.Combine(Dir, "LOG", Format(Now(), "yyyyMMdd") & ".log")
        Run(Sub(dlg)
                Lookup(dlg, "1", "500", "2026/12/02")
                dlg.txtレポートFrom.Text = "1,000"
                ' The first box is answered No, so nothing is inserted. The second F12 is answered
                ' Yes, and "1,000" is saved as 1000.
                dlg.psbFkey(12)
                Assert.Null(Sql("SELECT FKIN FROM TANFURI WHERE KYAKU = 500"))
                dlg.psbFkey(12)
                Assert.Equal(1000D, CDec(Sql("SELECT FKIN FROM TANFURI WHERE KYAKU = 500")))
                Assert.False(KeyOn(dlg, 12))
                Assert.True(dlg.txt担当者From.Enabled)
                Lookup(dlg, "1", "500", "2026/12/02")
                ' Entered without separators, the amount is logged as "2,500".
                dlg.txtレポートFrom.Text = "2500"
                dlg.psbFkey(12)
                Assert.Equal(2500D, CDec(Sql("SELECT FKIN FROM TANFURI WHERE KYAKU = 500")))
                Assert.Contains("得意先 : 500 ,日付 : 2026/12/02 ,残高 : 2,500 ,登録しました。", File.ReadAllText(strLog, SJIS))

                Lookup(dlg, "1", "501", "2026/12/02")
                ' The row is inserted behind the dialog's back after the lookup found none. The
                ' new-registration F12 then fails and shows message 20 in the footer.
                Sql("INSERT INTO TANFURI VALUES (1, 1, 501, 20261202, 7, 0, 20261202, 20261202, 20261202, 0, 2, 'H0909YK')")
                dlg.txtレポートFrom.Text = "9"
                dlg.psbFkey(12)
                Assert.NotNull(Find(Of Label)(dlg.CntFP, Function(l) l.Text = CStr(Sql("SELECT MSG FROM MSGMST WHERE MSGNO = 20"))))
                ' A fresh lookup finds the row, so F12 now updates it.
                Lookup(dlg, "1", "501", "2026/12/02")
                dlg.txtレポートFrom.Text = "9"
                dlg.psbFkey(12)
                Assert.Equal(9D, CDec(Sql("SELECT FKIN FROM TANFURI WHERE KYAKU = 501")))
            End Sub, Press("No"), Press("Yes"), Press("Yes"), Press("Yes"), Press("Yes"))
        ' Substring(0, 6) compares only the leading bracketed tag, not the values after it.
        Assert.Equal({"（新規登録）", "（新規登録）", "（変更登録）", "（新規登録）", "（変更登録）"}, mMessages.Select(Function(m) m.Substring(0, 6)))
    End Sub

    <Fact>
    Public Sub DeleteRemovesRow()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        Sql("DELETE FROM TANFURI WHERE KYAKU = 600")
        Sql("INSERT INTO TANFURI VALUES (1, 2, 600, 20261203, 50, 0, 20261203, 20261203, 20261203, 0, 2, 'H0909YK')")
        Run(Sub(dlg)
                Lookup(dlg, "2", "600", "2026/12/03")
                ' Delete answered No keeps the row, so the amount can then be changed.
                dlg.psbFkey(9)
                dlg.txtレポートFrom.Text = "60"
                dlg.psbFkey(12)
                Assert.Equal(60D, CDec(Sql("SELECT FKIN FROM TANFURI WHERE KYAKU = 600")))
                Lookup(dlg, "2", "600", "2026/12/03")
                ' Delete answered Yes removes the row and turns F9 off.
                dlg.psbFkey(9)
                Assert.Null(Sql("SELECT FKIN FROM TANFURI WHERE KYAKU = 600"))
                Assert.False(KeyOn(dlg, 9))
            End Sub, Press("No"), Press("Yes"), Press("Yes"))
        Assert.Equal({"（削除処理）", "（変更登録）", "（削除処理）"}, mMessages.Select(Function(m) m.Substring(0, 6)))
    End Sub

    <Fact>
    Public Sub CancelUnlocksKeys()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        Run(Sub(dlg)
                Lookup(dlg, "1", "100", "2026/12/01")
                Assert.False(dlg.txt担当者From.Enabled)
                dlg.psbFkey(3)
                Assert.False(KeyOn(dlg, 9) Or KeyOn(dlg, 12))
                Assert.True(dlg.txt担当者From.Enabled And dlg.txt得意先From.Enabled And dlg.txt日付From.Enabled)
                ' Cancel also returns focus to the rep box.
                Assert.Same(dlg.txt担当者From, dlg.ActiveControl)
            End Sub)
    End Sub

    <Fact>
    Public Sub EndClosesAndSavesRep()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        ' The double Replace leaves "<Xml担当者>00001" unchanged and turns "<Xml担当者>1" into
        ' "<Xml担当者>00001". The closing tag is never matched.
        File.WriteAllText(IniFile, File.ReadAllText(IniFile, SJIS).Replace("<Xml担当者>0000", "<Xml担当者>").Replace("<Xml担当者>", "<Xml担当者>0000"), SJIS)
        Dim dlgShown As Frmプリント範囲 = Nothing
        Run(Sub(dlg)
                dlgShown = dlg
                dlg.glngIni担当者 = 2
                ' The test presses F1 itself, so Run's own F1 is skipped because the dialog is
                ' already hidden.
                dlg.psbFkey(1)
            End Sub)
        Assert.False(dlgShown.Visible)
        ' Rep 2 is saved zero-padded to five digits.
        Assert.Contains("<Xml担当者>00002</Xml担当者>", File.ReadAllText(IniFile, SJIS))
    End Sub

    <Fact>
    Public Sub SignInChangesRepUnknownCodeDoesNot()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        Run(Sub(dlg)
                ' The first F13 is answered with "2" and header field 8 shows "00002". The second
                ' F13 is answered with "99", an unknown code, which leaves rep 2 and shows message
                ' 11.
                dlg.psbFkey(13)
                Assert.Equal("00002", dlg.CntHP.mcntHP_NAME(8))
                dlg.psbFkey(13)
                Assert.Equal(2, dlg.glngIni担当者)
                Assert.NotNull(Find(Of Label)(dlg.CntFP, Function(l) l.Text = CStr(Sql("SELECT MSG FROM MSGMST WHERE MSGNO = 11"))))
            End Sub, Enter("2"), Enter("99"))
        Dim strIni As String = File.ReadAllText(IniFile, SJIS)
        Assert.Contains("<Xml担当者>00002</Xml担当者>", strIni)
        ' The level the program saved alongside rep 2.
        Assert.Contains("<Xml担当Level>5</Xml担当Level>", strIni)
    End Sub

    <Fact>
    Public Sub SettingsSavedAndUsedAtNextStart()
        If InChild() Then Exit Sub
        File.Delete(DefFile)
        Run(Sub(dlg) dlg.psbFkey(17),
            Sub(frm)
                With DirectCast(frm, FrmH0909YK_設定)
                    For Each row As DataGridViewRow In .grd設定.Rows
                        ' Edits the grid row whose first cell names Xml担当者, replacing its label
                        ' text. Saving writes the change to the definition file that the next Run
                        ' reads.
                        If row.Cells(0).Value = "Xml担当者" Then row.Cells(1).Value = Replace(row.Cells(1).Value, "担当者*:   　", "営業担当:")
                    Next
                    .btn保存.PerformClick()
                    .btn閉じる.PerformClick()
                End With
            End Sub)
        Run(Sub(dlg) Assert.NotNull(Find(Of Label)(dlg, Function(l) l.Text = "営業担当:")))
        File.Delete(DefFile)
    End Sub

End Class
