Imports System.IO

''' <summary>
''' Main window of a password keeper that keeps a list of entries (title, ID, two passwords, URL,
''' notes) in a database table and shows them decrypted in dgvList. Load connects through m_ObjDb
''' and checks the startup password row before filling the grid. The new, update and delete buttons
''' share the public m_Inp* fields with the modal frmInput dialog, then write SQL, commit and reload
''' the list with DspList. Encrypted columns use a "***" prefix on the stored text and an "@@@"
''' (value) or "###" (filler) marker inside the plaintext. A timer polls a text file and opens the
''' add dialog prefilled from its first line, using m_SeePasswd so btnNew_Click keeps those values.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' False until Load finishes, and set False inside chkMyPasswd_CheckedChanged while it runs.
    ''' Checked changes made in code then do not re-enter that handler's dialog and database logic.
    ''' </summary>
    Private m_FromInit As Boolean = False
    ''' <summary>
    ''' True only while tmrLoop_Tick calls btnNew_Click, so that handler keeps the m_Inp* values
    ''' read from the file instead of clearing them; the timer's Finally resets it.
    ''' </summary>
    Private m_SeePasswd As Boolean = False
    ''' <summary>
    ''' The single database object for the form's lifetime: connected in Load, used by every query
    ''' here, disconnected in FormClosed.
    ''' </summary>
    Private m_ObjDb As New clsOleDb()
    ''' <summary>
    ''' Plain startup password, set in Load from the decrypted "@@@" record or reset to empty. The
    ''' checkbox handler encrypts this value after its dialog closes.
    ''' </summary>
    Public m_MyPasswd As String = ""
    ''' <summary>
    ''' Startup password gate. Load ends the program unless it is True, and the checkbox handler
    ''' stores m_MyPasswd only when it is True after frmSaveMyPasswd closes.
    ''' </summary>
    Public m_MyPasswdOk As Boolean = False
    ''' <summary>
    ''' The m_Inp* fields are public so the modal frmInput dialog and the handlers here exchange the
    ''' dialog caption, button text and row values through them. Handlers fill them before
    ''' ShowDialog and read them after it returns.
    ''' </summary>
    Public m_InpFrmTitle As String = ""
    Public m_InpFrmButton As String = ""
    Public m_InpDatKey As String = ""
    Public m_InpDatTitle As String = ""
    Public m_InpDatId As String = ""
    Public m_InpDatPasswd1 As String = ""
    Public m_InpDatPasswd2 As String = ""
    Public m_InpDatUrl As String = ""
    Public m_InpDatEtc As String = ""
    ''' <summary>
    ''' After frmInput closes, the add, update and delete handlers write to the database only when
    ''' this is True.
    ''' </summary>
    Public m_InpDatOk As Boolean = False

    ''' <summary>
    ''' 開始
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        ' Frame 0 of the stack trace is this method itself, so the class and method names passed
        ' to the log and to SystemError need no hard-coded text.
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name


        Try
            ')Fileバージョンを取得
            Dim myFvInfo As System.Diagnostics.FileVersionInfo
            myFvInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
            System.Reflection.Assembly.GetExecutingAssembly.Location)
            ' Caption is the program title plus the ProductVersion of the running assembly file.
            Me.Text = clsMain.ProgTitle + " (Ver." + myFvInfo.ProductVersion + ")"
            WriteTraceLog(myClassNm + "-----開始-----", Nothing)

            clsEnv.initialize()

            Dim dspLeft As Integer
            Dim dspTop As Integer
            Dim dspWidth As Integer
            Dim dspHeight As Integer
            Dim dspWindowState As FormWindowState
            ')開始位置、大きさを変える(暫定)
            clsFormInfo.ReadFromSize(Name, dspLeft, dspTop, dspWidth, dspHeight, dspWindowState)
            ' The position, size and window state come from clsFormInfo.ReadFromSize keyed by the
            ' form's Name; FormClosed writes them back with SaveFromSize.
            Left = dspLeft
            Top = dspTop
            Width = dspWidth
            Height = dspHeight
            WindowState = dspWindowState
            ' Default column widths are computed first, and the ReadColWidths call that follows
            ' runs after them so saved widths can replace the defaults.
            InitDataGriView(dgvList)
            '列の大きさ読込み
            dgvList.ReadColWidths()

            ')カレントディレクトリ変更
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)

            ')データベースとの接続
            m_ObjDb.SetParams("Microsoft.Jet.OLEDB.4.0", "Dat\SavePasswd.dat")
            ')パスワード変更
            m_ObjDb.ChangeDbPasswd()
            ' SetCurrentDirectory comes before this so the relative "Dat\SavePasswd.dat" path
            ' given to SetParams resolves under the application folder. ChangeDbPasswd is called
            ' before Connect.
            m_ObjDb.Connect()

            Dim dt As DataTable
            ' Only row 0 of TBL_MyPasswd is read; writers here always delete the table before
            ' inserting, which keeps at most one row.
            dt = m_ObjDb.ExecuteSqlS("SELECT * FROM TBL_MyPasswd")
            If dt.Rows.Count > 0 Then
                Dim w_MyPw As String
                w_MyPw = dt.Rows(0)("MyPasswd").ToString
                ')マイパスワード
                If w_MyPw.IndexOf("***") = 0 And w_MyPw.Length >= 3 Then
                    w_MyPw = w_MyPw.Substring(3)
                    ' Decryption is not wrapped locally, so a failure here goes to the outer Catch
                    ' and SystemError, and the list is never shown.
                    w_MyPw = clsCriptDes3.CryptDes3Strs(w_MyPw, False, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                    ' "###" marks a random filler value, meaning no startup password is in use, so
                    ' startup passes without a prompt.
                    If w_MyPw.IndexOf("###") = 0 And w_MyPw.Length >= 3 Then
                        chkMyPasswd.Checked = False
                        m_MyPasswdOk = True
                    ElseIf w_MyPw.IndexOf("@@@") = 0 And w_MyPw.Length >= 3 Then
                        ' Setting Checked here does not run the checkbox dialog logic because
                        ' m_FromInit is still False during Load.
                        chkMyPasswd.Checked = True
                        m_MyPasswd = w_MyPw.Substring(3)
                        'マイパスワードの確認
                        frmCheckMyPasswd.ShowDialog()
                    End If
                End If
            Else
                ')初期化(マイパスワード)
                m_MyPasswd = ""
                ')確認
                Dim dtChk As DataTable
                ' With no startup password row, a first start (TBL_SeePasswd empty) creates a
                ' filler record. If entries already exist, m_MyPasswdOk stays False and the data
                ' is reported broken below.
                dtChk = m_ObjDb.ExecuteSqlS("SELECT * FROM TBL_SeePasswd ORDER BY clmKey DESC")
                If dtChk.Rows.Count = 0 Then
                    Dim w_MyPw As String
                    ' Random.Next(100000, 999999) yields 100000 to 999998, a six-digit filler
                    ' number, seeded from TickCount.
                    Dim rnd As New System.Random(System.Environment.TickCount)
                    w_MyPw = "" & rnd.Next(100000, 999999)
                    Try
                        ' Example: filler 123456 is encrypted as "###123456" and stored as "***"
                        ' plus the ciphertext. If encryption throws, the bare digits are stored;
                        ' on the next start they lack "***", so the row matches neither branch.
                        w_MyPw = "***" + clsCriptDes3.CryptDes3Strs("###" + w_MyPw, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                    Catch ex As Exception

                    End Try
                    ' The delete before the insert keeps TBL_MyPasswd at one row; the commit makes
                    ' both statements permanent.
                    m_ObjDb.ExecuteSqlS("DELETE FROM TBL_MyPasswd")
                    m_ObjDb.ExecuteSqlS("INSERT INTO TBL_MyPasswd(MyPasswd) VALUES('" + w_MyPw + "')")
                    m_ObjDb.CommitTransaction()
                    chkMyPasswd.Checked = False
                    m_MyPasswdOk = True
                End If
            End If
            ' Reached with True only via the "###" record, the new filler record, or
            ' frmCheckMyPasswd leaving the flag True after the "@@@" prompt.
            If m_MyPasswdOk Then
                ')一覧データの表示
                DspList()
            Else
                ' The message is followed by End, which terminates the whole process at once, so
                ' no other form or close handler logic runs.
                MessageBox.Show("データが壊れています。    ", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End If
            ' An interval of 1 ms makes the first file poll run almost at once; tmrLoop_Tick then
            ' switches to 1000 ms.
            tmrLoop.Interval = 1
            tmrLoop.Enabled = True
            ' Only now do user changes to the checkbox take effect, since every earlier Checked
            ' assignment in Load happened with this False.
            m_FromInit = True
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 終了
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Try
            ' The steps run in order and stop at the first exception, so a failed Disconnect skips
            ' saving column widths, window geometry and the end log line.
            m_ObjDb.Disconnect()
            '列の大きさ書込み
            dgvList.SaveColWidths()
            '終了位置、大きさを保存する(暫定)
            clsFormInfo.SaveFromSize(Name, Left, Top, Width, Height, WindowState)
            WriteTraceLog(myClassNm + "-----終了-----", Nothing)
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' データグリッドビュー初期処理
    ''' </summary>
    ''' <param name="dgv">[I/ ]データグリッドビュー</param>
    Private Sub InitDataGriView(ByVal dgv As DataGridView)
        ' Starting value 25 is added to the fixed columns' widths before the rest is split three
        ' ways.
        Dim w_DgvFixSum As Integer = 25

        dgvList.Columns("clmNo").Width = 40
        w_DgvFixSum += dgv.Columns("clmNo").Width
        dgvList.Columns("clmId").Width = 100
        w_DgvFixSum += dgv.Columns("clmId").Width
        dgvList.Columns("clmPasswd1").Width = 100
        w_DgvFixSum += dgv.Columns("clmPasswd1").Width
        dgvList.Columns("clmPasswd2").Width = 100
        w_DgvFixSum += dgv.Columns("clmPasswd2").Width
        ' The grid width minus the fixed sum is split equally across title, URL and notes.
        ' Example: 25+40+100+100+100 = 365, so a 965-pixel grid gives CInt(600/3) = 200 each; CInt
        ' rounds, so the three may not add up exactly.
        dgvList.Columns("clmTitle").Width = CInt((dgvList.Width - w_DgvFixSum) / 3)
        dgvList.Columns("clmUrl").Width = CInt((dgvList.Width - w_DgvFixSum) / 3)
        dgvList.Columns("clmEtc").Width = CInt((dgvList.Width - w_DgvFixSum) / 3)
    End Sub

    ''' <summary>
    ''' マイパスワードの利用チェックボックスの変更時処理
    ''' </summary>
    Private Sub chkMyPasswd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMyPasswd.CheckedChanged
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        ' The entry value is saved so the Finally restores it. The assignment to False below keeps
        ' the reverting Checked assignments (No answer, cancelled dialog) from re-running this
        ' logic.
        Dim myOldFromInit As Boolean = m_FromInit
        Try
            If myOldFromInit Then
                m_FromInit = False
                ' Checking asks for a new startup password; unchecking asks for confirmation and
                ' replaces the record with a "###" filler.
                If chkMyPasswd.Checked Then
                    ')パスワード入力ダイアログ表示
                    m_MyPasswdOk = False
                    ' m_MyPasswdOk is cleared before the dialog, so it stays False unless the
                    ' dialog sets it again; only then is m_MyPasswd encrypted and stored.
                    frmSaveMyPasswd.ShowDialog()
                    If m_MyPasswdOk Then
                        Dim w_MyPw As String = m_MyPasswd
                        Try
                            ' The stored form is "***" plus the ciphertext of "@@@" and the
                            ' password, which Load decodes on the next start. A failed encryption
                            ' leaves the plain text in w_MyPw.
                            w_MyPw = "***" + clsCriptDes3.CryptDes3Strs("@@@" + w_MyPw, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                        Catch ex As Exception
                        End Try
                        m_ObjDb.ExecuteSqlS("DELETE FROM TBL_MyPasswd")
                        m_ObjDb.ExecuteSqlS("INSERT INTO TBL_MyPasswd(MyPasswd) VALUES('" + w_MyPw + "')")
                        m_ObjDb.CommitTransaction()

                        MessageBox.Show("起動時パスワードを設定しました。　", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' A cancelled dialog puts the box back to unchecked without another
                        ' dialog, since m_FromInit is False here.
                        chkMyPasswd.Checked = False
                    End If
                Else
                    ' Any answer other than No removes the startup password.
                    Select Case MessageBox.Show("起動時パスワードを解除しますか？", clsMain.ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Case Windows.Forms.DialogResult.No
                            chkMyPasswd.Checked = True
                        Case Else
                            ')初期化(マイパスワード)
                            m_MyPasswd = ""
                            Dim w_MyPw As String = ""
                            Dim rnd As New System.Random(System.Environment.TickCount)
                            ' Same filler scheme as in Load: a random six-digit number under the
                            ' "###" marker, so the next start passes without a prompt.
                            w_MyPw = "" & rnd.Next(100000, 999999)
                            Try
                                w_MyPw = "***" + clsCriptDes3.CryptDes3Strs("###" + w_MyPw, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                            Catch ex As Exception

                            End Try
                            m_ObjDb.ExecuteSqlS("DELETE FROM TBL_MyPasswd")
                            m_ObjDb.ExecuteSqlS("INSERT INTO TBL_MyPasswd(MyPasswd) VALUES('" + w_MyPw + "')")
                            m_ObjDb.CommitTransaction()

                            MessageBox.Show("起動時パスワードを解除しました。　", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Select

                End If
            End If
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        Finally
            ' Runs on every exit path, including the Catch, so a failure cannot leave the handler
            ' permanently disabled.
            m_FromInit = myOldFromInit
        End Try
    End Sub

    ''' <summary>
    ''' パスワード表示ボタンクリック時処理
    ''' </summary>
    Private Sub btnSeePasswd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeePasswd.Click
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Try
            ')カレントディレクトリ変更
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
            ' The relative executable name resolves under the application folder because the
            ' current directory was reset just above.
            Process.Start("SeePasswd.exe")
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 選択行変更時処理
    ''' </summary>
    Private Sub dgvList_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvList.CurrentCellChanged
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Try
            ' No current row, for example after DspList loads an empty table, disables the three
            ' row-based buttons.
            If dgvList.CurrentRow Is Nothing Then
                btnWeb.Enabled = False
                btnUpd.Enabled = False
                btnDel.Enabled = False
            Else
                ' Cell Value is an Object compared late-bound, and VB treats Nothing as equal to
                ' "" here, so an empty or unset URL disables the web button.
                If dgvList.CurrentRow.Cells("clmUrl").Value <> "" Then
                    btnWeb.Enabled = True
                Else
                    btnWeb.Enabled = False
                End If
                btnUpd.Enabled = True
                btnDel.Enabled = True
            End If
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' WEBページボタンのクリック時処理
    ''' </summary>
    Private Sub btnWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWeb.Click
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Try
            If dgvList.CurrentRow Is Nothing Then
                Exit Sub
            End If
            Dim myTarget As String
            myTarget = dgvList.CurrentRow.Cells("clmUrl").Value
            If myTarget <> "" Then
                If myTarget.IndexOf("http://") <> 0 And _
                   myTarget.IndexOf("https://") <> 0 Then
                    myTarget = "http://" + myTarget
                End If
                Process.Start(myTarget)
            End If
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 追加ボタンのクリック時処理
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Try
            ')タイトル(追加)
            m_InpFrmTitle = "情報追加"
            ')ボタン表示
            m_InpFrmButton = "追加"
            ' A call from tmrLoop_Tick sets m_SeePasswd, so the fields it filled from the file are
            ' kept. A user click clears them so the dialog opens empty.
            If Not m_SeePasswd Then
                m_InpDatKey = ""
                m_InpDatTitle = ""
                m_InpDatId = ""
                m_InpDatPasswd1 = ""
                m_InpDatPasswd2 = ""
                m_InpDatUrl = ""
                m_InpDatEtc = ""
            End If
            frmInput.ShowDialog()
            If m_InpDatOk Then
                ' ID and both passwords are each stored as "***" plus the ciphertext of "@@@" and
                ' the value. If encryption throws, the plain value is kept and DspList shows it as
                ' is, since it lacks "***". Title, URL and notes are stored unencrypted.
                Dim w_Id As String = m_InpDatId
                Try
                    w_Id = "***" + clsCriptDes3.CryptDes3Strs("@@@" + w_Id, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                Catch ex As Exception
                End Try
                Dim w_Passwd1 As String = m_InpDatPasswd1
                Try
                    w_Passwd1 = "***" + clsCriptDes3.CryptDes3Strs("@@@" + w_Passwd1, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                Catch ex As Exception
                End Try
                Dim w_Passwd2 As String = m_InpDatPasswd2
                Try
                    w_Passwd2 = "***" + clsCriptDes3.CryptDes3Strs("@@@" + w_Passwd2, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                Catch ex As Exception
                End Try
                ')ＳＱＬの実行
                m_ObjDb.ExecuteSqlS( _
                "INSERT INTO TBL_SeePasswd(" + _
                    "clmTitle,clmId,clmPasswd1,clmPasswd2,clmUrl,clmEtc" + _
                ") " + _
                "VALUES('" + _
                    Replace(m_InpDatTitle, "'", "''") + "','" + _
                    Replace(w_Id, "'", "''") + "','" + _
                    Replace(w_Passwd1, "'", "''") + "','" + _
                    Replace(w_Passwd2, "'", "''") + "','" + _
                    Replace(m_InpDatUrl, "'", "''") + "','" + _
                    Replace(m_InpDatEtc, "'", "''") + _
                "')" _
                )
                'コミット
                m_ObjDb.CommitTransaction()
                '一覧データの表示
                DspList()
            End If

        Catch ex As Exception
            ' clmKey is not supplied in the insert; DspList reads it back from the table when the
            ' list is reloaded.
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 更新ボタンのクリック時処理
    ''' </summary>
    Private Sub btnUpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpd.Click
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Try
            If dgvList.CurrentRow Is Nothing Then
                Exit Sub
            End If
            ')タイトル(更新)
            m_InpFrmTitle = "情報更新"
            ')ボタン表示
            m_InpFrmButton = "更新"
            ' Values come from the grid, so frmInput gets the decrypted ID and passwords that
            ' DspList placed there; the three are encrypted again before the update.
            m_InpDatKey = dgvList.CurrentRow.Cells("clmKey").Value
            m_InpDatTitle = dgvList.CurrentRow.Cells("clmTitle").Value
            m_InpDatId = dgvList.CurrentRow.Cells("clmId").Value
            m_InpDatPasswd1 = dgvList.CurrentRow.Cells("clmPasswd1").Value
            m_InpDatPasswd2 = dgvList.CurrentRow.Cells("clmPasswd2").Value
            m_InpDatUrl = dgvList.CurrentRow.Cells("clmUrl").Value
            m_InpDatEtc = dgvList.CurrentRow.Cells("clmEtc").Value
            frmInput.ShowDialog()
            If m_InpDatOk Then
                ' Same "***" plus encrypted "@@@" encoding as the add handler, so DspList can
                ' decode updated rows the same way.
                Dim w_Id As String = m_InpDatId
                Try
                    w_Id = "***" + clsCriptDes3.CryptDes3Strs("@@@" + w_Id, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                Catch ex As Exception
                End Try
                Dim w_Passwd1 As String = m_InpDatPasswd1
                Try
                    w_Passwd1 = "***" + clsCriptDes3.CryptDes3Strs("@@@" + w_Passwd1, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                Catch ex As Exception
                End Try
                Dim w_Passwd2 As String = m_InpDatPasswd2
                Try
                    w_Passwd2 = "***" + clsCriptDes3.CryptDes3Strs("@@@" + w_Passwd2, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                Catch ex As Exception
                End Try
                ')ＳＱＬの実行
                m_ObjDb.ExecuteSqlS( _
                "UPDATE TBL_SeePasswd " + _
                  "SET clmTitle='" + Replace(m_InpDatTitle, "'", "''") + "'," + _
                    "clmId='" + Replace(w_Id, "'", "''") + "'," + _
                    "clmPasswd1='" + Replace(w_Passwd1, "'", "''") + "'," + _
                    "clmPasswd2='" + Replace(w_Passwd2, "'", "''") + "'," + _
                    "clmUrl='" + Replace(m_InpDatUrl, "'", "''") + "'," + _
                    "clmEtc='" + Replace(m_InpDatEtc, "'", "''") + "'" + _
                  " WHERE clmKey=" + m_InpDatKey + "" _
                )
                'コミット
                m_ObjDb.CommitTransaction()
                '一覧データの表示
                DspList()
            End If

        Catch ex As Exception
            ' The key goes into the WHERE clause unquoted, as the text DspList copied from the
            ' table's clmKey column.
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 削除ボタンのクリック時処理
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Try
            If dgvList.CurrentRow Is Nothing Then
                Exit Sub
            End If
            ')タイトル(削除)
            m_InpFrmTitle = "情報削除"
            ')ボタン表示
            m_InpFrmButton = "削除"
            ' The row is loaded into the shared fields so frmInput can show it. Only its OK result
            ' (m_InpDatOk) leads to the delete; the delete uses just m_InpDatKey.
            m_InpDatKey = dgvList.CurrentRow.Cells("clmKey").Value
            m_InpDatTitle = dgvList.CurrentRow.Cells("clmTitle").Value
            m_InpDatId = dgvList.CurrentRow.Cells("clmId").Value
            m_InpDatPasswd1 = dgvList.CurrentRow.Cells("clmPasswd1").Value
            m_InpDatPasswd2 = dgvList.CurrentRow.Cells("clmPasswd2").Value
            m_InpDatUrl = dgvList.CurrentRow.Cells("clmUrl").Value
            m_InpDatEtc = dgvList.CurrentRow.Cells("clmEtc").Value
            frmInput.ShowDialog()
            If m_InpDatOk Then
                ')ＳＱＬの実行
                m_ObjDb.ExecuteSqlS( _
                "DELETE FROM TBL_SeePasswd " + _
                "WHERE clmKey=" + m_InpDatKey + "" _
                )
                'コミット
                m_ObjDb.CommitTransaction()
                '一覧データの表示
                DspList()
            End If

        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' データグリッドのダブルクリック時処理
    ''' </summary>
    Private Sub dgvList_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        Try
            ' Double-clicking a URL cell opens the page, and any other cell opens the update
            ' dialog. Both handlers act on dgvList.CurrentRow, not on e.RowIndex.
            If e.ColumnIndex = clmUrl.Index Then
                btnWeb_Click(Nothing, Nothing)
            Else
                btnUpd_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 一覧データの表示
    ''' </summary>
    Private Sub DspList()
        ' Rebuilds the grid from the table, highest clmKey first. Called after Load and after each
        ' committed add, update or delete.
        Dim myDt As DataTable
        Dim i As Integer
        Dim w_Id As String
        Dim w_Passwd1 As String
        Dim w_Passwd2 As String

        myDt = m_ObjDb.ExecuteSqlS("SELECT * FROM TBL_SeePasswd ORDER BY clmKey DESC")
        ' Rows are cleared before refilling, so after Rows.Add row index i matches table row i and
        ' clmNo is the 1-based position.
        dgvList.Rows.Clear()
        For i = 0 To myDt.Rows.Count - 1
            ' A value without "***" is shown exactly as stored. A decrypted value without "@@@" is
            ' shown whole. Example: "***" plus ciphertext decrypting to "@@@abc" shows "abc".
            ' Decryption errors are not caught here and reach the caller's Catch.
            w_Id = myDt.Rows(i)("clmId").ToString
            If w_Id.IndexOf("***") = 0 And w_Id.Length >= 3 Then
                w_Id = w_Id.Substring(3)
                w_Id = clsCriptDes3.CryptDes3Strs(w_Id, False, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                If w_Id.IndexOf("@@@") = 0 And w_Id.Length >= 3 Then
                    w_Id = w_Id.Substring(3)
                End If
            End If
            w_Passwd1 = myDt.Rows(i)("clmPasswd1").ToString
            If w_Passwd1.IndexOf("***") = 0 And w_Passwd1.Length >= 3 Then
                w_Passwd1 = w_Passwd1.Substring(3)
                w_Passwd1 = clsCriptDes3.CryptDes3Strs(w_Passwd1, False, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                If w_Passwd1.IndexOf("@@@") = 0 And w_Passwd1.Length >= 3 Then
                    w_Passwd1 = w_Passwd1.Substring(3)
                End If
            End If
            w_Passwd2 = myDt.Rows(i)("clmPasswd2").ToString
            If w_Passwd2.IndexOf("***") = 0 And w_Passwd2.Length >= 3 Then
                w_Passwd2 = w_Passwd2.Substring(3)
                w_Passwd2 = clsCriptDes3.CryptDes3Strs(w_Passwd2, False, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
                If w_Passwd2.IndexOf("@@@") = 0 And w_Passwd2.Length >= 3 Then
                    w_Passwd2 = w_Passwd2.Substring(3)
                End If
            End If
            dgvList.Rows.Add()
            dgvList.Rows(i).Cells("clmNo").Value = "" & (i + 1)
            dgvList.Rows(i).Cells("clmKey").Value = myDt.Rows(i)("clmKey").ToString
            dgvList.Rows(i).Cells("clmTitle").Value = myDt.Rows(i)("clmTitle").ToString
            dgvList.Rows(i).Cells("clmId").Value = w_Id
            dgvList.Rows(i).Cells("clmPasswd1").Value = w_Passwd1
            dgvList.Rows(i).Cells("clmPasswd2").Value = w_Passwd2
            dgvList.Rows(i).Cells("clmUrl").Value = myDt.Rows(i)("clmUrl").ToString
            dgvList.Rows(i).Cells("clmEtc").Value = myDt.Rows(i)("clmEtc").ToString
        Next
        ' Called directly so the button states follow the reloaded rows, such as disabling them
        ' when the table is empty.
        dgvList_CurrentCellChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' ソート処理時処理
    ''' </summary>
    Private Sub dgvList_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvList.Sorted
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name

        Dim i As Integer
        Try
            ' After a column sort, clmNo is renumbered 1 to n in display order, so it numbers rows
            ' on screen rather than following the table.
            For i = 0 To dgvList.Rows.Count - 1
                dgvList.Rows(i).Cells("clmNo").Value = "" & (i + 1)
            Next
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
            Exit Sub
        End Try
    End Sub

    Private Sub tmrLoop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrLoop.Tick
        Dim myClassNm As String
        Dim myMethodNm As String
        Dim myStTrace As New System.Diagnostics.StackTrace(False)
        myClassNm = myStTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        myMethodNm = myStTrace.GetFrame(0).GetMethod.Name
        Try
            ' Disabled while processing so a long-running modal add dialog cannot lead to another
            ' tick starting the same work; the Finally re-enables it at 1000 ms.
            tmrLoop.Enabled = False
            ')カレントディレクトリ変更
            Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
            ' The relative path resolves under the application folder because SetCurrentDirectory
            ' runs first. The file acts as a request to open a prefilled add dialog.
            If File.Exists("Dat/SeePasswd.txt") Then
                'StreamReaderオブジェクトを作成する
                Dim sr As System.IO.StreamReader = Nothing
                Try

                    sr = New System.IO.StreamReader( _
                        "Dat/SeePasswd.txt", _
                        System.Text.Encoding.GetEncoding("Shift-JIS"))

                    '読み込みデータ
                    Dim w_ReadData As String
                    Dim d() As String
                    w_ReadData = sr.ReadLine
                    ' Six extra tabs give Split at least seven elements, so d(0) to d(4) exist
                    ' even for a short line. Example: "A<TAB>B" gives A, B and five empty strings.
                    ' A line with no text still yields one element, so UBound is never below 0.
                    d = Split(w_ReadData + vbTab + vbTab + vbTab + vbTab + vbTab + vbTab, vbTab)
                    If UBound(d) >= 0 Then
                        m_InpDatKey = ""
                        ' Field order in the line is title, ID, first password, URL and notes; the
                        ' second password and key are cleared.
                        m_InpDatTitle = d(0)
                        m_InpDatId = d(1)
                        m_InpDatPasswd1 = d(2)
                        m_InpDatPasswd2 = ""
                        m_InpDatUrl = d(3)
                        m_InpDatEtc = d(4)
                        ' Setting TopMost on and then off brings the window in front of others
                        ' without leaving it always on top.
                        TopMost = True
                        TopMost = False
                        m_SeePasswd = True
                        btnNew_Click(Nothing, Nothing)
                    End If
                    ' The reader is closed and set to Nothing before the delete so the file is no
                    ' longer held open. An exception inside this block is ignored and the file
                    ' stays, so a later tick reads it again.
                    If sr IsNot Nothing Then sr.Close()
                    sr = Nothing
                    File.Delete("Dat/SeePasswd.txt")
                Catch ex As Exception
                Finally
                    If sr IsNot Nothing Then sr.Close()
                End Try
            End If
        Catch ex As Exception
            SystemError(myClassNm + "." + myMethodNm, ex)
        Finally
            ' The Finally also restores the flag and restarts the one-second poll after an error,
            ' so the file keeps being polled after a failure.
            m_SeePasswd = False
            tmrLoop.Interval = 1000
            tmrLoop.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' システムエラー時処理
    ''' </summary>
    ''' <param name="funcnm">[I/ ]関数名</param>
    ''' <param name="ex">[I/ ]ExceptionやSqlExceptionクラスの変数</param>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        ' The two-argument form always shows the message box after logging.
        Call SystemError(funcnm, ex, True)
    End Sub

    ''' <summary>
    ''' システムエラー時処理
    ''' </summary>
    ''' <param name="funcnm">[I/ ]関数名</param>
    ''' <param name="ex">[I/ ]ExceptionやSqlExceptionクラスの変数</param>
    ''' <param name="dsp">[I/ ]メッセージ表示フラグ</param>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)
        ' Logs through WriteTraceLog first, then optionally shows the function name and exception
        ' message. Any failure inside is ignored so error reporting never throws into the caller's
        ' Catch.
        Try
            WriteTraceLog(funcnm, ex)
            If dsp Then
                MessageBox.Show( _
                  "＜システムエラー＞" + vbCrLf + _
                  funcnm + "  " + vbCrLf + vbCrLf + ex.Message, _
                  clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex2 As Exception
        End Try
    End Sub

End Class
