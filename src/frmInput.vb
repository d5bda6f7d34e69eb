' Edits one entry by copying its fields from public fields on frmMain and back again. Load clears
' frmMain.m_InpDatOk, takes the window title and button caption from frmMain, and fills the six
' text boxes. btnSet_Click asks for confirmation, writes all six boxes back, sets m_InpDatOk to
' True and closes. Closing the form any other way leaves the flag False. Exceptions in each
' handler are logged and shown by SystemError.
Imports SavePasswd.clsMain
Imports SavePasswd.modLog
Imports System.Diagnostics

Public Class frmInput

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strModuleName As String
        Dim strFuncName As String

        Dim objStackTrace As StackTrace
        objStackTrace = New StackTrace(False)

        strModuleName = objStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        strFuncName = objStackTrace.GetFrame(0).GetMethod.Name

        Try
            ' Reset first, so a True left from a previous edit cannot be mistaken for confirmation
            ' of this one.
            frmMain.m_InpDatOk = False

            ' Caption and button text come from frmMain, so one form serves whatever action the
            ' caller names. The button text is also reused in the confirmation prompt.
            Me.Text = frmMain.m_InpFrmTitle
            btnSet.Text = frmMain.m_InpFrmButton

            txtTitle.Text = frmMain.m_InpDatTitle
            txtId.Text = frmMain.m_InpDatId
            txtPasswd1.Text = frmMain.m_InpDatPasswd1
            txtPasswd2.Text = frmMain.m_InpDatPasswd2
            txtUrl.Text = frmMain.m_InpDatUrl
            txtEtc.Text = frmMain.m_InpDatEtc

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

            ' The prompt is the button caption followed by a fixed question. Answering No returns
            ' with frmMain's fields untouched and the flag still False.
            If MessageBox.Show(btnSet.Text & "します。宜しいですか？　", ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            ' Values are written back only after confirmation and are stored exactly as typed,
            ' empty strings included.
            frmMain.m_InpDatTitle = txtTitle.Text
            frmMain.m_InpDatId = txtId.Text
            frmMain.m_InpDatPasswd1 = txtPasswd1.Text
            frmMain.m_InpDatPasswd2 = txtPasswd2.Text
            frmMain.m_InpDatUrl = txtUrl.Text
            frmMain.m_InpDatEtc = txtEtc.Text

            ' Set after all six fields are copied and before Close, so the flag is True only when
            ' every field holds the new value.
            frmMain.m_InpDatOk = True
            Me.Close()

        Catch ex As Exception
            Call SystemError(strModuleName & "." & strFuncName, ex)
        End Try
    End Sub

    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        Call SystemError(funcnm, ex, True)
    End Sub

    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)

        Try
            ' Logging comes first, so the error is recorded even if the message box then fails.
            WriteTraceLog(funcnm, ex)
            If dsp = True Then
                MessageBox.Show("＜システムエラー＞" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex1 As Exception
        End Try

    End Sub
End Class
