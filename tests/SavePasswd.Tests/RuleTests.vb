Imports System.Globalization
Imports System.Threading
Imports SavePasswd
Imports SavePasswd.clsOleDb

''' <summary>
''' The rules that the jobs rest on: clsOleDb's value formatting, database password, transactions
''' and text results, and clsCriptDes3.
''' </summary>
Public Class RuleTests

    Private Shared Function Db() As clsOleDb
        ' The shipped files are copied again and the settings are reread, so every test begins
        ' with the factory password and an empty table. The clsOleDb comes back not yet connected.
        Ui.CopyShipped()
        clsEnv.initialize()
        Dim obj As New clsOleDb
        obj.SetParams("Microsoft.Jet.OLEDB.4.0", Path.Combine(Ui.Dir, "Dat", "SavePasswd.dat"))
        Return obj
    End Function

    Private Shared Sub InCulture(ByVal name As String, ByVal body As Action)
        Dim old As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The old culture is put back in Finally, so a failing assert cannot leave de-DE on the
        ' thread for later tests.
        Thread.CurrentThread.CurrentCulture = New CultureInfo(name)
        Try
            body()
        Finally
            Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    <Fact>
    Public Sub ToDbVal_FormatsEachTypeForAnOtherTargetAndForJet()
        InCulture("de-DE",
            Sub()
                Dim obj As clsOleDb = Db()
                Assert.Equal("'O''Neil'", obj.ToDbVal("O'Neil", DBCTY.STR))
                ' Under de-DE "1,5" is read as one and a half and written with a point, so the SQL
                ' does not depend on the culture.
                Assert.Equal("1.5", obj.ToDbVal("1,5", DBCTY.NUM))
                ' Text that is not a number is quoted like a string and not left bare.
                Assert.Equal("'abc'", obj.ToDbVal("abc", DBCTY.NUM))
                Assert.Equal("'2024-01-02'", obj.ToDbVal("2024-01-02 13:04:05", DBCTY.DTE))
                Assert.Equal("'13:04:05'", obj.ToDbVal("2024-01-02 13:04:05", DBCTY.TIM))
                Assert.Equal("'2024-01-02 13:04:05'", obj.ToDbVal("2024-01-02 13:04:05", DBCTY.DTM))
                ' Only "TRUE" gives 1; "yes" gives 0.
                Assert.Equal({"1", "0"}, {obj.ToDbVal("TRUE", DBCTY.BOL), obj.ToDbVal("yes", DBCTY.BOL)})
                Assert.Equal({"NULL", "NULL", "NULL"}, {obj.ToDbVal(Nothing, DBCTY.NUM), obj.ToDbVal("", DBCTY.STR), obj.ToDbVal(DBNull.Value, DBCTY.DTE)})
                ' Before Connect the formats are those of a non-Jet target: quoted dates and
                ' GETDATE().
                Assert.Equal("GETDATE()", obj.ToDbVal("", DBCTY.SYD))

                ' Once connected to the Jet provider, dates are wrapped in # and the system date
                ' becomes NOW(), which the SQLite layer provides through its registered NOW
                ' function.
                obj.Connect()
                Assert.Equal("#2024-01-02#", obj.ToDbVal("2024-01-02 13:04:05", DBCTY.DTE))
                Assert.Equal("#13:04:05#", obj.ToDbVal("2024-01-02 13:04:05", DBCTY.TIM))
                Assert.Equal("#2024-01-02 13:04:05#", obj.ToDbVal("2024-01-02 13:04:05", DBCTY.DTM))
                Assert.Equal("NOW()", obj.ToDbVal("", DBCTY.SYD))
                obj.Disconnect()
            End Sub)
    End Sub

    <Fact>
    Public Sub ToDbValW_GivesIsNullOrIsNotNullForNoValue()
        Dim obj As New clsOleDb
        Assert.Equal(" IS NULL", obj.ToDbValW(Nothing, DBCTY.STR, "="))
        ' A missing or empty value turns the operator into IS NULL for "=" and IS NOT NULL for
        ' "<>".
        Assert.Equal(" IS NOT NULL", obj.ToDbValW("", DBCTY.STR, "<>"))
        Assert.Equal("<>'ABC'", obj.ToDbValW("ABC", DBCTY.STR, "<>"))
    End Sub

    <Fact>
    Public Sub ToDbVal2_ChoosesTheTypeFromTheTypeName()
        Dim obj As New clsOleDb
        Assert.Equal("'5'", obj.ToDbVal2("5", "System.String"))
        ' For System.DateTime the time is left out when it is midnight: 2024-01-02 00:00 gives a
        ' date only.
        Assert.Equal("'2024-01-02'", obj.ToDbVal2(New DateTime(2024, 1, 2), "System.DateTime"))
        Assert.Equal("'2024-01-02 13:04:05'", obj.ToDbVal2(New DateTime(2024, 1, 2, 13, 4, 5), "System.DateTime"))
        Assert.Equal("5", obj.ToDbVal2("5", "System.Int32"))
    End Sub

    <Fact>
    Public Sub FrDbVal_WritesNumbersAndDatesAsText()
        ' "" is the invariant culture, so "2.5" and the yyyy/MM/dd date form do not follow the
        ' machine's settings.
        InCulture("",
            Sub()
                Dim obj As New clsOleDb
                Assert.Equal("12345678901", obj.FrDbVal(12345678901L))
                Assert.Equal("7", obj.FrDbVal(CShort(7)))
                Assert.Equal("2.5", obj.FrDbVal(2.5R))
                ' A whole-valued Single is written with no decimals: 3.0F gives "3".
                Assert.Equal("3", obj.FrDbVal(3.0F))
                Assert.Equal("2024/01/02 13:04:05", obj.FrDbVal(New DateTime(2024, 1, 2, 13, 4, 5)))
                Assert.Equal({"", ""}, {obj.FrDbVal(Nothing), obj.FrDbVal(DBNull.Value)})
            End Sub)
    End Sub

    <Fact>
    Public Sub ChangeDbPasswd_ReplacesOnlyTheFactoryPasswordWhichConnectThenRefuses()
        Dim obj As clsOleDb = Db()
        Dim factory As String = clsEnv.Fields.p2
        obj.Connect()
        obj.ChangeDbPasswd()
        Dim changed As String = clsEnv.Fields.p2
        Assert.StartsWith("***", changed)
        ' A second call must leave the already-changed password alone. Rereading Env.xml proves
        ' that the first change was written to disk.
        obj.ChangeDbPasswd()
        clsEnv.initialize()
        Assert.Equal(changed, clsEnv.Fields.p2)
        obj.Connect()
        obj.Disconnect()

        ' Putting the factory password back makes Connect fail with ＤＢ接続エラー, because the file now
        ' keeps the new password.
        clsEnv.Fields.p2 = factory
        Assert.Equal("ＤＢ接続エラー", Assert.Throws(Of Exception)(Sub() obj.Connect()).Message)
    End Sub

    <Fact>
    Public Sub Transactions_RollbackUndoesCommitKeepsAndBeginRollsBackAnOpenOne()
        Dim obj As clsOleDb = Db()
        Dim titles As Func(Of String()) = Function() obj.ExecuteSqlS("SELECT clmTitle FROM TBL_SeePasswd").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
        obj.BeginTransaction()
        obj.ExecuteSqlS("INSERT INTO TBL_SeePasswd(clmTitle) VALUES('a')")
        obj.RollbackTransaction()
        Assert.Empty(titles())
        obj.BeginTransaction()
        obj.ExecuteSqlS("INSERT INTO TBL_SeePasswd(clmTitle) VALUES('b')")
        ' Beginning again while a transaction is open rolls back the open one, so "b" is lost and
        ' only "c" is committed.
        obj.BeginTransaction()
        obj.ExecuteSqlS("INSERT INTO TBL_SeePasswd(clmTitle) VALUES('c')")
        obj.CommitTransaction()
        Assert.Equal({"c"}, titles())
        obj.Disconnect()
    End Sub

    <Fact>
    Public Sub ExecuteSqlS_TurnsEveryColumnIntoText()
        Dim obj As clsOleDb = Db()
        obj.ExecuteSqlS("INSERT INTO TBL_SeePasswd(clmTitle) VALUES('a')")
        Dim dt As DataTable = obj.ExecuteSqlS("SELECT clmKey, clmTitle, clmEtc FROM TBL_SeePasswd")
        obj.Disconnect()
        Assert.All(dt.Columns.Cast(Of DataColumn), Sub(c) Assert.Equal(GetType(String), c.DataType))
        ' The first stored row gets key "1", and a NULL clmEtc comes back as an empty string.
        Assert.Equal({"1", "a", ""}, dt.Rows(0).ItemArray.Cast(Of String))
    End Sub

    <Fact>
    Public Sub CryptDes3Strs_GivesBackWhatItEncrypted()
        ' The "@@@" mark, the single quote and the Japanese text together check a value shaped
        ' like the ones the program stores.
        Dim plain As String = "@@@パス'word"
        Dim encrypted As String = clsCriptDes3.CryptDes3Strs(plain, True, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3")
        Assert.DoesNotContain("word", encrypted)
        Assert.Equal(plain, clsCriptDes3.CryptDes3Strs(encrypted, False, "KEY_PLACEHOLDER_1", "KEY_PLACEHOLDER_2", "KEY_PLACEHOLDER_3"))
    End Sub

End Class
