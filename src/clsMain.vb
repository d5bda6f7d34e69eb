''' <summary>
''' プログラム共通
''' </summary>
Public Class clsMain

    ''' <summary>
    ''' プログラム名 (the title of the main window and of every message box)
    ''' </summary>
    Public Const ProgTitle As String = "パスワード管理ツール"

End Class
