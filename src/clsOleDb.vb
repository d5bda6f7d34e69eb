' Wraps one OleDbConnection for Access (Jet), SQL Server and Oracle providers. SetParams stores
' the connection settings, Connect builds a connection string from them and opens it, and
' ExecuteSql or ExecuteSqlS runs each statement after ConnectCheck has probed the link or reopened
' it. The open connection, the current transaction and the database target detected at the last
' Connect are shared instance state. So every command joins any transaction begun with
' BeginTransaction, and every literal built by ToDbVal follows the detected dialect. FrDbVal turns
' result values back into strings, and ChangeDbPasswd replaces the Jet database password and
' stores the new one through clsEnv.
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Security.Cryptography
Public Class clsOleDb

    ''' <summary>
    ''' Value kinds for ToDbVal: STR, NUM, DTE (date only), TIM (time only), DTM (date and time),
    ''' BOL (written as 1 or 0), and SYD, which ignores the value and yields the server's current
    ''' date-time function.
    ''' </summary>
    Public Enum DBCTY
        STR
        NUM
        DTE
        TIM
        DTM
        BOL
        SYD = 9
    End Enum

    ''' <summary>
    ''' Database dialect that Connect picks from the provider text in the connection string. ETC
    ''' stays in place when no known provider text is found.
    ''' </summary>
    Public Enum DBTGT
        ACC = 1
        SQL = 2
        ORA = 3
        ETC = 9
    End Enum

    ''' <summary>
    ''' ChangeDbPasswd acts only when the resolved password equals PROGPASS1 and PROGPASS2 joined in
    ''' that order.
    ''' </summary>
    Private Const PROGPASS1 As String = "PROGPASS1_PLACEHOLDER"
    Private Const PROGPASS2 As String = "PROGPASS2_PLACEHOLDER"
    Private Const PROGPASS3 As String = "PROGPASS3_PLACEHOLDER"
    Private Const PROGPASS4 As String = "PROGPASS4_PLACEHOLDER"
    Private Const PROGPASS5 As String = "PROGPASS5_PLACEHOLDER"

    ''' <summary>
    ''' Chooses the SQL dialect in ToDbVal. It changes only when Connect recognises a provider, so
    ''' an unrecognised provider keeps the previous value.
    ''' </summary>
    Private _dbTgt As Integer = DBTGT.ETC
    Private _prv As String = ""
    Private _dsn As String = ""
    Private _dbn As String = ""
    Private _uid As String = ""
    Private _pas As String = ""
    Private _cst As String = ""
    ''' <summary>
    ''' -1 means no Connect Timeout entry is added to the connection string.
    ''' </summary>
    Private _tot As Integer = -1

    ''' <summary>
    ''' One connection object serves the instance for its whole life. Connect reopens it, and
    ''' Disconnect closes it.
    ''' </summary>
    Private _con As New OleDbConnection
    ''' <summary>
    ''' Transaction from BeginTransaction. Every command is created with it, and Commit or Rollback
    ''' sets it back to Nothing.
    ''' </summary>
    Private _trn As OleDbTransaction = Nothing

    Public Sub SetParams(ByVal prv As String, ByVal dsn As String)
        SetParams(prv, dsn, "", "", "", "", -1)
    End Sub

    Public Sub SetParams(ByVal prv As String, ByVal dsn As String, ByVal dbn As String, ByVal uid As String, ByVal pas As String)
        SetParams(prv, dsn, dbn, uid, pas, "", -1)
    End Sub

    Public Sub SetParams(ByVal prv As String, ByVal dsn As String, ByVal dbn As String, ByVal uid As String, ByVal pas As String, ByVal cst As String)
        SetParams(prv, dsn, dbn, uid, pas, cst, -1)
    End Sub

    ''' <summary>
    ''' Nothing arguments become "" so that the comparison below never sees Nothing. The timeout is
    ''' not part of that comparison, so a call that differs only in tot on an open connection keeps
    ''' the old timeout.
    ''' </summary>
    Public Sub SetParams(ByVal prv As String, ByVal dsn As String, ByVal dbn As String, ByVal uid As String, ByVal pas As String, ByVal cst As String, ByVal tot As Integer)
        Try
            If prv = Nothing Then prv = ""
            If dsn = Nothing Then dsn = ""
            If dbn = Nothing Then dbn = ""
            If uid = Nothing Then uid = ""
            If pas = Nothing Then pas = ""
            If cst = Nothing Then cst = ""
            ' With an open connection and identical settings the call returns early and the live
            ' connection is kept. Any changed setting closes it, so the next Connect or
            ' ConnectCheck reopens it with the new values.
            If (_con.State <> ConnectionState.Closed And _con.State <> ConnectionState.Broken) Then
                If prv.Equals(_prv) And dsn.Equals(_dsn) And dbn.Equals(_dbn) And uid.Equals(_uid) And pas.Equals(_pas) And cst.Equals(_cst) Then
                    Exit Sub
                Else
                    Disconnect()       'ＤＢ切断処理
                End If
            End If
            _prv = prv
            _dsn = dsn
            _dbn = dbn
            _uid = uid
            _pas = pas
            _cst = cst
            _tot = tot
        Catch ex As Exception
            WriteTraceLog("SetParams Error:" & ex.Message, Nothing)
            Throw New Exception("ＤＢ接続情報設定エラー", ex)
        End Try
    End Sub

    Public Sub Connect()
        Connect(_prv, _dsn, _dbn, _uid, _pas, _cst, _tot, False)
    End Sub

    Public Sub Connect(ByVal prv As String, ByVal dsn As String)
        Connect(prv, dsn, "", "", "", "", -1, False)
    End Sub

    Public Sub Connect(ByVal prv As String, ByVal dsn As String, ByVal dbn As String, ByVal uid As String, ByVal pas As String)
        Connect(prv, dsn, dbn, uid, pas, "", -1, False)
    End Sub

    Public Sub Connect(ByVal prv As String, ByVal dsn As String, ByVal dbn As String, ByVal uid As String, ByVal pas As String, ByVal cst As String)
        Connect(prv, dsn, dbn, uid, pas, cst, -1, False)
    End Sub

    ''' <summary>
    ''' When the connection is already open, only SetParams runs, so exc and the other settings take
    ''' effect only after a Disconnect. For example, a provider of Microsoft.Jet.OLEDB.4.0 and a
    ''' source of db1.mdb give "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=db1.mdb;Jet
    ''' OLEDB:Database Password=…".
    ''' </summary>
    Public Sub Connect(ByVal prv As String, ByVal dsn As String, ByVal dbn As String, ByVal uid As String, ByVal pas As String, ByVal cst As String, ByVal tot As Integer, ByVal exc As Boolean)
        Dim wkpr As String
        Try
            '接続情報設定
            SetParams(prv, dsn, dbn, uid, pas, cst, tot)

            'データベースと接続する
            If (_con.State = ConnectionState.Closed Or _con.State = ConnectionState.Broken) Then
                Dim strcon As String = ""
                ' Each entry is added only when its setting is non-empty, and a semicolon goes
                ' before every entry except the first.
                If _prv <> "" Then
                    If strcon <> "" Then strcon &= ";"
                    strcon &= "Provider=" & _prv
                End If
                If _dsn <> "" Then
                    If strcon <> "" Then strcon &= ";"
                    strcon &= "Data Source=" & _dsn
                End If
                If _dbn <> "" Then
                    If strcon <> "" Then strcon &= ";"
                    strcon &= "Database=" & _dbn
                End If
                If _uid <> "" Then
                    If strcon <> "" Then strcon &= ";"
                    strcon &= "User ID=" & _uid
                End If
                If _pas <> "" Then
                    If strcon <> "" Then strcon &= ";"
                    strcon &= "Password=" & _pas
                End If
                If _cst <> "" Then
                    If strcon <> "" Then strcon &= ";"
                    ' cst is appended verbatim, so it may carry several extra key=value pairs of
                    ' its own.
                    strcon &= _cst
                End If
                If _tot > -1 Then
                    If strcon <> "" Then strcon &= ";"
                    strcon &= "Connect Timeout=" & _tot.ToString
                End If

                ' A value starting with "***" has the prefix removed and the rest passed through
                ' clsCriptDes3.CryptDes3Strs, so "***abc" sends "abc". A value without the prefix
                ' is used as it stands.
                wkpr = clsEnv.Fields.p2
                If wkpr.IndexOf("***") = 0 And wkpr.Length >= 3 Then
                    wkpr = wkpr.Substring(3)
                    wkpr = clsCriptDes3.CryptDes3Strs(wkpr, False, "KEYPART1", "KEYPART2", "KEYPART3")
                End If
                If strcon <> "" Then strcon &= ";"
                ' The Jet database password entry is appended on every open, whatever the
                ' provider.
                strcon &= "Jet OLEDB:Database Password=" & wkpr

                If exc Then
                    If strcon <> "" Then strcon &= ";"
                    strcon &= "Mode=Share Exclusive"
                End If

                _con.ConnectionString = strcon
                _con.Open()

                ' Detection runs on the upper-cased connection string. The Access or Jet test
                ' comes first, so a string matching several providers is treated as Access.
                If (InStr(_con.ConnectionString.ToUpper, "ACCESS") > 0 Or InStr(_con.ConnectionString.ToUpper, "MICROSOFT.JET.OLEDB") > 0) Then
                    _dbTgt = DBTGT.ACC
                ElseIf (InStr(_con.ConnectionString.ToUpper, "SQLOLEDB") > 0) Then
                    _dbTgt = DBTGT.SQL
                ElseIf (InStr(_con.ConnectionString.ToUpper, "MSDAORA") > 0 Or InStr(_con.ConnectionString.ToUpper, "ORAOLEDB.ORACLE") > 0) Then
                    _dbTgt = DBTGT.ORA
                End If
            End If
        Catch ex As Exception
            WriteTraceLog("Connect Error:" & ex.Message, Nothing)
            Throw New Exception("ＤＢ接続エラー", ex)
        End Try
    End Sub

    Public Sub ChangeDbPasswd()
        Dim wkpr As String
        Dim strpr As String
        Try
            wkpr = clsEnv.Fields.p2
            ' Resolves the current password the same way Connect does before comparing it.
            If wkpr.IndexOf("***") = 0 And wkpr.Length >= 3 Then
                wkpr = wkpr.Substring(3)
                wkpr = clsCriptDes3.CryptDes3Strs(wkpr, False, "KEYPART1", "KEYPART2", "KEYPART3")
            End If
            If wkpr = PROGPASS1 & PROGPASS2 Then
                ' The last argument opens in Share Exclusive mode, which Jet requires before it
                ' will accept ALTER DATABASE PASSWORD. An open connection is closed first, or
                ' Connect would keep it as it is.
                Me.Disconnect()
                Me.Connect(_prv, _dsn, _dbn, _uid, _pas, _cst, _tot, True)
                Dim rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                Dim rndbuf(3) As Byte
                rng.GetBytes(rndbuf)
                ' The new password is fourteen timestamp digits followed by six digits. The random
                ' UInt32 modulo 899999 lies in 0 to 899998, and adding 100000 gives 100000 to
                ' 999998, so the suffix is always six digits. For example, 1000000 Mod 899999 =
                ' 100001, which gives 200001.
                strpr = Now.ToString("yyyyMMddHHmmss") & CStr(100000 + BitConverter.ToUInt32(rndbuf, 0) Mod 899999UI)
                rng.Dispose()
                ' Jet's syntax puts the new password first and the old one second, each in
                ' brackets.
                ExecuteSqlS("ALTER DATABASE PASSWORD [" & strpr & "] [" & wkpr & "]")

                ' Stored with the "***" prefix so that the next Connect takes the branch that
                ' strips it and passes the rest through CryptDes3Strs.
                clsEnv.Fields.p2 = "***" & clsCriptDes3.CryptDes3Strs(strpr, True, "KEYPART1", "KEYPART2", "KEYPART3")
                clsEnv.serialize()
                Me.Disconnect()
            End If
        Catch ex As Exception
            ' The message is written to the trace log, and the exception is rethrown wrapped with
            ' the original as its inner exception.
            WriteTraceLog("XXXxxxxx Error:" & ex.Message, Nothing)
            Throw New Exception("ＤＢ認識エラー", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Errors from Close or Dispose are swallowed, so callers may call this at any time, including
    ''' on an already closed connection.
    ''' </summary>
    Public Sub Disconnect()
        Try
            If Not (_con.State = ConnectionState.Closed) Then
                _con.Close()
                _con.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function IsConnect() As Boolean
        ' Any state other than Closed counts as connected, Broken included.
        IsConnect = Not (_con.State = ConnectionState.Closed)
    End Function

    ''' <summary>
    ''' The probe runs inside any open transaction. On failure the connection is closed and reopened
    ''' with the stored settings. An error from that second Connect reaches the caller as Connect's
    ''' exception.
    ''' </summary>
    Public Sub ConnectCheck()
        'データベースと接続する
        If (_con.State = ConnectionState.Closed Or _con.State = ConnectionState.Broken) Then
            Connect()
        End If
        Try
            'データベースにアクセスするための準備
            Dim strsql As String
            Dim dtable As DataTable
            Dim cmnd As OleDbCommand
            Dim dpter As OleDbDataAdapter
            dtable = New DataTable
            If _dbTgt = DBTGT.ORA Then
                ' Oracle cannot SELECT without a table, so its probe reads the current date-time
                ' FROM DUAL, while Access and SQL Server accept a bare SELECT.
                strsql = "SELECT " & Me.ToDbVal("", DBCTY.SYD) & " FROM DUAL"
            Else
                strsql = "SELECT " & Me.ToDbVal("", DBCTY.SYD)
            End If
            cmnd = New OleDbCommand(strsql, _con, _trn)
            dpter = New OleDbDataAdapter(cmnd)
            dpter.Fill(dtable)
            dpter.Dispose()
            cmnd.Dispose()
        Catch ex As Exception
            WriteTraceLog("ConnectCheck Error:" & ex.Message, Nothing)
            Disconnect()
            Connect()
        End Try
    End Sub

    Public Function ExecuteSqlS(ByVal sql As String) As DataTable
        Return ExecuteSqlS(sql, -1)
    End Function

    ''' <summary>
    ''' Every column of the result is typed String and every cell goes through FrDbVal. For example,
    ''' a DBNull cell becomes "" and a Double 2.0 becomes "2".
    ''' </summary>
    Public Function ExecuteSqlS(ByVal sql As String, ByVal tot As Integer) As DataTable
        Dim dtorg As DataTable = ExecuteSql(sql, tot)
        Dim dtn As New DataTable
        Dim dr As DataRow
        Dim i, j As Integer
        'テーブル作成
        For j = 0 To dtorg.Columns.Count - 1
            dtn.Columns.Add(dtorg.Columns(j).ColumnName, GetType(System.String))
        Next
        'レコード作成
        For i = 0 To dtorg.Rows.Count - 1
            dr = dtn.NewRow
            dtn.Rows.Add(dr)
            For j = 0 To dtorg.Columns.Count - 1
                dtn.Rows(i).Item(j) = FrDbVal(dtorg.Rows(i).ItemArray(j))
            Next
        Next
        Return dtn
    End Function

    Public Function ExecuteSql(ByVal sql As String) As DataTable
        Return ExecuteSql(sql, -1)
    End Function

    ''' <summary>
    ''' ConnectCheck sits outside the Try, so its failures reach the caller without the ＳＱＬ実行エラー
    ''' wrapper. A tot of -1 leaves the command's default timeout.
    ''' </summary>
    Public Function ExecuteSql(ByVal sql As String, ByVal tot As Integer) As DataTable
        'データベースにアクセスする
        ConnectCheck()
        Try
            Dim dtable As DataTable = New DataTable
            Dim cmnd As OleDbCommand = New OleDbCommand(sql, _con, _trn)
            If tot > -1 Then cmnd.CommandTimeout = tot
            'データを取得する
            Dim dpter As OleDbDataAdapter = New OleDbDataAdapter(cmnd)
            dpter.Fill(dtable)
            dpter.Dispose()
            cmnd.Dispose()
            Return dtable
        Catch ex As Exception
            WriteTraceLog("ExecuteSql Error:" & ex.Message, Nothing)
            Throw New Exception("ＳＱＬ実行エラー", ex)
        End Try
    End Function

    Public Sub BeginTransaction()
        ConnectCheck()
        Try
            ' Only one transaction is kept, so starting a new one silently rolls back any that is
            ' still open.
            If _trn IsNot Nothing Then RollbackTransaction()
            _trn = _con.BeginTransaction()
        Catch ex As Exception
            WriteTraceLog("BeginTransaction Error:" & ex.Message, Nothing)
            Throw New Exception("ＤＢトランザクション開始エラー", ex)
        End Try
    End Sub

    Public Sub CommitTransaction()
        Try
            If _trn IsNot Nothing Then _trn.Commit()
        Catch ex As Exception
            WriteTraceLog("BeginTransaction Error:" & ex.Message, Nothing)
            Throw New Exception("ＤＢコミットエラー", ex)
        Finally
            ' The transaction is cleared even when Commit throws, so later commands run outside
            ' any transaction.
            _trn = Nothing
        End Try
    End Sub

    Public Sub RollbackTransaction()
        Try
            If _trn IsNot Nothing Then _trn.Rollback()
        Catch ex As Exception
            WriteTraceLog("BeginTransaction Error:" & ex.Message, Nothing)
            Throw New Exception("ＤＢロールバックエラー", ex)
        Finally
            ' The transaction is cleared even when Rollback throws, as in CommitTransaction.
            _trn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tail of a WHERE comparison. Nothing or "" with c equal to "=" gives " IS NULL",
    ''' and with any other operator, such as "&lt;&gt;", gives " IS NOT NULL". Otherwise c is joined
    ''' to the literal, so ("ABC999", STR, "=") gives "='ABC999'".
    ''' </summary>
    Public Function ToDbValW(ByVal v As [Object], ByVal t As DBCTY, ByVal c As String) As String
        Try
            If (v Is Nothing) Or ("".Equals(v)) Then
                If ("=".Equals(c)) Then
                    Return " IS NULL"
                Else
                    Return " IS NOT NULL"
                End If
            End If
        Catch
        End Try
        Return c & ToDbVal(v, t)
    End Function

    Public Function ToDbVal(ByVal v As [Object], ByVal t As DBCTY) As String
        Try
            ' SYD is checked before the null test, so the value is ignored for it.
            If (t = DBCTY.SYD) Then
                If (_dbTgt = DBTGT.ACC) Then Return "NOW()"
                If (_dbTgt = DBTGT.ORA) Then Return "SYSDATE"
                Return "GETDATE()"
            End If

            If (v Is Nothing) Or ("".Equals(v)) Or (Convert.IsDBNull(v)) Then Return "NULL"

            ' Single quotes are doubled, so O'Neil becomes 'O''Neil'.
            If (t = DBCTY.STR) Then Return "'" + v.ToString.Replace("'", "''") + "'"
            ' The text is parsed in the current culture and written in the invariant culture. In a
            ' culture with a comma decimal, "1,5" becomes 1.5. NumberStyles.Float does not allow
            ' thousands separators, so "1,000" fails there and falls to the quoted-string return
            ' below.
            If (t = DBCTY.NUM) Then Return Decimal.Parse(v.ToString, NumberStyles.Float, CultureInfo.CurrentCulture).ToString(CultureInfo.InvariantCulture)
            If (t = DBCTY.DTE) Then
                If (_dbTgt = DBTGT.ACC) Then Return "#" & DateTime.Parse(v.ToString).ToString("yyyy-MM-dd") & "#"
                If (_dbTgt = DBTGT.ORA) Then Return "TO_DATE('" & DateTime.Parse(v.ToString).ToString("yyyy-MM-dd") & "','yyyy/mm/dd')"
                Return "'" + DateTime.Parse(v.ToString).ToString("yyyy-MM-dd") + "'"
            End If
            If (t = DBCTY.TIM) Then
                If (_dbTgt = DBTGT.ACC) Then Return "#" & DateTime.Parse(v.ToString).ToString("HH:mm:ss") & "#"
                If (_dbTgt = DBTGT.ORA) Then Return "TO_DATE('" & DateTime.Parse(v.ToString).ToString("HH:mm:ss") & "','hh24:mi:ss')"
                Return "'" + DateTime.Parse(v.ToString).ToString("HH:mm:ss") + "'"
            End If
            If (t = DBCTY.DTM) Then
                If (_dbTgt = DBTGT.ACC) Then Return "#" & DateTime.Parse(v.ToString).ToString("yyyy-MM-dd HH:mm:ss") & "#"
                If (_dbTgt = DBTGT.ORA) Then Return "TO_DATE('" & DateTime.Parse(v.ToString).ToString("yyyy-MM-dd HH:mm:ss") & "','yyyy/mm/dd hh24:mi:ss')"
                Return "'" + DateTime.Parse(v.ToString).ToString("yyyy-MM-dd HH:mm:ss") + "'"
            End If
            If (t = DBCTY.BOL) Then
                ' Only the text "true", in any letter case, gives 1. Every other value gives 0.
                If ("true".Equals(v.ToString.ToLower)) Then Return "1"
                Return "0"
            End If

        Catch
        End Try
        ' Reached by parse failures, caught exceptions and kinds not matched above. The value is
        ' then written as a quoted string with its quotes doubled.
        Return "'" + v.ToString.Replace("'", "''") + "'"
    End Function

    ''' <summary>
    ''' t is compared with the type-name text "System.String" or "System.DateTime", and anything
    ''' else gives NUM. DateTime.MinValue is exactly midnight, so it becomes DTE, because the
    ''' midnight test comes before the year-one test.
    ''' </summary>
    Public Function ToDbVal2(ByVal v As [Object], ByVal t As Object) As String
        Dim typ As DBCTY = DBCTY.NUM

        Try
            If GetType(String).ToString.Equals(t) Then
                typ = DBCTY.STR
            ElseIf GetType(DateTime).ToString.Equals(t) Then
                typ = DBCTY.DTM
                Try
                    ' A DateTime at exactly midnight is written as a date only, and one on the first
                    ' day of year one (a time alone) as a time only.
                    If "00:00:00".Equals(CType(v, DateTime).ToString("HH:mm:ss")) Then
                        typ = DBCTY.DTE
                    ElseIf "0001/01/01".Equals(CType(v, DateTime).ToString("yyyy/MM/dd")) Then
                        typ = DBCTY.TIM
                    End If
                Catch ex As Exception
                    ' When v cannot be converted to DateTime but can be converted to Double, it is
                    ' written as a number. Otherwise DTM stays and ToDbVal tries to parse v as
                    ' text.
                    Try
                        Dim dd As Double = CType(v, Double)
                        typ = DBCTY.NUM
                    Catch
                    End Try
                End Try
            End If
        Catch
        End Try

        Return ToDbVal(v, typ)
    End Function

    Public Function FrDbVal(ByVal v As [Object]) As String
        Try
            If (v Is Nothing) Then Return ""
            If (Convert.IsDBNull(v)) Then Return ""

            If TypeOf v Is DateTime Then
                ' In a custom format the "/" is the current culture's date separator, so the
                ' output separator depends on the culture.
                Return CType(v, DateTime).ToString("yyyy/MM/dd HH:mm:ss")
            ElseIf TypeOf v Is Long Then
                ' This pattern gives plain digits with no group separators, so 1234567 becomes
                ' "1234567" and 0 becomes "0".
                Return CType(v, Long).ToString("###################0")
            ElseIf TypeOf v Is Integer Then
                Return CType(v, Integer).ToString("###################0")
            ElseIf TypeOf v Is Short Then
                Return CType(v, Short).ToString("###################0")
            ElseIf TypeOf v Is Double Then
                ' Up to twenty decimals are kept and trailing zeros dropped, so 1.50 becomes "1.5"
                ' and 2.0 becomes "2".
                Return CType(v, Double).ToString("0.####################")
            ElseIf TypeOf v Is Single Then
                Return CType(v, Single).ToString("0.####################")
            End If

            ' Other types, such as Decimal or Boolean, use their own ToString in the current
            ' culture. Any exception gives "".
            Return v.ToString
        Catch
        End Try
        Return ""
    End Function

    Public Shared Sub Test()
        Dim dt As DataTable
        Dim cls As New clsOleDb
        Dim ap As String = System.AppDomain.CurrentDomain.BaseDirectory
        cls.SetParams("Microsoft.Jet.OLEDB.4.0", ap & "db1.mdb")
        ' SetParams alone is enough before this call, because the ConnectCheck in BeginTransaction
        ' opens the connection with the stored settings.
        cls.BeginTransaction()
        cls.ExecuteSqlS("DELETE FROM TTT WHERE AAA " & cls.ToDbValW("ABC999", DBCTY.STR, "="))
        cls.ExecuteSqlS("INSERT INTO TTT(AAA) VALUES( " & cls.ToDbVal("ABC999", DBCTY.STR) & ")")
        cls.ExecuteSqlS("UPDATE TTT SET BBB=" & cls.ToDbVal("1", DBCTY.NUM) & " WHERE AAA " & cls.ToDbValW("ABC999", DBCTY.STR, "="))
        cls.CommitTransaction()

        ' This read runs after the commit, so no transaction is passed to its command.
        dt = cls.ExecuteSqlS("SELECT * FROM TTT WHERE AAA " & cls.ToDbValW("ABC999", DBCTY.STR, "="))
        For i As Long = 0 To dt.Rows.Count - 1
        Next

        cls.BeginTransaction()
        cls.ExecuteSqlS("DELETE FROM TTT WHERE AAA " & cls.ToDbValW("ABC999", DBCTY.STR, "="))
        cls.CommitTransaction()

    End Sub

End Class
