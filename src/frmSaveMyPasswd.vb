' Collects a startup password typed twice and, only when both entries match, hands it to frmMain
' through its shared fields m_MyPasswdOk and m_MyPasswd before closing. Loading the form clears
' both text boxes and resets the flag. If the form closes any other way, the flag stays False.
' Each event handler takes its own class and method name from the current stack frame. It passes
' that label, with any exception, to SystemError, which logs the error and shows it.
Option Explicit On

Imports Microsoft.Win32

Imports System
Imports System.Windows.Forms
Imports System.xml
Imports System.Data.SqlClient

Partial Public Class frmSaveMyPasswd

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '----------------------------------------------------------------------------
        ' 宣言
        '----------------------------------------------------------------------------
        Dim className As String                         ' クラス名
        Dim funcName As String                          ' 関数名

        ' スタックフレーム
        Dim st As New StackTrace(False)

        ' フレームオブジェクト
        Dim sf As StackFrame

        '----------------------------------------------------------------------------
        ' 初期処理
        '----------------------------------------------------------------------------

        ' フレームオブジェクト
        sf = st.GetFrame(0)

        ' クラス名、関数名
        className = sf.GetMethod.ReflectedType.FullName
        ' Frame 0 of a StackTrace built inside a method is that method itself, so the label
        ' becomes something like "<namespace>.frmSaveMyPasswd.frmMain_Load" without any hard-coded
        ' name.
        funcName = sf.GetMethod.Name

        Try
            ' The flag is reset on every load, so a value of True can only come from a successful
            ' btnSet_Click during this showing of the form.
            frmMain.m_MyPasswdOk = False
            Me.txtMyPasswd.Text = ""
            Me.txtMyPasswd2.Text = ""
        Catch ex As Exception
            SystemError(className & "." & funcName, ex)
        End Try
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '----------------------------------------------------------------------------
        ' 宣言
        '----------------------------------------------------------------------------
        Dim className As String                         ' クラス名
        Dim funcName As String                          ' 関数名

        ' スタックフレーム
        Dim st As New StackTrace(False)

        ' フレームオブジェクト
        Dim sf As StackFrame

        '----------------------------------------------------------------------------
        ' 初期処理
        '----------------------------------------------------------------------------

        ' フレームオブジェクト
        sf = st.GetFrame(0)

        ' クラス名、関数名
        className = sf.GetMethod.ReflectedType.FullName
        funcName = sf.GetMethod.Name

        Try
        Catch ex As Exception
            SystemError(className & "." & funcName, ex)
        End Try
    End Sub

    Private Sub btnSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSet.Click
        '----------------------------------------------------------------------------
        ' 宣言
        '----------------------------------------------------------------------------
        Dim className As String                         ' クラス名
        Dim funcName As String                          ' 関数名

        ' スタックフレーム
        Dim st As New StackTrace(False)

        ' フレームオブジェクト
        Dim sf As StackFrame

        '----------------------------------------------------------------------------
        ' 初期処理
        '----------------------------------------------------------------------------

        ' フレームオブジェクト
        sf = st.GetFrame(0)

        ' クラス名、関数名
        className = sf.GetMethod.ReflectedType.FullName
        funcName = sf.GetMethod.Name

        Try
            '----------------------------------------------------------------------------
            ' チェック処理
            '----------------------------------------------------------------------------
            If Me.txtMyPasswd.Text <> Me.txtMyPasswd2.Text Then
                MessageBox.Show("起動時パスワード(確認)が誤っています。　", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ' On a mismatch the form stays open with both entries intact, and m_MyPasswdOk
                ' keeps the False set at load.
                Exit Sub
            End If
            ' The flag and the password are both written before Close, so whatever runs once the
            ' form has closed already sees the accepted value.
            frmMain.m_MyPasswdOk = True
            frmMain.m_MyPasswd = Me.txtMyPasswd.Text
            Me.Close()


        Catch ex As Exception
            SystemError(className & "." & funcName, ex)
        End Try
    End Sub

    '===============================================================================
    '   機能：システムエラー処理
    '
    '   引数：funcnm 関数名
    '           ex   例外
    '
    '   戻値：なし
    '
    '===============================================================================
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        ' This overload always passes True, so every handler error is both logged and shown to the
        ' user.
        SystemError(funcnm, ex, True)
    End Sub
    '===============================================================================
    '   機能：システムエラー処理
    '
    '   引数：funcnm 関数名
    '           ex   例外
    '           dsp  True =表示あり、False=表示なし
    '
    '   戻値：なし
    '
    '===============================================================================
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)

        ' Everything here sits in a Try with an empty Catch. A failure while writing the trace log
        ' or showing the message box is swallowed, so it cannot raise a second exception out of
        ' the error handler.
        Try

            ' トレースログ書き込み
            WriteTraceLog(funcnm, ex)

            ' When dsp is False the error is only written to the trace log and the user sees
            ' nothing.
            If dsp = True Then
                ' エラーメッセージ
                MessageBox.Show("＜システムエラー＞" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If

        Catch ex1 As Exception

        End Try

    End Sub

End Class
