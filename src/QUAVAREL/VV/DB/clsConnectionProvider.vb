Imports System.Data.SqlClient

Namespace QUAVAREL.VV.DB
    ''' <summary>
    ''' Holds the one SqlConnection that the data classes share through Globals.conn.
    ''' </summary>
    Public Class clsConnectionProvider

        Private m_sConnectionString As String
        Private m_scoDBConnection As New SqlConnection

        ''' <summary>
        ''' Also becomes the connection's ConnectionString; an open connection takes it when it is
        ''' opened next.
        ''' </summary>
        Public Property sConnectionString() As String
            Get
                Return m_sConnectionString
            End Get
            Set(ByVal Value As String)
                m_sConnectionString = Value
                If m_scoDBConnection.State = ConnectionState.Closed Then
                    m_scoDBConnection.ConnectionString = Value
                End If
            End Set
        End Property

        Public ReadOnly Property scoDBConnection() As SqlConnection
            Get
                Return m_scoDBConnection
            End Get
        End Property

        ''' <summary>
        ''' Opens the connection unless it is open already.
        ''' </summary>
        Public Function OpenConnection() As Boolean
            If m_scoDBConnection.State <> ConnectionState.Open Then
                m_scoDBConnection.ConnectionString = m_sConnectionString
                m_scoDBConnection.Open()
            End If
            Return True
        End Function

        ''' <summary>
        ''' Closes the connection. No transaction is ever begun, so there is nothing to commit.
        ''' </summary>
        Public Function CloseConnection(ByVal bCommitPendingTransactions As Boolean) As Boolean
            m_scoDBConnection.Close()
            Return True
        End Function

    End Class
End Namespace
