''' <summary>
''' データグリッドビュー: remembers its column widths across starts, and copies the selected cells
''' to the clipboard with Ctrl+C.
''' </summary>
Public Class clsDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' 列の大きさ読込み
    ''' </summary>
    Public Sub ReadColWidths()
        Dim v As Integer() = clsFormInfo.ReadValues(FindForm().Name & "." & Name)
        If v.Length = Columns.Count Then
            For i As Integer = 0 To v.Length - 1
                Columns(i).Width = v(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 列の大きさ書込み
    ''' </summary>
    Public Sub SaveColWidths()
        clsFormInfo.SaveValues(FindForm().Name & "." & Name, Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Width).ToArray())
    End Sub

    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
        If e.KeyData = (Keys.Control Or Keys.C) Then
            Dim data As DataObject = GetClipboardContent()
            If data IsNot Nothing Then Clipboard.SetDataObject(data)
            Return True
        End If
        Return MyBase.ProcessDataGridViewKey(e)
    End Function

End Class
