Imports System.IO

''' <summary>
''' トレースログ
''' </summary>
Public Module modLog

    ''' <summary>
    ''' Appends one timestamped line, with the exception's text when ex is not Nothing, to
    ''' TraceLog.txt beside the program.
    ''' </summary>
    ''' <param name="msg">[I/ ]メッセージ</param>
    ''' <param name="ex">[I/ ]例外 (Nothing: なし)</param>
    Public Sub WriteTraceLog(ByVal msg As String, ByVal ex As Exception)
        Dim line As String = Now.ToString("yyyy/MM/dd HH:mm:ss.fff") & " " & msg
        If ex IsNot Nothing Then line &= " " & ex.ToString
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TraceLog.txt"), line & vbCrLf)
    End Sub

End Module
