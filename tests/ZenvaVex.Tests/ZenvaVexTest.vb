'   ログオン画面・SQL 画面・設定値の保存先を確かめる（Xvfb の画面、テスト用の HOME のレジストリ）
Public Class ZenvaVexTest

    Private m_objReg As New edtRegistryD

    Public Sub New()
        ' Each test starts from an empty Software\putO2E key and a cleared re-logon flag; False
        ' keeps the delete quiet when the key does not exist yet.
        Registry.CurrentUser.DeleteSubKeyTree("Software\putO2E", False)
        g_blnReLogon = False
    End Sub

    '   ログオン画面を開く。テストホストのコマンドラインも接続文字列として試されるので、
    '   パスワード未入力のメッセージが出ないよう、開く間だけパスワードを入れておく
    Private Function mfnc_frmShowLogon() As frmLogon
        Dim frm As New frmLogon
        frm.txtPWD.Text = "-"
        frm.Show()
        frm.txtPWD.Text = ""
        Return frm
    End Function

    <Fact>
    Public Sub Logon_OpensSqlWindowAndStoresDatabaseAndUser()
        Using frm As frmLogon = mfnc_frmShowLogon()
            ' A wrong password must leave the logon form open and write no user name to the
            ' registry.
            frm.txtUID.Text = "scott/wrong@orcl"
            frm.cmdLogon.PerformClick()
            Assert.True(frm.Visible)
            Assert.Equal("", m_objReg.gfnc_strRegistry("putO2E", "strUID", False))

            ' With the right password the logon form is disposed and frmSql takes its place,
            ' titled and stored in upper case from the lower-case input.
            frm.txtUID.Text = "scott/tiger@orcl"
            frm.cmdLogon.PerformClick()
            Assert.True(frm.IsDisposed)
        End Using
        Using frm As Form = Application.OpenForms("frmSql")
            Assert.Equal("SCOTT@ORCL", frm.Text)
        End Using
        Assert.Equal("ORCL", m_objReg.gfnc_strRegistry("putO2E", "strDBN", False))
        Assert.Equal("SCOTT", m_objReg.gfnc_strRegistry("putO2E", "strUID", False))
    End Sub

    <Fact>
    Public Sub LogonLoad_StoredSettingsOrDefaults()
        mfnc_frmShowLogon().Close()
        ' Because New empties the key, the logon form falls back to 65535 rows, font size 9, scope
        ' 0 and views hidden.
        Assert.Equal({65535, 9, 0}, {g_intRowMax, g_intFontSize, g_intScope})
        Assert.False(g_blnShowView)

        m_objReg.gfnc_blnSetRegistry("putO2E", "intRowMax", "100", False)
        m_objReg.gfnc_blnSetRegistry("putO2E", "intFontSize", "12", False)
        m_objReg.gfnc_blnSetRegistry("putO2E", "intScope", "1", False)
        ' blnShowView is stored as the text "YES" and must come back as True when the form loads.
        m_objReg.gfnc_blnSetRegistry("putO2E", "blnShowView", "YES", False)
        m_objReg.gfnc_blnSetRegistry("putO2E", "strUID", "SCOTT", False)
        ' Reopening the form must pick up all five stored values, including the user name in
        ' txtUID.
        Using frm As frmLogon = mfnc_frmShowLogon()
            Assert.Equal("SCOTT", frm.txtUID.Text)
        End Using
        Assert.Equal({100, 12, 1}, {g_intRowMax, g_intFontSize, g_intScope})
        Assert.True(g_blnShowView)
    End Sub

    <Fact>
    Public Sub Registry_ReadsBackWrittenValuesAndEmptyWhenAbsent()
        Assert.True(m_objReg.gfnc_blnSetRegistry("putO2E", "intRowMax", "100", False))
        Assert.Equal("100", m_objReg.gfnc_strRegistry("putO2E", "intRowMax", False))
        Assert.Equal(100, m_objReg.gfnc_intRegistry("putO2E", "intRowMax", False))
        ' intFontSize is never written in this test, so these two lines check the "" and 0 results
        ' for a missing value.
        Assert.Equal("", m_objReg.gfnc_strRegistry("putO2E", "intFontSize", False))
        Assert.Equal(0, m_objReg.gfnc_intRegistry("putO2E", "intFontSize", False))
    End Sub

    <Fact>
    Public Sub Sql_GridCutAtRowMaxAndTableFields()
        g_strDBN = "ORCL" : g_strUID = "SCOTT" : g_strPWD = "TIGER"
        ' The globals are set by hand so frmSql opens without the logon form; g_intRowMax 3 makes
        ' the row cut visible.
        g_intScope = 0 : g_blnShowView = False : g_intFontSize = 9 : g_intRowMax = 3
        Using frm As New frmSql
            frm.Show()
            Assert.Equal({"SCOTT.EMP"}, frm.lstTable.Items.Cast(Of String)())

            frm.txtSQL.Text = "SELECT * FROM EMP"
            frm.cmdExecute.PerformClick()
            ' EMP holds four rows, per conOracleTest, so a count of 3 shows the cut to
            ' g_intRowMax.
            Assert.Equal(3, CType(frm.dgvResult.DataSource, DataTable).Rows.Count)
            frm.txtSQL.Text = "SELECT * FROM EMP WHERE 1 = 0"
            frm.cmdExecute.PerformClick()
            Assert.Null(frm.dgvResult.DataSource)

            frm.lstTable.SelectedIndex = 0
            Assert.Equal({"EMPNO", "ENAME", "JOB", "SAL", "DEPTNO"}, frm.lstField.Items.Cast(Of String)())
        End Using
    End Sub

End Class
