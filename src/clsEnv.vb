Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 環境設定: the program's settings, read from and written to Env.xml beside the program.
''' </summary>
Public Class clsEnv

    ''' <summary>
    ''' 設定項目
    ''' </summary>
    Public Class clsFields
        ''' <summary>データベースパスワード (plain, or "***" + encrypted)</summary>
        Public p2 As String = ""
        ''' <summary>フォームの位置、大きさと一覧の列幅</summary>
        Public FormInfos As New List(Of clsFormInfo)
    End Class

    Public Shared Fields As New clsFields

    Private Shared ReadOnly m_FilePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Env.xml")

    ''' <summary>
    ''' 設定読込み
    ''' </summary>
    Public Shared Sub initialize()
        Using sr As New StreamReader(m_FilePath)
            Fields = CType(New XmlSerializer(GetType(clsFields)).Deserialize(sr), clsFields)
        End Using
    End Sub

    ''' <summary>
    ''' 設定書込み
    ''' </summary>
    Public Shared Sub serialize()
        Using sw As New StreamWriter(m_FilePath)
            Call New XmlSerializer(GetType(clsFields)).Serialize(sw, Fields)
        End Using
    End Sub

End Class
