'   Oracle のスタンドイン（本物の Oracle ではない）
'   conOracle が呼ぶ System.Data.OracleClient の部分だけを、Npgsql 経由で PostgreSQL に渡す

'   コネクション
Public Class OracleConnection
    Friend m_objCon As NpgsqlConnection

    '   Oracle の接続文字列を PostgreSQL 用に読み替える（名前は小文字、サーバーはこのマシン）
    Public Sub New(ByVal strConnectString As String)
        Dim objOra As New Common.DbConnectionStringBuilder()
        objOra.ConnectionString = strConnectString
        Dim objPg As New NpgsqlConnectionStringBuilder()
        ' The server here is always this machine, on the port from PGPORT or else 5432, and Data
        ' Source names a lower-cased database; the real OracleConnection takes Data Source as the
        ' Oracle server name.
        objPg.Host = "localhost"
        objPg.Port = CInt(If(Environment.GetEnvironmentVariable("PGPORT"), "5432"))
        Dim objDBN As Object = ""
        objOra.TryGetValue("Data Source", objDBN)     '   空の値は項目ごと落ちる
        If objDBN = "" Then objDBN = Environment.GetEnvironmentVariable("ORACLE_SID") & ""
        objPg.Database = CStr(objDBN).ToLower
        objPg.Username = CStr(objOra("User ID")).ToLower
        objPg.Password = CStr(objOra("Password"))
        objPg.Pooling = CBool(objOra("Pooling"))
        m_objCon = New NpgsqlConnection(objPg.ConnectionString)
    End Sub

    Public Sub Open()
        m_objCon.Open()
    End Sub

    Public Sub Close()
        m_objCon.Close()
    End Sub

    Public Function BeginTransaction() As OracleTransaction
        Return New OracleTransaction(m_objCon.BeginTransaction())
    End Function
End Class

'   トランザクション
Public Class OracleTransaction
    Friend m_objTra As NpgsqlTransaction

    Friend Sub New(ByVal objTra As NpgsqlTransaction)
        m_objTra = objTra
    End Sub

    Public Sub Commit()
        m_objTra.Commit()
    End Sub

    Public Sub Rollback()
        m_objTra.Rollback()
    End Sub
End Class

'   コマンド
Public Class OracleCommand
    Friend m_objCmd As NpgsqlCommand
    Private m_objCon As OracleConnection

    Public Sub New(ByVal strSQL As String, ByVal objCon As OracleConnection)
        m_objCmd = New NpgsqlCommand(strSQL, objCon.m_objCon)
        m_objCon = objCon
    End Sub

    ''' <summary>
    ''' Write-only here; the real CommandText can also be read.
    ''' </summary>
    Public WriteOnly Property CommandText() As String
        Set(ByVal value As String)
            m_objCmd.CommandText = value
        End Set
    End Property

    Public ReadOnly Property Connection() As OracleConnection
        Get
            Return m_objCon
        End Get
    End Property

    Public WriteOnly Property Transaction() As OracleTransaction
        Set(ByVal value As OracleTransaction)
            m_objCmd.Transaction = value.m_objTra
        End Set
    End Property

    Public Function ExecuteNonQuery() As Integer
        Return m_objCmd.ExecuteNonQuery()
    End Function
End Class

'   データアダプター
Public Class OracleDataAdapter
    Private m_objCmd As OracleCommand

    Public Sub New(ByVal objCmd As OracleCommand)
        m_objCmd = objCmd
    End Sub

    Public Function Fill(ByVal objDst As DataSet) As Integer
        Return New NpgsqlDataAdapter(m_objCmd.m_objCmd).Fill(objDst)
    End Function
End Class
