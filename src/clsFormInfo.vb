''' <summary>
''' フォーム情報: one saved set of values (a form's place, size and state, or a grid's column
''' widths) under a name, kept in clsEnv's settings.
''' </summary>
Public Class clsFormInfo

    Public Name As String = ""
    Public Values As Integer() = {}

    ''' <summary>
    ''' 位置、大きさ読込み. Before anything is saved, the form's own place, size and state (its
    ''' designer's) are given back.
    ''' </summary>
    Public Shared Sub ReadFromSize(ByVal formName As String, ByRef left As Integer, ByRef top As Integer, ByRef width As Integer, ByRef height As Integer, ByRef windowState As FormWindowState)
        Dim v As Integer() = ReadValues(formName)
        If v.Length = 5 Then
            left = v(0)
            top = v(1)
            width = v(2)
            height = v(3)
            windowState = CType(v(4), FormWindowState)
        Else
            Dim frm As Form = Application.OpenForms(formName)
            left = frm.Left
            top = frm.Top
            width = frm.Width
            height = frm.Height
            windowState = frm.WindowState
        End If
    End Sub

    ''' <summary>
    ''' 位置、大きさ保存
    ''' </summary>
    Public Shared Sub SaveFromSize(ByVal formName As String, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal windowState As FormWindowState)
        SaveValues(formName, New Integer() {left, top, width, height, windowState})
    End Sub

    Friend Shared Function ReadValues(ByVal name As String) As Integer()
        Dim info As clsFormInfo = clsEnv.Fields.FormInfos.Find(Function(f) f.Name = name)
        If info Is Nothing Then Return New Integer() {}
        Return info.Values
    End Function

    Friend Shared Sub SaveValues(ByVal name As String, ByVal values As Integer())
        clsEnv.Fields.FormInfos.RemoveAll(Function(f) f.Name = name)
        clsEnv.Fields.FormInfos.Add(New clsFormInfo With {.Name = name, .Values = values})
        clsEnv.serialize()
    End Sub

End Class
