' Gates startup behind a password check against frmMain.m_MyPasswd and reports the result through
' the shared flag frmMain.m_MyPasswdOk. Load clears the flag. btnSet_Click, also reached by
' pressing Enter in the text box, sets the flag only on a match and then closes the form.
' FormClosing reads the flag: while it is still False, closing asks for confirmation, and if the
' user accepts, frmMain closes as well. Each handler wraps its body in Try and sends exceptions to
' SystemError, labelled with its own type and method name.
Imports SavePasswd.clsMain
Imports SavePasswd.modLog
Imports System.Diagnostics

Public Class frmCheckMyPasswd

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strModuleName As String
        Dim strFuncName As String

        Dim objStackTrace As StackTrace
        ' Frame 0 is this handler, so the label built below names the method that actually failed.
        ' False skips file and line info.
        objStackTrace = New StackTrace(False)

        strModuleName = objStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        strFuncName = objStackTrace.GetFrame(0).GetMethod.Name

        Try
            ' Cleared on each load, so a True left over from an earlier showing cannot let the
            ' form close without the quit prompt.
            frmMain.m_MyPasswdOk = False
        Catch ex As Exception
            Call SystemError(strModuleName & "." & strFuncName, ex)
        End Try

    End Sub

    Private Sub frmCheckMyPasswd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim strModuleName As String
        Dim strFuncName As String

        Dim objStackTrace As StackTrace
        objStackTrace = New StackTrace(False)

        strModuleName = objStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        strFuncName = objStackTrace.GetFrame(0).GetMethod.Name

        Try
            ' A True flag means btnSet_Click accepted the password and is closing the form itself,
            ' so no prompt is wanted.
            If Not frmMain.m_MyPasswdOk Then
                If MessageBox.Show("終了しますが宜しいですか？　", ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    ' Cancelling keeps the password form open for another try.
                    e.Cancel = True
                    Exit Sub
                Else
                    ' Accepting quits, so the main form is closed along with this one.
                    frmMain.Close()
                End If
            End If

        Catch ex As Exception
            Call SystemError(strModuleName & "." & strFuncName, ex)
        End Try
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dim strModuleName As String
        Dim strFuncName As String

        Dim objStackTrace As StackTrace
        objStackTrace = New StackTrace(False)

        strModuleName = objStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        strFuncName = objStackTrace.GetFrame(0).GetMethod.Name

        Try
        Catch ex As Exception
            Call SystemError(strModuleName & "." & strFuncName, ex)
        End Try
    End Sub

    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click

        Dim strModuleName As String
        Dim strFuncName As String

        Dim objStackTrace As StackTrace
        objStackTrace = New StackTrace(False)

        strModuleName = objStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        strFuncName = objStackTrace.GetFrame(0).GetMethod.Name

        Try

            ' A wrong entry shows an error and returns, leaving the flag False and the form open.
            If frmMain.m_MyPasswd <> txtMyPasswd.Text Then
                MessageBox.Show("起動時パスワードが誤っています。　", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else
                ' The flag must be set before Me.Close, because Close raises FormClosing, which
                ' would otherwise treat this as an unverified exit and show the quit prompt.
                frmMain.m_MyPasswdOk = True
                Me.Close()
            End If

        Catch ex As Exception
            Call SystemError(strModuleName & "." & strFuncName, ex)
        End Try


    End Sub

    Private Sub txtMyPasswd_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMyPasswd.KeyPress

        Dim strModuleName As String
        Dim strFuncName As String

        Dim objStackTrace As StackTrace
        objStackTrace = New StackTrace(False)

        strModuleName = objStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        strFuncName = objStackTrace.GetFrame(0).GetMethod.Name

        Try
            If e.KeyChar = ChrW(Keys.Enter) Then
                ' Enter submits exactly as the button does; the click handler never reads sender
                ' or e, so Nothing is passed for both.
                btnSet_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
            Call SystemError(strModuleName & "." & strFuncName, ex)
        End Try

    End Sub

    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        ' Shorthand that always shows the message box after logging.
        Call SystemError(funcnm, ex, True)
    End Sub

    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)

        ' Exceptions from logging or the message box are caught and dropped, so the error path
        ' never throws back into a handler.
        Try
            WriteTraceLog(funcnm, ex)
            If dsp = True Then
                MessageBox.Show("＜システムエラー＞" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex1 As Exception
        End Try

    End Sub


End Class
