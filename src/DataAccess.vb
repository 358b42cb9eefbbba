' Wraps one ADO.NET connection to SQL Server, built from a DBConfig connection string, and runs
' text queries and commands on it. For transactional work the order is OpenConection,
' BeginTransaction, any number of Execute or GetDataTable calls, CommitTransaction or
' RollbakTransaction, then CloseConection. Outside a transaction, GetDataTable and Execute open a
' closed connection themselves and close it again before returning. The connection, transaction
' and latest command are fields shared by every call.
Imports System.Data.Common

Public Class DataAccess

    Private myConnection As System.Data.Common.DbConnection
    Private myProvider As System.Data.Common.DbProviderFactory
    Private myTransaction As DbTransaction
    Private myCommand As System.Data.Common.DbCommand


    ''' <summary>
    ''' Measured in seconds and applied to every command, so a query may run for ten minutes before
    ''' timing out.
    ''' </summary>
    Private _timeout As Integer = 600

    Public Sub New(ByVal db As ValvoVex.Configuration.DBConfig)
        Try

            CreateConnection(db)

        Catch ex As Exception

            ' Any failure, such as an unavailable provider, is replaced by a generic exception
            ' that carries only this message.
            Throw New Exception("Ocurrio un error en el acceso a la base de datos.  Por favor, intente otra vez.")
        End Try
    End Sub

    Private Sub CreateConnection(ByVal db As ValvoVex.Configuration.DBConfig)
        myProvider = DbProviderFactories.GetFactory("System.Data.SqlClient")
        myConnection = myProvider.CreateConnection
        myConnection.ConnectionString = db.ConnectionString
    End Sub

    Public Sub OpenConection()
        myConnection.Open()
    End Sub
    Public Sub CloseConection()
        myConnection.Close()
        myConnection.Dispose()
        ' After this the instance can't be reused, because every other method dereferences
        ' myConnection.
        myConnection = Nothing
    End Sub


    Public Sub BeginTransaction()
        ' The connection must already be open. Because it stays open, later calls see it as open
        ' and leave closing to CloseConection.
        myTransaction = myConnection.BeginTransaction
    End Sub
    Public Sub CommitTransaction()
        myTransaction.Commit()
        myTransaction = Nothing
    End Sub
    Public Sub RollbakTransaction()
        myTransaction.Rollback()
        myTransaction = Nothing
    End Sub

    Public Function GetDataTable(ByVal query As String) As System.Data.DataTable
        Dim abiertaAqui As Boolean = False
        Try
            If myConnection.State <> ConnectionState.Open Then
                abiertaAqui = True
                myConnection.Open()

            End If
            Dim da As DbDataAdapter = myProvider.CreateDataAdapter
            myCommand = myProvider.CreateCommand
            myCommand.CommandTimeout = _timeout
            Dim dt As New System.Data.DataTable("Datos")


            myCommand.Connection = myConnection
            ' SqlClient requires each command on a connection with a pending transaction to be
            ' enlisted in it, so the transaction is attached here.
            If Not myTransaction Is Nothing Then
                myCommand.Transaction = myTransaction
            End If

            myCommand.CommandText = query

            da.SelectCommand = myCommand
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw ex
        Finally
            If abiertaAqui Then myConnection.Close()
        End Try
    End Function

    Public Sub Execute(ByVal sp As String)
        Dim abiertaAqui As Boolean = False
        Try
            If myConnection.State <> ConnectionState.Open Then
                abiertaAqui = True
                myConnection.Open()
            End If

            myCommand = myProvider.CreateCommand
            myCommand.CommandTimeout = _timeout

            myCommand.Connection = myConnection
            If Not myTransaction Is Nothing Then
                myCommand.Transaction = myTransaction
            End If
            myCommand.CommandType = CommandType.Text
            myCommand.CommandText = sp
            myCommand.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        Finally
            If abiertaAqui Then myConnection.Close()
        End Try
    End Sub

End Class
