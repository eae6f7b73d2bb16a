Imports System.Data.SqlClient
Imports NUnit.Framework

' Through Mono's SqlClient, as the programs reach the SQL Server stand-in of stubs/setup.sh.
<TestFixture>
Public Class SqlServerStandInTests

    Private Shared Function Exec2(cn As SqlConnection, sql As String) As Integer
        Using cmd As New SqlCommand(sql, cn)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    <OneTimeSetUp>
    Public Sub Tables()
        Using cn As SqlConnection = Cnn()
            Exec2(cn, "CREATE TABLE T_PESSOA (ID int NOT NULL, NOME nvarchar(50), SALDO money, NASC datetime, ACTIVO bit, PESO float, FOTO varbinary(max))")
            Exec2(cn, "CREATE TABLE T_CONTA (ID int NOT NULL, ID_PESSOA int, DES nvarchar(100))")
        End Using
    End Sub

    <Test>
    Public Sub InsertThenSelect_WithTopNolockBracketsAndJoin()
        Using cn As SqlConnection = Cnn()
            Assert.AreEqual(3, Exec2(cn, "INSERT INTO T_PESSOA (ID, NOME) VALUES (1, N'Ana'); INSERT INTO [T_PESSOA] (ID, NOME) VALUES (2, 'Rui'); INSERT T_CONTA VALUES (10, 2, 'Conta ' + 'Rui')"))
            Using cmd As New SqlCommand("SELECT TOP 1 P.NOME, C.DES FROM [T_PESSOA] P WITH (NOLOCK) INNER JOIN dbo.T_CONTA C ON C.ID_PESSOA = P.ID WHERE P.NOME = 'rui' ORDER BY P.ID DESC", cn)
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Assert.IsTrue(r.Read())
                    Assert.AreEqual("Rui", r("NOME"))
                    Assert.AreEqual("Conta Rui", r("DES"))
                    Assert.IsFalse(r.Read())
                End Using
            End Using
            Using cmd As New SqlCommand("SELECT TOP 1 ID FROM T_PESSOA ORDER BY ID; SELECT COUNT(*) FROM T_PESSOA WHERE ID < 3", cn)
                Using r As SqlDataReader = cmd.ExecuteReader()
                    r.Read() : Assert.AreEqual(1, r(0))
                    Assert.IsTrue(r.NextResult())
                    r.Read() : Assert.AreEqual(2, r(0))
                End Using
            End Using
        End Using
    End Sub

    <Test>
    Public Sub ParameterizedInsertAndSelect_KeepTypedValues()
        Using cn As SqlConnection = Cnn()
            Dim nasc As New Date(1980, 5, 17, 10, 30, 0)
            Using cmd As New SqlCommand("INSERT INTO T_PESSOA (ID, NOME, SALDO, NASC, ACTIVO, PESO, FOTO) VALUES (@ID, @Nome, @Saldo, @Nasc, @Activo, @Peso, @Foto)", cn)
                cmd.Parameters.AddWithValue("@ID", 30)
                cmd.Parameters.AddWithValue("@Nome", "João Ção")
                cmd.Parameters.AddWithValue("@Saldo", 1234.56D)
                cmd.Parameters.AddWithValue("@Nasc", nasc)
                cmd.Parameters.AddWithValue("@Activo", True)
                cmd.Parameters.AddWithValue("@Peso", 72.5)
                cmd.Parameters.AddWithValue("@Foto", New Byte() {1, 2, 3})
                Assert.AreEqual(1, cmd.ExecuteNonQuery())
            End Using
            Using cmd As New SqlCommand("SELECT * FROM T_PESSOA WHERE ID = @id", cn)
                cmd.Parameters.AddWithValue("@id", 30)
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Assert.IsTrue(r.Read())
                    Assert.AreEqual("João Ção", r("NOME"))
                    Assert.AreEqual(1234.56D, r("SALDO"))
                    Assert.AreEqual(nasc, r("NASC"))
                    Assert.AreEqual(True, r("ACTIVO"))
                    Assert.AreEqual(72.5, r("PESO"))
                    Assert.AreEqual(New Byte() {1, 2, 3}, r("FOTO"))
                End Using
            End Using
        End Using
    End Sub

    <Test>
    Public Sub RolledBackTransaction_LeavesNothing()
        Using cn As SqlConnection = Cnn()
            Dim tr As SqlTransaction = cn.BeginTransaction()
            Using cmd As New SqlCommand("INSERT INTO T_CONTA (ID, DES) VALUES (99, 'x')", cn, tr)
                cmd.ExecuteNonQuery()
            End Using
            tr.Rollback()
            Using cmd As New SqlCommand("SELECT COUNT(*) FROM T_CONTA WHERE ID = 99", cn)
                Assert.AreEqual(0, cmd.ExecuteScalar())
            End Using
        End Using
    End Sub

    <Test>
    Public Sub BadSql_RaisesSqlException()
        Using cn As SqlConnection = Cnn()
            Dim ex = Assert.Throws(Of SqlException)(Sub() Exec2(cn, "SELECT NADA FROM TABELA_QUE_NAO_EXISTE"))
            Assert.AreEqual(208, ex.Number)
            StringAssert.Contains("TABELA_QUE_NAO_EXISTE", ex.Message)
        End Using
    End Sub

    <Test>
    Public Sub DataAdapterFill_GivesColumnTypes()
        Using cn As SqlConnection = Cnn()
            Exec2(cn, "INSERT INTO T_PESSOA (ID, NOME, SALDO, NASC, ACTIVO, PESO) VALUES (40, 'Eva', 10, '2020-01-02', 0, 1.5)")
            Dim dt As New DataTable
            Using da As New SqlDataAdapter("SELECT ID, NOME, SALDO, NASC, ACTIVO, PESO, COUNT(*) OVER () AS N FROM T_PESSOA WHERE ID = 40", cn)
                da.Fill(dt)
            End Using
            Assert.AreEqual(1, dt.Rows.Count)
            Assert.AreEqual({GetType(Integer), GetType(String), GetType(Decimal), GetType(Date), GetType(Boolean), GetType(Double), GetType(Integer)},
                            dt.Columns.Cast(Of DataColumn).Select(Function(c) c.DataType).ToArray())
            Assert.AreEqual(New Date(2020, 1, 2), dt.Rows(0)("NASC"))
        End Using
    End Sub

    <Test>
    Public Sub WrongPassword_IsRefused()
        Using cn As New SqlConnection(ConnectionString().Replace("Password=milevex", "Password=errada"))
            Dim ex = Assert.Throws(Of SqlException)(Sub() cn.Open())
            Assert.AreEqual(18456, ex.Number)
        End Using
    End Sub

End Class
