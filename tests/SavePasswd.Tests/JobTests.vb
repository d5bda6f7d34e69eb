Imports System.ComponentModel
Imports System.Xml.Linq
Imports SavePasswd

''' <summary>
''' One test a job of shared/JOBS.md, through the program's own forms as the program joins them.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' What the data file holds, read with the program's clsOleDb and the password in its settings.
    ''' </summary>
    Private Shared Function Stored(ByVal sql As String) As DataTable
        ' Each call makes its own clsOleDb and ends with Disconnect, so every check reads what the
        ' program has written to Dat/SavePasswd.dat under Ui.Dir rather than anything held in
        ' memory by a running form.
        Dim db As New clsOleDb
        db.SetParams("Microsoft.Jet.OLEDB.4.0", Path.Combine(Ui.Dir, "Dat", "SavePasswd.dat"))
        Try
            ' ExecuteSqlS runs whatever statement it is given, so Stored also serves for the
            ' DELETE at the broken-start test; the rows come back with every column as text, as
            ' ExecuteSqlS_TurnsEveryColumnIntoText checks.
            Return db.ExecuteSqlS(sql)
        Finally
            ' Disconnect sits in Finally so the data file is closed even when the statement
            ' throws, before the next start of the program opens it again.
            db.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' A value that frmMain stored encrypted ("***" and the ciphertext), decrypted with its keys.
    ''' </summary>
    Private Shared Function Decrypt(ByVal value As String) As String
        ' Substring(3) drops the "***" mark before decrypting. The plain text keeps a mark of its
        ' own: "@@@" before a value that was typed in, and "###" in the startup password row while
        ' no startup password is set.
        Assert.StartsWith("***", value)
        Return clsCriptDes3.CryptDes3Strs(value.Substring(3), False, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
    End Function

    ''' <summary>
    ''' Rows are read in the order the grid shows them, so after a Sort the result follows the sort
    ''' and not the stored order.
    ''' </summary>
    Private Shared Function Column(ByVal main As frmMain, ByVal name As String) As String()
        Return main.dgvList.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
    End Function

    ''' <summary>
    ''' Adds an entry through 追加 and the dialog it opens, confirmed with Yes.
    ''' </summary>
    Private Shared Sub Add(ByVal ui As Ui, ByVal main As frmMain, ByVal title As String, ByVal id As String, ByVal url As String)
        ' Only the title, id, password 1 and URL are filled, and the password is derived from the
        ' id: id "id1" gives "pw-id1", which the first test reads back from clmPasswd1. txtPasswd2
        ' and txtEtc keep whatever the dialog opened with.
        ui.OnDialog(Of frmInput)(Sub(f)
                                     f.txtTitle.Text = title
                                     f.txtId.Text = id
                                     f.txtPasswd1.Text = "pw-" & id
                                     f.txtUrl.Text = url
                                     f.btnSet.PerformClick()
                                 End Sub)
        ' This Yes is queued before the click and answers the confirmation "追加します。宜しいですか？", which
        ' each Add brings once; the first test counts two of them for two Adds.
        ui.Answer(DialogResult.Yes)
        main.btnNew.PerformClick()
    End Sub

    ''' <summary>
    ''' The same text goes into both boxes so the check that the two entries match passes. The OK
    ''' answers "起動時パスワードを設定しました。". Ticking chkMyPasswd is what opens frmSaveMyPasswd, so the dialog
    ''' handler and the answer are set up before the tick.
    ''' </summary>
    Private Shared Sub TurnOnStartupPassword(ByVal ui As Ui, ByVal main As frmMain, ByVal passwd As String)
        ui.OnDialog(Of frmSaveMyPasswd)(Sub(f)
                                            f.txtMyPasswd.Text = passwd
                                            f.txtMyPasswd2.Text = passwd
                                            f.btnSet.PerformClick()
                                        End Sub)
        ui.Answer(DialogResult.OK)
        main.chkMyPasswd.Checked = True
    End Sub

    <Fact>
    Public Sub Start_FirstStartReplacesFactoryPasswordThenListsEntriesNewestFirst()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   Assert.Equal("パスワード管理ツール (Ver.1.0.0.0)", main.Text)
                   ' p2 is read straight from Env.xml on disk, not from clsEnv.Fields, so this
                   ' proves the replaced password was saved.
                   Dim p2 As String = XDocument.Load(Path.Combine(Ui.Dir, "Env.xml")).Root.Element("p2").Value
                   Assert.StartsWith("***", p2)
                   ' p2 is decrypted with its own three key parts, not with those Decrypt uses for
                   ' stored values. A result of exactly twenty digits shows that the factory
                   ' password was replaced by a generated one.
                   Assert.Matches("^[0-9]{20}$", clsCriptDes3.CryptDes3Strs(p2.Substring(3), False, "KEYPART1", "KEYPART2", "KEYPART3"))
                   ' A fresh data file already has a startup password row, and its "###" mark
                   ' means no startup password is set. This agrees with the box left unticked at
                   ' the next line.
                   Assert.StartsWith("###", Decrypt(Stored("SELECT * FROM TBL_MyPasswd").Rows(0)("MyPasswd")))
                   Assert.False(main.chkMyPasswd.Checked)
                   Assert.Equal(0, main.dgvList.Rows.Count)

                   Add(ui, main, "First", "id1", "")
                   Add(ui, main, "Second", "id2", "")
                   ' The program is closed and started again so the list is built from the stored
                   ' rows. Newest first puts "Second", the later Add, above "First".
                   main.Close()
                   main = ui.Start()
                   Assert.Equal({"Second", "First"}, Column(main, "clmTitle"))
                   Assert.Equal({"id2", "id1"}, Column(main, "clmId"))
                   ' The grid shows the passwords decrypted, even though the table holds them as
                   ' "***" text.
                   Assert.Equal({"pw-id2", "pw-id1"}, Column(main, "clmPasswd1"))
                   Assert.Equal({"追加します。宜しいですか？", "追加します。宜しいですか？"}, ui.Shown)
               End Sub)
    End Sub

    <Fact>
    Public Sub Start_EntriesWithoutStartupPasswordRowEndTheProgram()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   Add(ui, main, "First", "id1", "")
                   main.Close()
                   ' Removing the startup password row while entries remain is the broken data
                   ' that the child process is then started on.
                   Stored("DELETE FROM TBL_MyPasswd")
               End Sub)
        ' BrokenStart.Main starts the program again on these files, in a process of its own.
        Dim child As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(Ui).Assembly.Location & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        ' All of standard output is read before WaitForExit. Otherwise a child that filled the
        ' pipe could block while the test waits for it to end.
        Dim output As String = child.StandardOutput.ReadToEnd()
        child.WaitForExit()
        ' Only the broken-data message is printed and "list shown" never appears, so Load did not
        ' return. The single OK answered the message box, and End then ended the process.
        Assert.Equal("データが壊れています。", output.Trim())
        Assert.Equal(0, child.ExitCode)
    End Sub

    <Fact>
    Public Sub StartupPasswordCheck_RefusesAWrongEntryAndOpensOnTheRightOne()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   TurnOnStartupPassword(ui, main, "secret")
                   main.Close()

                   ' Both flags are read inside the handler while the dialog is still being
                   ' driven. A wrong entry must leave it open, and closing it asks
                   ' "終了しますが宜しいですか？", where the No queued below keeps it open.
                   Dim openAfterWrong, openAfterNo As Boolean
                   ui.OnDialog(Of frmCheckMyPasswd)(Sub(f)
                                                        f.txtMyPasswd.Text = "wrong"
                                                        f.btnSet.PerformClick()
                                                        openAfterWrong = f.Visible
                                                        f.Close()
                                                        openAfterNo = f.Visible
                                                        f.txtMyPasswd.Text = "secret"
                                                        ' Enter pressed in the password box does the same as
                                                        ' the set button, so the right password passed this
                                                        ' way lets the start go on.
                                                        Ui.Raise(f.txtMyPasswd, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                                                    End Sub)
                   ' The answers are queued in the order the messages appear: OK for the
                   ' wrong-password message, then No for the question about ending the program.
                   ui.Answer(DialogResult.OK)
                   ui.Answer(DialogResult.No)
                   main = ui.Start()
                   Assert.True(openAfterWrong)
                   Assert.True(openAfterNo)
                   Assert.True(main.Visible)
                   Assert.True(main.chkMyPasswd.Checked)
                   Assert.Equal({"起動時パスワードを設定しました。", "起動時パスワードが誤っています。", "終了しますが宜しいですか？"}, ui.Shown)
               End Sub)
    End Sub

    <Fact>
    Public Sub TurnOnStartupPassword_TakesTheSameEntryTwiceAndUnticksWhenClosed()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   ' Closing the dialog without setting anything must untick the box again, as the
                   ' next assert checks.
                   ui.OnDialog(Of frmSaveMyPasswd)(Sub(f) f.Close())
                   main.chkMyPasswd.Checked = True
                   Assert.False(main.chkMyPasswd.Checked)

                   Dim openAfterMismatch As Boolean
                   ui.OnDialog(Of frmSaveMyPasswd)(Sub(f)
                                                       f.txtMyPasswd.Text = "abc"
                                                       f.txtMyPasswd2.Text = "abd"
                                                       f.btnSet.PerformClick()
                                                       openAfterMismatch = f.Visible
                                                       f.txtMyPasswd2.Text = "abc"
                                                       f.btnSet.PerformClick()
                                                   End Sub)
                   ' Two OKs: one for the message that the confirmation does not match after
                   ' "abc"/"abd", and one for the success message once both entries are "abc".
                   ui.Answer(DialogResult.OK)
                   ui.Answer(DialogResult.OK)
                   main.chkMyPasswd.Checked = True
                   Assert.True(openAfterMismatch)
                   Assert.True(main.chkMyPasswd.Checked)
                   Assert.Equal({"起動時パスワード(確認)が誤っています。", "起動時パスワードを設定しました。"}, ui.Shown)
                   ' The startup password is stored like a typed value: "@@@" and the text,
                   ' encrypted under "***".
                   Assert.Equal("@@@abc", Decrypt(Stored("SELECT * FROM TBL_MyPasswd").Rows(0)("MyPasswd")))
               End Sub)
    End Sub

    <Fact>
    Public Sub TurnOffStartupPassword_AsksFirstAndTheNextStartAsksNothing()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   TurnOnStartupPassword(ui, main, "abc")
                   ' The No answers "起動時パスワードを解除しますか？", so the untick is refused and the box stays
                   ' ticked.
                   ui.Answer(DialogResult.No)
                   main.chkMyPasswd.Checked = False
                   Assert.True(main.chkMyPasswd.Checked)

                   ' Yes to the same question and OK to "起動時パスワードを解除しました。" let the untick through.
                   ' The row then goes back to its "###" form.
                   ui.Answer(DialogResult.Yes)
                   ui.Answer(DialogResult.OK)
                   main.chkMyPasswd.Checked = False
                   Assert.False(main.chkMyPasswd.Checked)
                   Assert.StartsWith("###", Decrypt(Stored("SELECT * FROM TBL_MyPasswd").Rows(0)("MyPasswd")))
                   main.Close()
                   ' No frmCheckMyPasswd handler is set before this start, so it reaching the list
                   ' unticked shows that no password was asked for.
                   main = ui.Start()
                   Assert.False(main.chkMyPasswd.Checked)
                   Assert.Equal({"起動時パスワードを設定しました。", "起動時パスワードを解除しますか？", "起動時パスワードを解除しますか？", "起動時パスワードを解除しました。"}, ui.Shown)
               End Sub)
    End Sub

    <Fact>
    Public Sub AddEntry_StoresItEncryptedAfterYesAndNothingWhenClosed()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   Dim title As String = "", button As String = "", openAfterNo As Boolean
                   ui.OnDialog(Of frmInput)(Sub(f)
                                                title = f.Text
                                                button = f.btnSet.Text
                                                f.txtTitle.Text = "Bank"
                                                f.txtId.Text = "alice"
                                                ' The single quote in "p'1" checks that the value
                                                ' survives quoting in the SQL and comes back
                                                ' unchanged.
                                                f.txtPasswd1.Text = "p'1"
                                                f.txtPasswd2.Text = "p2"
                                                f.txtUrl.Text = "bank.example"
                                                f.txtEtc.Text = "memo"
                                                ' The first click is answered No and must leave the
                                                ' dialog open. The second click, answered Yes, adds
                                                ' the entry and closes it.
                                                f.btnSet.PerformClick()
                                                openAfterNo = f.Visible
                                                f.btnSet.PerformClick()
                                            End Sub)
                   ui.Answer(DialogResult.No)
                   ui.Answer(DialogResult.Yes)
                   main.btnNew.PerformClick()
                   ' Closing the second dialog must add nothing; Single() below fails if a second
                   ' row was stored.
                   ui.OnDialog(Of frmInput)(Sub(f) f.Close())
                   main.btnNew.PerformClick()

                   Assert.Equal("情報追加", title)
                   Assert.Equal("追加", button)
                   Assert.True(openAfterNo)
                   Assert.Equal({"追加します。宜しいですか？", "追加します。宜しいですか？"}, ui.Shown)
                   Dim row As DataRow = Stored("SELECT * FROM TBL_SeePasswd").Rows.Cast(Of DataRow).Single()
                   ' The title is stored as plain text, while the id and both passwords are stored
                   ' encrypted, each with "@@@" before the plain text.
                   Assert.Equal("Bank", row("clmTitle"))
                   Assert.Equal("@@@alice", Decrypt(row("clmId")))
                   Assert.Equal("@@@p'1", Decrypt(row("clmPasswd1")))
                   Assert.Equal("@@@p2", Decrypt(row("clmPasswd2")))
                   ' clmNo is a row number the grid gives, "1" for the only row. The URL and memo
                   ' are shown exactly as they were entered.
                   Assert.Equal({"1", "Bank", "alice", "p'1", "p2", "bank.example", "memo"},
                                {"clmNo", "clmTitle", "clmId", "clmPasswd1", "clmPasswd2", "clmUrl", "clmEtc"}.Select(Function(c) Column(main, c).Single()))
               End Sub)
    End Sub

    <Fact>
    Public Sub UpdateEntry_FromADoubleClickOnTheRow()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   Add(ui, main, "Bank", "alice", "bank.example")
                   Dim title As String = "", shownId As String = ""
                   ui.OnDialog(Of frmInput)(Sub(f)
                                                title = f.Text
                                                shownId = f.txtId.Text
                                                f.txtId.Text = "bob"
                                                f.btnSet.PerformClick()
                                            End Sub)
                   ui.Answer(DialogResult.Yes)
                   ' The current cell is set before the double-click is raised so that the row
                   ' being updated is row 0. The dialog opens titled 情報更新 and already holding the
                   ' stored id "alice".
                   main.dgvList.CurrentCell = main.dgvList.Rows(0).Cells("clmTitle")
                   Ui.Raise(main.dgvList, "OnCellDoubleClick", New DataGridViewCellEventArgs(main.dgvList.Columns("clmTitle").Index, 0))

                   Assert.Equal("情報更新", title)
                   Assert.Equal("alice", shownId)
                   Assert.Equal("更新します。宜しいですか？", ui.Shown.Last())
                   Assert.Equal({"bob"}, Column(main, "clmId"))
                   Assert.Equal("@@@bob", Decrypt(Stored("SELECT * FROM TBL_SeePasswd").Rows.Cast(Of DataRow).Single()("clmId")))
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteEntry_RemovesTheSelectedRow()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   Add(ui, main, "A", "a1", "")
                   Add(ui, main, "B", "b1", "")
                   Dim title As String = "", shownTitle As String = ""
                   ui.OnDialog(Of frmInput)(Sub(f)
                                                title = f.Text
                                                shownTitle = f.txtTitle.Text
                                                f.btnSet.PerformClick()
                                            End Sub)
                   ui.Answer(DialogResult.Yes)
                   ' With newest first the grid shows B, A, so Rows(1) is "A". The delete dialog
                   ' shows it before the Yes removes it from both the grid and the table.
                   main.dgvList.CurrentCell = main.dgvList.Rows(1).Cells("clmTitle")
                   main.btnDel.PerformClick()

                   Assert.Equal("情報削除", title)
                   Assert.Equal("A", shownTitle)
                   Assert.Equal("削除します。宜しいですか？", ui.Shown.Last())
                   Assert.Equal({"B"}, Column(main, "clmTitle"))
                   Assert.Equal("B", Stored("SELECT * FROM TBL_SeePasswd").Rows.Cast(Of DataRow).Single()("clmTitle"))
               End Sub)
    End Sub

    <Fact>
    Public Sub BrowseList_SortRenumbersAndButtonsFollowTheSelection()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   ' With an empty list there is no selection, so the update, delete and web
                   ' buttons all start disabled.
                   Assert.False(main.btnUpd.Enabled Or main.btnDel.Enabled Or main.btnWeb.Enabled)
                   Add(ui, main, "b", "id", "")
                   Add(ui, main, "a", "id", "a.example")
                   Add(ui, main, "c", "id", "")
                   Assert.Equal({"c", "a", "b"}, Column(main, "clmTitle"))

                   main.dgvList.Sort(main.dgvList.Columns("clmTitle"), ListSortDirection.Ascending)
                   Assert.Equal({"a", "b", "c"}, Column(main, "clmTitle"))
                   ' After sorting by title, clmNo is numbered again from 1 in the new order.
                   Assert.Equal({"1", "2", "3"}, Column(main, "clmNo"))

                   ' Row 1 is now "b", which has no URL, so only btnWeb stays disabled. Row 0,
                   ' "a", has a URL and enables it.
                   main.dgvList.CurrentCell = main.dgvList.Rows(1).Cells("clmTitle")
                   Assert.True(main.btnUpd.Enabled And main.btnDel.Enabled)
                   Assert.False(main.btnWeb.Enabled)
                   main.dgvList.CurrentCell = main.dgvList.Rows(0).Cells("clmTitle")
                   Assert.True(main.btnWeb.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyCell_CtrlCPutsTheCellOnTheClipboard()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   Add(ui, main, "Bank", "alice", "")
                   main.dgvList.CurrentCell = main.dgvList.Rows(0).Cells("clmId")
                   ' Raising OnKeyDown with Control+C reaches
                   ' clsDataGridView.ProcessDataGridViewKey, which puts the selected cell on the
                   ' clipboard, here "alice".
                   Ui.Raise(main.dgvList, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.C))
                   Assert.Equal("alice", Clipboard.GetText())
               End Sub)
    End Sub

    <Fact>
    Public Sub DroppedSeePasswdTxt_OpensTheAddDialogFilledAndIsDeleted()
        Ui.Run(Sub(ui)
                   Dim main As frmMain = ui.Start()
                   Dim shown As String() = {}
                   ui.OnDialog(Of frmInput)(Sub(f)
                                                shown = {f.Text, f.txtTitle.Text, f.txtId.Text, f.txtPasswd1.Text, f.txtPasswd2.Text, f.txtUrl.Text, f.txtEtc.Text}
                                                f.btnSet.PerformClick()
                                            End Sub)
                   ui.Answer(DialogResult.Yes)
                   Dim dropped As String = Path.Combine(Ui.Dir, "Dat", "SeePasswd.txt")
                   ' The file is written as Shift-JIS, tab-separated, in the order title, id,
                   ' password, URL, memo. It holds no second password, so txtPasswd2 is expected
                   ' empty.
                   File.WriteAllText(dropped & ".tmp", "銀行" & vbTab & "bob" & vbTab & "パス" & vbTab & "bank.example" & vbTab & "メモ" & vbCrLf, Text.Encoding.GetEncoding("Shift-JIS"))
                   ' The file is written under a .tmp name and then moved, so SeePasswd.txt never
                   ' appears half-written.
                   File.Move(dropped & ".tmp", dropped)
                   ' Waiting for both one row in the grid and the file being gone covers the whole
                   ' job: the drop was read, added and then deleted.
                   Ui.WaitFor(Function() main.dgvList.Rows.Count = 1 AndAlso Not File.Exists(dropped))

                   Assert.Equal({"情報追加", "銀行", "bob", "パス", "", "bank.example", "メモ"}, shown)
                   Assert.Equal({"パス"}, Column(main, "clmPasswd1"))
               End Sub)
    End Sub

    <Fact>
    Public Sub RememberWindow_PlaceSizeAndColumnsComeBackAndErrorsAreShownAndLogged()
        Ui.Run(Sub(ui)
                   Dim log As String = Path.Combine(Ui.Dir, "TraceLog.txt")
                   ' The log is deleted first so the start and end lines counted below come only
                   ' from this test.
                   File.Delete(log)
                   Dim main As frmMain = ui.Start()
                   ' A newly built frmMain gives the designer's size. The first start has nothing
                   ' saved, so it must open at that same size.
                   Using designed As New frmMain
                       Assert.Equal(designed.Size, main.Size)
                   End Using
                   main.SetBounds(40, 50, 700, 300)
                   main.dgvList.Columns("clmTitle").Width = 123
                   main.Close()
                   main = ui.Start()
                   ' The bounds and column width set before closing come back on the next start,
                   ' because they were saved in Env.xml.
                   Assert.Equal(New Rectangle(40, 50, 700, 300), main.Bounds)
                   Assert.Equal(123, main.dgvList.Columns("clmTitle").Width)
                   main.Close()

                   ' With the data file gone, opening the connection throws. The program shows
                   ' this as a system error naming frmMain_Load, and the OK queued before the
                   ' start answers it.
                   File.Delete(Path.Combine(Ui.Dir, "Dat", "SavePasswd.dat"))
                   ui.Answer(DialogResult.OK)
                   ui.Start()
                   Assert.Equal("＜システムエラー＞" & vbCrLf & "SavePasswd.frmMain.frmMain_Load  " & vbCrLf & vbCrLf & "ＤＢ接続エラー", ui.Shown.Single())
                   Dim lines As String() = File.ReadAllLines(log)
                   ' Three starts write three start lines, but only the first two starts closed
                   ' their window, so only two end lines are expected.
                   Assert.Equal(3, lines.Count(Function(l) l.EndsWith("SavePasswd.frmMain-----開始-----")))
                   Assert.Equal(2, lines.Count(Function(l) l.EndsWith("SavePasswd.frmMain-----終了-----")))
                   Assert.Contains(lines, Function(l) l.Contains("SavePasswd.frmMain.frmMain_Load") AndAlso l.Contains("ＤＢ接続エラー"))
               End Sub)
    End Sub

End Class
