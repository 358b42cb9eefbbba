''' <summary>
''' Runs on the SQL Server stand-in (stubs/start-postgres.sh), through the shipped DBConfig.xml.
''' </summary>
Public Class DataAccessTests
    Private ReadOnly _db As DBConfig

    Public Sub New()
        ' Registers Npgsql under the SqlClient invariant name, as Program does, before any
        ' DataAccess is built. Each test gets its own instance, so the table is dropped and
        ' recreated empty before every test and counts start at zero.
        DbProviderFactories.RegisterFactory("System.Data.SqlClient", Npgsql.NpgsqlFactory.Instance)
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        _db = New DBConfig
        Call New DataAccess(_db).Execute("DROP TABLE IF EXISTS prueba_valvovex; CREATE TABLE prueba_valvovex (n integer)")
    End Sub

    Private Function Cuenta() As Long
        ' PostgreSQL returns count(*) as bigint, so the cell holds a Long.
        Return New DataAccess(_db).GetDataTable("SELECT count(*) FROM prueba_valvovex").Rows(0)(0)
    End Function

    <Fact>
    Public Sub GetDataTableDevuelveLasFilasEnDatos()
        Dim tabla = New DataAccess(_db).GetDataTable("SELECT 1 AS n UNION ALL SELECT 2")
        Assert.Equal("Datos", tabla.TableName)
        Assert.Equal({1, 2}, tabla.Rows.Cast(Of Data.DataRow).Select(Function(r) CInt(r("n"))))
    End Sub

    <Fact>
    Public Sub ExecuteCambiaLosDatos()
        Call New DataAccess(_db).Execute("INSERT INTO prueba_valvovex VALUES (1)")
        Assert.Equal(1, Cuenta())
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub UnaTransaccionConservaTodoONada(ByVal confirmar As Boolean)
        ' Inside the transaction the same DataAccess sees its own two inserts. After commit both
        ' rows stay, and after rollback none remain. Cuenta then checks through a separate
        ' DataAccess once the connection is closed.
        Dim da As New DataAccess(_db)
        da.OpenConection()
        da.BeginTransaction()
        da.Execute("INSERT INTO prueba_valvovex VALUES (1)")
        da.Execute("INSERT INTO prueba_valvovex VALUES (2)")
        Assert.Equal(2L, da.GetDataTable("SELECT count(*) FROM prueba_valvovex").Rows(0)(0))
        If confirmar Then da.CommitTransaction() Else da.RollbakTransaction()
        Assert.Equal(If(confirmar, 2L, 0L), da.GetDataTable("SELECT count(*) FROM prueba_valvovex").Rows(0)(0))
        da.CloseConection()
        Assert.Equal(If(confirmar, 2, 0), Cuenta())
    End Sub

    <Fact>
    Public Sub UnFalloAlPrepararseDaElMensajeGenerico()
        ' Changes the shared DBConfig to a connection string with an unknown key, so building the
        ' DataAccess fails. Assert.Throws matches the exact type, so the test expects a plain
        ' Exception carrying the generic message.
        _db.ConnectionString = "Clave Desconocida=1"
        Dim ex = Assert.Throws(Of Exception)(Function() New DataAccess(_db))
        Assert.Equal("Ocurrio un error en el acceso a la base de datos.  Por favor, intente otra vez.", ex.Message)
    End Sub
End Class
