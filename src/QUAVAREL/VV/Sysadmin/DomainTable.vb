' Loads one database table into a DataSet through stored procedures whose names are built from
' Tablename, and writes edits back through the same adapter. Each constructor picks a load path
' from its arguments: a plain select, or a bottom-table select filtered by Fokus, one or two key
' values and a mitarbeiternr value. All loads share one connection and one SqlDataAdapter. Each
' load clears Tabledata first and fills it under the name "Domaintable". Save_Data reloads the
' plain select into BaseData, builds update and insert parameters for the columns both sets share,
' then runs the adapter's Update. Insert_Bottom_Table only adds a prefilled row, which is written
' on the next Save_Data.
Imports System.Data.SqlClient
Imports System.Data
Namespace QUAVAREL.VV.Sysadmin
Public Class DomainTable
    ''' <summary>
    ''' Rebuilt by Generate_Update_Statement on each save and attached to da as its UpdateCommand.
    ''' </summary>
    Dim UpdateCommand As New SqlCommand
    ''' <summary>
    ''' Rebuilt by Generate_Insert_Statement on each save and attached to da as its InsertCommand.
    ''' </summary>
    Dim InsertCommand As New SqlCommand
    ''' <summary>
    ''' Used only by Load_Data; the other loads declare a local command of the same name that hides
    ''' this field.
    ''' </summary>
    Dim selectcommand As New SqlCommand
    ''' <summary>
    ''' Filled by Load_BaseData from the plain select; its first table's columns decide which
    ''' Tabledata columns get save parameters.
    ''' </summary>
    Dim BaseData As New DataSet
    ''' <summary>
    ''' One connection and one adapter serve every load and save; each load sets the connection
    ''' string, opens, fills and closes again.
    ''' </summary>
    Private connection As New SqlClient.SqlConnection
    Private da As New SqlClient.SqlDataAdapter("", connection)

    Private m_tablename As String
    Property Tablename() As String
        Get
            Return m_tablename
        End Get
        Set(ByVal Value As String)
            m_tablename = Value
        End Set
    End Property

    Private m_selectproc As String
    ''' <summary>
    ''' prefaced pr_ will be appended und "_select_proc)
    ''' </summary>

    Property Select_Proc() As String
        Get
            ' The getter builds the name from Tablename alone, so Tablename must be set before any
            ' load: with Tablename "Kunde" this returns "pr_Kunde_selectall".
            Return "pr_" & Tablename & "_selectall"
        End Get
        Set(ByVal Value As String)
            m_selectproc = "pr_" & Tablename & "_selectall"
        End Set
    End Property
    Property Update_Proc() As String
        Get
            Return "pr_" & Tablename & "_Update"
        End Get
        Set(ByVal Value As String)
            m_selectproc = "pr_" & Tablename & "_Update"
        End Set
    End Property

    Property Insert_Proc() As String
        Get
            Return "pr_" & Tablename & "_Insert"
        End Get
        Set(ByVal Value As String)
            m_selectproc = "pr_" & Tablename & "_Update"

        End Set
    End Property
    ''' <summary>
    ''' Used by Load_Bootom_Table, Load_Data_MA and Load_Data_MA_Fokus, while
    ''' Select_Proc_Bottomtable2 serves only Load_Data_2Key.
    ''' </summary>
    Property Select_Proc_Bottomtable() As String
        Get
            Return "pr_" & Tablename & "_selectall_bottomtable"
        End Get
        Set(ByVal Value As String)
            m_selectproc = "pr_" & Tablename & "_selectall_bottomtable"
        End Set
    End Property
    Property Select_Proc_Bottomtable2() As String
        Get
            Return "pr_" & Tablename & "_selectall_bottomtable2"
        End Get
        Set(ByVal Value As String)
            m_selectproc = "pr_" & Tablename & "_selectall_bottomtable2"
        End Set
    End Property
    Property Update_Proc_Bottomtable() As String
        Get
            Return "pr_" & Tablename & "_Update_bottomtable"
        End Get
        Set(ByVal Value As String)
            m_selectproc = "pr_" & Tablename & "_Update_bottomtable"
        End Set
    End Property

    Property Insert_Proc_Bottomtable() As String
        Get
            Return "pr_" & Tablename & "_Insert_bottomtable"
        End Get
        Set(ByVal Value As String)
            m_selectproc = "pr_" & Tablename & "_Update_bottomtable"

        End Set
    End Property
    ''' <summary>
    ''' Target of every load and source for Save_Data; because each load clears it first, the loaded
    ''' result is always Tables(0).
    ''' </summary>
    Private m_Tabledata As New DataSet
    Property Tabledata() As DataSet
        Get
            Return m_Tabledata
        End Get
        Set(ByVal Value As DataSet)
            m_Tabledata = Value
        End Set
    End Property

    Sub New(ByVal tablename As String, Optional ByVal Fokus As Integer = 0, Optional ByVal Keyvalue As String = "")
        ' Set before loading because every procedure name is derived from it.
        Me.Tablename = tablename
        If Keyvalue = "" Then
            Load_Data()
        Else
            Load_Bootom_Table(tablename, Fokus, Keyvalue)
        End If
    End Sub
    ''' <summary>
    ''' Same choice as above, but a nonempty Keyvalue also sends mitarbeiternr; with an empty
    ''' Keyvalue, mitarbeiternr is not used.
    ''' </summary>
    Sub New(ByVal tablename As String, ByVal Fokus As Integer, ByVal Keyvalue As String, ByVal mitarbeiternr As Integer)
        Me.Tablename = tablename
        If Keyvalue = "" Then
            Load_Data()
        Else
            Load_Data_MA_Fokus(tablename, Fokus, Keyvalue, mitarbeiternr)
        End If
    End Sub
    Sub New(ByVal tablename As String, ByVal keyvalue As String, ByVal mitarbeiternr As Integer)
        Me.Tablename = tablename
        Load_Data_MA(tablename, keyvalue, mitarbeiternr)

    End Sub
    ''' <summary>
    ''' Always calls the second bottom-table procedure with both key values, whatever they contain.
    ''' </summary>
    Sub New(ByVal tablename As String, ByVal Focus As Integer, ByVal keyvalue As String, ByVal mitarbeiternr As Integer, ByVal Key2 As String)
        Me.Tablename = tablename
        Load_Data_2Key(tablename, keyvalue, mitarbeiternr, Key2, Focus)

    End Sub

    Sub Load_Data_MA(ByVal tablename As String, ByVal KeyValue As String, ByVal mitarbeiternr As Integer)
        Tabledata.Tables.Clear()
        Dim selectcommand As New SqlCommand
        selectcommand.CommandText = Select_Proc_Bottomtable
        selectcommand.Parameters.Add("@iErrorCode", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@Fokus", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@KeyValue", SqlDbType.VarChar, 255)
        selectcommand.Parameters.Add("@mitarbeiternr", SqlDbType.VarChar, 255)

        ' Values are set by position, so the Add order above fixes which argument lands in which
        ' parameter.
        selectcommand.Parameters(0).Value = 0
        ' @Fokus is always 0 here, unlike in Load_Data_MA_Fokus.
        selectcommand.Parameters(1).Value = 0
        selectcommand.Parameters(2).Value = KeyValue
        ' The value comes from the mitarbeiternr argument and is sent as VarChar.
        selectcommand.Parameters(3).Value = mitarbeiternr
        selectcommand.CommandType = CommandType.StoredProcedure
        selectcommand.Connection = connection

        ' Errors go on to the caller, after the connection is closed.
        Try
            connection.ConnectionString = sConnectionString
            connection.Open()
            da.SelectCommand = selectcommand
            ' Fill creates the "Domaintable" table in the cleared Tabledata; a second result set
            ' from the procedure would be added as "Domaintable1".
            da.Fill(Tabledata, "Domaintable")


        Catch e As Exception
            Throw
        Finally
            connection.Close()
            da.Dispose()
            selectcommand.Dispose()
        End Try

    End Sub

    Sub Load_Data_2Key(ByVal tablename As String, ByVal KeyValue As String, ByVal mitarbeiternr As Integer, ByVal KeyValue2 As String, Optional ByVal Fokus As Integer = 0)
        Tabledata.Tables.Clear()
        Dim selectcommand As New SqlCommand
        selectcommand.CommandText = Select_Proc_Bottomtable2
        selectcommand.Parameters.Add("@iErrorCode", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@Fokus", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@KeyValue", SqlDbType.VarChar, 255)
        selectcommand.Parameters.Add("@KeyValue2", SqlDbType.VarChar, 255)
        selectcommand.Parameters.Add("@mitarbeiternr", SqlDbType.VarChar, 255)

        selectcommand.Parameters(0).Value = 0
        selectcommand.Parameters(1).Value = Fokus
        selectcommand.Parameters(2).Value = KeyValue
        selectcommand.Parameters(3).Value = KeyValue2

        selectcommand.Parameters(4).Value = mitarbeiternr
        selectcommand.CommandType = CommandType.StoredProcedure
        selectcommand.Connection = connection

        Try
            connection.ConnectionString = sConnectionString
            connection.Open()
            da.SelectCommand = selectcommand
            da.Fill(Tabledata, "Domaintable")


        Catch e As Exception
            Throw
        Finally
            connection.Close()
            da.Dispose()
            selectcommand.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Like Load_Data_MA, but passes the caller's Fokus instead of 0.
    ''' </summary>
    Sub Load_Data_MA_Fokus(ByVal tablename As String, ByVal Fokus As Integer, ByVal KeyValue As String, ByVal mitarbeiternr As Integer)
        Tabledata.Tables.Clear()
        Dim selectcommand As New SqlCommand
        selectcommand.CommandText = Select_Proc_Bottomtable
        selectcommand.Parameters.Add("@iErrorCode", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@Fokus", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@KeyValue", SqlDbType.VarChar, 255)
        selectcommand.Parameters.Add("@mitarbeiternr", SqlDbType.VarChar, 255)

        selectcommand.Parameters(0).Value = 0
        selectcommand.Parameters(1).Value = Fokus
        selectcommand.Parameters(2).Value = KeyValue
        selectcommand.Parameters(3).Value = mitarbeiternr

        selectcommand.CommandType = CommandType.StoredProcedure
        selectcommand.Connection = connection

        Try
            connection.ConnectionString = sConnectionString
            connection.Open()

            da.SelectCommand = selectcommand
            da.Fill(Tabledata, "Domaintable")

        Catch e As Exception
            Throw
        Finally
            connection.Close()
            da.Dispose()
            selectcommand.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Overridable, so a derived class can change what the one-argument and empty-key constructors
    ''' load.
    ''' </summary>
    Overridable Sub Load_Data()
        Tabledata.Tables.Clear()
        selectcommand.CommandText = Select_Proc
        ' Clearing is needed because this method reuses the selectcommand field rather than a
        ' fresh local command.
        selectcommand.Parameters.Clear()
        selectcommand.Parameters.Add("@iErrorCode", SqlDbType.Int, 4)
        selectcommand.Parameters(0).Value = 0

        selectcommand.CommandType = CommandType.StoredProcedure
        selectcommand.Connection = connection

        Try
            ' The connection string is assigned on every load, so a change to sConnectionString
            ' takes effect at the next load.
            connection.ConnectionString = sConnectionString
            connection.Open()
            da.SelectCommand = selectcommand
            da.Fill(Tabledata, "Domaintable")

        Catch e As Exception
            Throw
        Finally
            connection.Close()
            da.Dispose()
            selectcommand.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Reads the plain select into BaseData only for its column set; the save steps look at its
    ''' columns, not its rows.
    ''' </summary>
    Private Sub Load_BaseData()
        BaseData.Tables.Clear()
        Dim selectcommand As New SqlCommand
        selectcommand.CommandText = Select_Proc
        selectcommand.Parameters.Add("@iErrorCode", SqlDbType.Int, 4)
        selectcommand.Parameters(0).Value = 0
        selectcommand.CommandType = CommandType.StoredProcedure
        selectcommand.Connection = connection

        Try
            connection.ConnectionString = sConnectionString
            connection.Open()
            da.SelectCommand = selectcommand
            da.Fill(BaseData, "Basedata")

        Catch e As Exception
            Throw
        Finally
            connection.Close()
            da.Dispose()
            selectcommand.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Adds one parameter per Tabledata column whose name also appears in BaseData, so columns that
    ''' only the bottom-table select returns are left out. Each parameter names its source column,
    ''' so the adapter copies row values into it at update time.
    ''' </summary>
    Private Sub Generate_Update_Statement()
        Dim inBaseData As Boolean = False
        UpdateCommand.CommandText = Update_Proc
        UpdateCommand.CommandType = CommandType.StoredProcedure
        UpdateCommand.Connection = connection
        ' The command is reused across saves, so without clearing, parameters from earlier saves
        ' would pile up.
        UpdateCommand.Parameters.Clear()
        For Each col As DataColumn In Tabledata.Tables(0).Columns
            inBaseData = False
            For Each basecol As DataColumn In BaseData.Tables(0).Columns
                If col.ColumnName = basecol.ColumnName Then
                    inBaseData = True
                    Exit For
                End If
            Next
            If inBaseData Then
                ' Example: an Int32 column "Nr" gives parameter "@INr" of type Int, with its size
                ' taken from Get_Data_Fieldlen.
                UpdateCommand.Parameters.Add(New SqlParameter(Get_Prefix(col) & col.ColumnName, Get_SqlDBType(col), Get_Data_Fieldlen(col), col.ColumnName))
            End If
        Next
        ' Appended after all column parameters with value 0.
        UpdateCommand.Parameters.Add(New SqlParameter("@iErrorcode", SqlDbType.Int, 4))
        UpdateCommand.Parameters("@iErrorcode").Value = 0
        da.UpdateCommand = UpdateCommand
    End Sub
    ''' <summary>
    ''' Same column selection as Generate_Update_Statement, bound to the insert procedure that Added
    ''' rows go through.
    ''' </summary>
    Private Sub Generate_Insert_Statement()
        Dim inBaseData As Boolean = False
        InsertCommand.CommandText = Insert_Proc
        InsertCommand.CommandType = CommandType.StoredProcedure
        InsertCommand.Connection = connection
        InsertCommand.Parameters.Clear()
        For Each col As DataColumn In Tabledata.Tables(0).Columns
            inBaseData = False
            For Each basecol As DataColumn In BaseData.Tables(0).Columns
                If col.ColumnName = basecol.ColumnName Then
                    inBaseData = True
                    Exit For
                End If
            Next

            If inBaseData Then
                InsertCommand.Parameters.Add(New SqlParameter(Get_Prefix(col) & col.ColumnName, Get_SqlDBType(col), Get_Data_Fieldlen(col), col.ColumnName))
            End If
        Next
        InsertCommand.Parameters.Add(New SqlParameter("@iErrorcode", SqlDbType.Int, 4))
        InsertCommand.Parameters("@iErrorcode").Value = 0
        da.InsertCommand = InsertCommand
    End Sub
    Private Function Get_Prefix(ByVal col As DataColumn) As String
        If col.DataType.Name = "DateTime" Then
            Return "@da"
        ElseIf col.DataType.Name = "Double" Then
            Return "@f"
        Else
            Return "@" & col.DataType.Name.Substring(0, 1)
        End If
    End Function
    ''' <summary>
    ''' Matches on the .NET type name: Int32 maps to Int, Double to Float, Int16 to SmallInt and
    ''' Int64 to BigInt.
    ''' </summary>
    Private Function Get_SqlDBType(ByVal col As DataColumn) As SqlDbType
        If col.DataType.Name = "Integer" Then
            Return SqlDbType.Int
        ElseIf col.DataType.Name = "Int32" Then
            Return SqlDbType.Int
        ElseIf col.DataType.Name = "String" Then
            Return SqlDbType.VarChar
        ElseIf col.DataType.Name = "Boolean" Then
            Return SqlDbType.Bit
        ElseIf col.DataType.Name = "DateTime" Then
            Return SqlDbType.DateTime
        ElseIf col.DataType.Name = "Double" Then
            Return SqlDbType.Float
        ElseIf col.DataType.Name = "Decimal" Then
            Return SqlDbType.Decimal
        ElseIf col.DataType.Name = "Int16" Then
            Return SqlDbType.SmallInt
        ElseIf col.DataType.Name = "Int64" Then
            Return SqlDbType.BigInt
        Else
            ' Other unmapped types show the type name and return SqlDbType value 0, which is
            ' BigInt.
            MsgBox(col.DataType.Name)
        End If

    End Function
    Private Function Get_Data_Fieldlen(ByVal col As DataColumn) As Integer
        ' MaxLength is -1 for a column with no length limit set, and that value becomes the
        ' parameter size.
        Return col.MaxLength
    End Function
    ''' <summary>
    ''' The order matters. BaseData must be loaded before the commands are built, since both
    ''' generators read its first table, and both commands must be attached before Update. Update
    ''' sends Modified rows to the update procedure and Added rows to the insert procedure. An
    ''' exception only shows a message box and is not passed on.
    ''' </summary>
    Sub Save_Data()
        Load_BaseData()
        Generate_Update_Statement()
        Generate_Insert_Statement()
        Try
            ' After any load here, the first table's name is "Domaintable".
            da.Update(Tabledata, Tabledata.Tables(0).TableName)
        Catch e As Exception
            MsgBox(e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Releases Tabledata only.
    ''' </summary>
    Sub dispose()
        Tabledata.Dispose()

    End Sub
    Sub Load_Bootom_Table(ByVal tablename As String, ByVal Fokus As Integer, ByVal KeyValue As String)
        Tabledata.Tables.Clear()
        Dim selectcommand As New SqlCommand
        selectcommand.CommandText = Select_Proc_Bottomtable
        selectcommand.Parameters.Add("@iErrorCode", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@Fokus", SqlDbType.Int, 4)
        selectcommand.Parameters.Add("@KeyValue", SqlDbType.VarChar, 255)

        selectcommand.Parameters(0).Value = 0
        selectcommand.Parameters(1).Value = Fokus
        selectcommand.Parameters(2).Value = KeyValue
        selectcommand.CommandType = CommandType.StoredProcedure
        selectcommand.Connection = connection

        Try
            connection.ConnectionString = sConnectionString
            connection.Open()

            da.SelectCommand = selectcommand
            da.Fill(Tabledata, "Domaintable")

        Catch e As Exception
            Throw
        Finally
            connection.Close()
            da.Dispose()
            selectcommand.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Adds a row to Tables(0) without writing it. The row's state is Added, so the next Save_Data
    ''' sends it through the insert procedure.
    ''' </summary>
    Sub Insert_Bottom_Table(ByVal key1 As String, ByVal keyvalue1 As Integer, ByVal key2 As String, ByVal keyvalue2 As String)
        Dim dbkey As New VV.DB.clsMyKey_Tabelle
        ' A new key for Tablename is fetched through the shared conn, which is opened for this
        ' call and closed right after.
        dbkey.cpMainConnectionProvider = conn
        conn.OpenConnection()
        Dim mydbkey As Integer
        mydbkey = dbkey.get_dbkey(Tablename)
        conn.CloseConnection(True)
        dbkey.Dispose()
        Dim row As DataRow = Tabledata.Tables(0).NewRow
        ' The first column is treated as the key and receives the fetched number.
        row(0) = mydbkey
        For i = 1 To Tabledata.Tables(0).Columns.Count - 1
            ' Names are compared upper-cased, so "aktiv" matches AKTIV. The fixed names are tested
            ' before key1 and key2, so key1 "Mutierer" would get Mitarbeiternr, not keyvalue1.
            ' Example: key1 "Kundennr" with keyvalue1 5 puts 5 into column KUNDENNR.
            Select Case UCase(Tabledata.Tables(0).Columns(i).ColumnName)
                Case "AKTIV"
                    row(i) = 1
                Case "ERSTELLT_AM"
                    row(i) = Now
                Case "MUTIERT_AM"
                    row(i) = Now
                Case "MUTIERER"
                    row(i) = Mitarbeiternr
                Case "MANDANTNR"
                    row(i) = Mitarbeiternr
                Case "MANDANT"
                    row(i) = Mitarbeiternr
                Case UCase(key1)
                    row(i) = keyvalue1
                Case UCase(key2)
                    row(i) = keyvalue2

                Case Else
                    ' Any other column gets a default by its type; a type not listed here, such as
                    ' Decimal, keeps the column's own default value.
                    Select Case Type.GetTypeCode(Tabledata.Tables(0).Columns(i).DataType)
                        Case TypeCode.DateTime
                            row(i) = Now
                        Case TypeCode.Double
                            row(i) = 0
                        Case TypeCode.String
                            row(i) = ""
                        Case TypeCode.Int32
                            row(i) = 0
                        Case TypeCode.Boolean
                            row(i) = True
                        Case TypeCode.Int16
                            row(i) = 0
                        Case TypeCode.Int64
                            row(i) = 0
                    End Select

            End Select


        Next
        Tabledata.Tables(0).Rows.Add(row)

    End Sub
End Class
End Namespace
