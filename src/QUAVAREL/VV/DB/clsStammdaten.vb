' Reads lookup tables through stored procedures. Each call builds its own SqlConnection from
' sConnectionString, fills a DataSet and returns its first table. Parameters are added and then
' set by index, so their order must match. Get_Stammdaten returns Nothing when any exception is
' raised, while Get_Gremium passes errors on to the caller.
Imports System.Data
Imports System.Data.SqlClient

Namespace QUAVAREL.VV.DB
    Public Class clsStammdaten

        ''' <summary>
        ''' Runs sp_lc_get_stammdaten with the current Mitarbeiternr, the table name and the sort
        ''' column; clsDok, for example, passes "lc_Dokumenttyp" and "Bezeichnung".
        ''' </summary>
        Public Function Get_Stammdaten(Tabelle As String, orderby As String) As DataTable
            Dim cmd As New SqlClient.SqlCommand
            Dim connection As New SqlConnection
            ' The empty command text is never run, because SelectCommand is replaced by cmd before
            ' Fill.
            Dim dataadapter As New SqlClient.SqlDataAdapter("", connection)
            Dim dataset As New DataSet

            With cmd
                ' Specify the name of the stored proc you wish to call
                .CommandText = "sp_lc_get_stammdaten"
                .Parameters.Add("@Mitarbeiternr", SqlDbType.Int, 4)
                .Parameters.Add("@Tabelle", SqlDbType.VarChar, 255)
                .Parameters.Add("@Orderby", SqlDbType.VarChar, 255)

                ' Indexes 0 to 2 follow the order of the Add calls above.
                .Parameters(0).Value = Mitarbeiternr
                .Parameters(1).Value = Tabelle
                .Parameters(2).Value = orderby

                .CommandType = System.Data.CommandType.StoredProcedure
                .Connection = connection
                Try

                    ' specify the location of the database
                    connection.ConnectionString = sConnectionString
                    ' open a connection to the database
                    connection.Open()

                    dataadapter.SelectCommand = cmd

                    ' fill the dataset
                    dataadapter.Fill(dataset)

                    ' Assigning to the function name sets the return value; Finally still runs
                    ' afterwards.
                    Get_Stammdaten = dataset.Tables(0)

                Catch excArgument As ArgumentException


                Catch ex As Exception

                Finally
                    ' Runs on success and failure alike, so the connection is closed whatever Fill
                    ' did.
                    connection.Close()
                    dataadapter.Dispose()
                    dataset.Dispose()
                    cmd.Dispose()
                End Try
            End With
        End Function

        ''' <summary>
        ''' Same pattern for dbo.sp_get_gremium with type and subtype and no Mitarbeiternr; the bare
        ''' Throw statements rethrow with the original stack trace.
        ''' </summary>
        Public Function Get_Gremium(type As Integer, subtype As Integer) As DataTable
            Dim cmd As New SqlClient.SqlCommand
            Dim connection As New SqlConnection
            Dim dataadapter As New SqlClient.SqlDataAdapter("", connection)
            Dim dataset As New DataSet

            With cmd
                ' Specify the name of the stored proc you wish to call
                .CommandText = "dbo.sp_get_gremium"
                .Parameters.Add("@type", SqlDbType.Int, 4)
                .Parameters.Add("@subtype", SqlDbType.Int, 4)

                .Parameters(0).Value = type
                .Parameters(1).Value = subtype

                .CommandType = System.Data.CommandType.StoredProcedure
                .Connection = connection
                Try

                    ' specify the location of the database
                    connection.ConnectionString = sConnectionString
                    ' open a connection to the database
                    connection.Open()

                    dataadapter.SelectCommand = cmd

                    ' fill the dataset
                    dataadapter.Fill(dataset)

                    Get_Gremium = dataset.Tables(0)

                Catch excArgument As ArgumentException
                    Throw

                Catch ex As Exception
                    Throw

                Finally
                    connection.Close()
                    dataadapter.Dispose()
                    dataset.Dispose()
                    cmd.Dispose()
                End Try
            End With
        End Function

    End Class
End Namespace
