'   conOracle の各処理を Oracle のスタンドイン（PostgreSQL の ORCL / SCOTT）に対して確かめる
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class conOracleTest

    Private m_conOracle As New conOracle("ORCL", "SCOTT", "TIGER")

    '   作業用テーブルの件数
    Private Function mfnc_intWorkRows() As Integer
        Dim objTbl As DataTable = m_conOracle.gfnc_getDataTable("SELECT COUNT(*) FROM ZV_WORK")
        Return CInt(objTbl.Rows(0).Item(0))
    End Function

    '   作業用テーブルを作り、処理の後で消す
    Private Sub msub_WithWorkTable(ByVal subTest As Action)
        ' The drop and the create run in one gfnc_blnTransaction call, so each test gets a fresh
        ' ZV_WORK even if one was left behind.
        Assert.True(m_conOracle.gfnc_blnTransaction("DROP TABLE IF EXISTS ZV_WORK; CREATE TABLE ZV_WORK (N INTEGER PRIMARY KEY)"))
        Try
            subTest()
        Finally
            ' This runs in Finally, so a failed assertion still drops the table; its result is not
            ' checked.
            m_conOracle.gfnc_blnTransaction("DROP TABLE ZV_WORK")
        End Try
    End Sub

    <Fact>
    Public Sub Connect_TrueOnlyWithTheRightPassword()
        Assert.True(m_conOracle.gfnc_blnConnect())
        ' This covers both constructor forms, separate values and one user/password@database
        ' string; a wrong password must give False rather than an exception.
        Assert.True(New conOracle("SCOTT/TIGER@ORCL").gfnc_blnConnect())
        Assert.False(New conOracle("ORCL", "SCOTT", "WRONG").gfnc_blnConnect())
    End Sub

    <Fact>
    Public Sub GetDataTable_RowsOrNothing()
        Dim objTbl As DataTable = m_conOracle.gfnc_getDataTable("SELECT ENAME FROM EMP ORDER BY EMPNO")
        Assert.Equal("SMITH", objTbl.Rows(0).Item(0))
        Assert.Equal(4, objTbl.Rows.Count)
        ' A query with no rows gives Nothing, not an empty table, and frmSql relies on that to
        ' clear its grid.
        Assert.Null(m_conOracle.gfnc_getDataTable("SELECT ENAME FROM EMP WHERE 1 = 0"))
    End Sub

    <Fact>
    Public Sub Transaction_CommitsOrLeavesNothing()
        msub_WithWorkTable(Sub()
                               Assert.True(m_conOracle.gfnc_blnTransaction("INSERT INTO ZV_WORK VALUES (1)"))
                               ' This statement inserts 2 and then repeats key 1, so the whole
                               ' call must fail and keep only the earlier row, for a count of 1.
                               Assert.False(m_conOracle.gfnc_blnTransaction("INSERT INTO ZV_WORK VALUES (2), (1)"))
                               Assert.Equal(1, mfnc_intWorkRows())
                           End Sub)
    End Sub

    <Fact>
    Public Sub BeginExecuteEnd_CommitsOnTrueRollsBackOnFalse()
        msub_WithWorkTable(Sub()
                               Assert.True(m_conOracle.gfnc_blnBeginTransaction())
                               Assert.True(m_conOracle.gfnc_blnExecute("INSERT INTO ZV_WORK VALUES (1)"))
                               Assert.True(m_conOracle.gfnc_blnExecute("INSERT INTO ZV_WORK VALUES (2)"))
                               ' True commits rows 1 and 2; after the second begin, False rolls
                               ' back row 3 and the call returns False, leaving 2 rows.
                               Assert.True(m_conOracle.gfnc_blnEndTransaction(True))
                               Assert.True(m_conOracle.gfnc_blnBeginTransaction())
                               Assert.True(m_conOracle.gfnc_blnExecute("INSERT INTO ZV_WORK VALUES (3)"))
                               Assert.False(m_conOracle.gfnc_blnEndTransaction(False))
                               Assert.Equal(2, mfnc_intWorkRows())
                           End Sub)
    End Sub

    <Fact>
    Public Sub GetTables_ByScopeWildcardAndView()
        ' Names come back as OWNER.NAME; True adds the view EMP_V, "V" keeps only EMP_V, and "EMP"
        ' under ALL without the view flag gives only SCOTT.EMP.
        Assert.Equal({"SCOTT.EMP"}, m_conOracle.gfnc_strGetTables(conOracle.g_enmScope.USER))
        Assert.Equal({"SCOTT.EMP", "SCOTT.EMP_V"}, m_conOracle.gfnc_strGetTables(conOracle.g_enmScope.USER, True))
        Assert.Equal({"SCOTT.EMP_V"}, m_conOracle.gfnc_strGetTables(conOracle.g_enmScope.USER, "V", True))
        Assert.Equal({"SCOTT.EMP"}, m_conOracle.gfnc_strGetTables(conOracle.g_enmScope.ALL, "EMP"))
    End Sub

    <Fact>
    Public Sub GetFields_InColumnOrder()
        Dim strFields() As String = {"EMPNO", "ENAME", "JOB", "SAL", "DEPTNO"}
        ' Fields keep column order, whether the owner is given inside the table name or as a
        ' separate argument.
        Assert.Equal(strFields, m_conOracle.gfnc_strGetFields(conOracle.g_enmScope.USER, "SCOTT.EMP"))
        Assert.Equal(strFields, m_conOracle.gfnc_strGetFields(conOracle.g_enmScope.ALL, "SCOTT", "EMP"))
    End Sub

End Class
