Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's steps on a thread of their own, starting from the shipped settings and data files,
''' and meets every dialog that the program opens with the next step queued for it.
''' </summary>
Public Class Ui
    Public Shared ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly m_Steps As New Queue(Of Action(Of Form))
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private m_Failure As ExceptionDispatchInfo

    ''' <summary>
    ''' The text of each message box (trimmed), in order; a dialog with no step queued adds "unexpected: " and
    ''' its title, and is closed.
    ''' </summary>
    Public ReadOnly Shown As New List(Of String)

    Public Shared Sub Run(ByVal body As Action(Of Ui), Optional ByVal shipped As Boolean = True)
        Dim ui As New Ui
        Dim t As New Thread(
            Sub()
                Dim tmr As New Windows.Forms.Timer With {.Interval = 20}
                AddHandler tmr.Tick, AddressOf ui.Tick
                Try
                    If shipped Then CopyShipped()
                    tmr.Start()
                    body(ui)
                Catch ex As Exception
                    If ui.m_Failure Is Nothing Then ui.m_Failure = ExceptionDispatchInfo.Capture(ex)
                Finally
                    tmr.Dispose()
                    ' The thread's default instances, shown or not; Mono's finalizer of a form left
                    ' undisposed fails.
                    With SavePasswd.My.MyProject.Forms
                        .frmMain = Nothing
                        .frmInput = Nothing
                        .frmCheckMyPasswd = Nothing
                        .frmSaveMyPasswd = Nothing
                    End With
                End Try
            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        If ui.m_Failure IsNot Nothing Then ui.m_Failure.Throw()
    End Sub

    ''' <summary>
    ''' Files as shipped: the settings, the empty data file, and no dropped Dat\SeePasswd.txt.
    ''' </summary>
    Public Shared Sub CopyShipped()
        File.Copy(Path.Combine(Dir, "Shipped", "Env.xml"), Path.Combine(Dir, "Env.xml"), True)
        File.Copy(Path.Combine(Dir, "Shipped", "SavePasswd.dat"), Path.Combine(Dir, "Dat", "SavePasswd.dat"), True)
        File.Delete(Path.Combine(Dir, "Dat", "SeePasswd.txt"))
    End Sub

    ''' <summary>
    ''' Shows the program's main window (My.Forms.frmMain), so that its Load runs.
    ''' </summary>
    Public Function Start() As frmMain
        Dim main As frmMain = SavePasswd.My.MyProject.Forms.frmMain
        main.Show()
        Return main
    End Function

    Public Sub OnDialog(Of T As Form)(ByVal [step] As Action(Of T))
        m_Steps.Enqueue(Sub(f) [step](DirectCast(f, T)))
    End Sub

    ''' <summary>
    ''' Queues the answer to the next message box: the button for result is clicked.
    ''' </summary>
    Public Sub Answer(ByVal result As DialogResult)
        OnDialog(Of Form)(Sub(f) Click(f, result))
    End Sub

    Public Shared Sub Click(ByVal msgBox As Form, ByVal result As DialogResult)
        msgBox.Controls.OfType(Of Button)().First(Function(b) b.Text = result.ToString()).PerformClick()
    End Sub

    Public Shared Function MessageText(ByVal msgBox As Form) As String
        Return CStr(msgBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(msgBox))
    End Function

    ''' <summary>
    ''' Raises a control's event the way a key or the mouse does, through its protected OnXxx method.
    ''' </summary>
    Public Shared Sub Raise(ByVal target As Control, ByVal onEvent As String, ByVal args As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    ''' <summary>
    ''' Lets the program's message loop run until cond holds, for at most ten seconds.
    ''' </summary>
    Public Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim limit As DateTime = Now.AddSeconds(10)
        Do Until cond() OrElse Now > limit
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Assert.True(cond())
    End Sub

    ' Mono's timer does not tick again while a tick runs, so each step runs after the tick: a step
    ' may open further dialogs, and they are met in turn. A default-instance dialog is the same
    ' form each time it is shown, so it is forgotten when it closes.
    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible AndAlso m_Seen.Add(f) Then
                AddHandler f.FormClosed, Sub() m_Seen.Remove(f)
                If f.GetType().Name = "MessageBoxForm" Then Shown.Add(MessageText(f).Trim())
                If m_Steps.Count = 0 Then
                    Shown.Add("unexpected: " & f.Text)
                    f.Close()
                Else
                    Dim [step] As Action(Of Form) = m_Steps.Dequeue()
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Try
                                [step](f)
                            Catch ex As Exception
                                If m_Failure Is Nothing Then m_Failure = ExceptionDispatchInfo.Capture(ex)
                                f.Close()
                            End Try
                        End Sub))
                End If
            End If
        Next
    End Sub

End Class
