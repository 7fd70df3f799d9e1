Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Reflection

Namespace QUAVAREL.VV.DB
    ''' <summary>
    ''' Base of the table classes. The table is the name of the class that inherits this one
    ''' directly, less "cls" (clsDok -> clsLC_Dokument -> LC_Dokument); each action calls the stored
    ''' procedure pr_&lt;Table&gt;_&lt;Action&gt; with one parameter per SqlTypes property of that class,
    ''' named "@" and the property name, and @iErrorCode as output. The first property is the key.
    ''' </summary>
    Public Class clsDBInteractionBase
        Implements ICommonDBAccess, IDisposable

        Private m_cpMainConnectionProvider As clsConnectionProvider

        Public Property cpMainConnectionProvider() As clsConnectionProvider
            Get
                Return m_cpMainConnectionProvider
            End Get
            Set(ByVal Value As clsConnectionProvider)
                m_cpMainConnectionProvider = Value
            End Set
        End Property

        Public Function Insert() As Boolean Implements ICommonDBAccess.Insert
            Return Execute_Procedure(Get_Procedure("Insert"), Nothing, Get_Parameters(False))
        End Function

        Public Function Update() As Boolean Implements ICommonDBAccess.Update
            Return Execute_Procedure(Get_Procedure("Update"), Nothing, Get_Parameters(False))
        End Function

        Public Function Delete() As Boolean Implements ICommonDBAccess.Delete
            Return Execute_Procedure(Get_Procedure("Delete"), Nothing, Get_Parameters(True))
        End Function

        ''' <summary>
        ''' Selects the row of the current key and copies it into the properties; DBNull becomes
        ''' the type's Null.
        ''' </summary>
        Public Function SelectOne() As DataTable Implements ICommonDBAccess.SelectOne
            Dim dtToReturn As New DataTable(Get_Tablename())
            Execute_Procedure(Get_Procedure("SelectOne"), dtToReturn, Get_Parameters(True))
            If dtToReturn.Rows.Count > 0 Then
                For Each piProperty As PropertyInfo In Get_Properties()
                    Dim sColumn As String = Get_Columnname(piProperty)
                    If dtToReturn.Columns.Contains(sColumn) Then
                        Dim oValue As Object = dtToReturn.Rows(0)(sColumn)
                        If IsDBNull(oValue) Then
                            piProperty.SetValue(Me, piProperty.PropertyType.GetField("Null").GetValue(Nothing), Nothing)
                        Else
                            piProperty.SetValue(Me, Activator.CreateInstance(piProperty.PropertyType, oValue), Nothing)
                        End If
                    End If
                Next
            End If
            Return dtToReturn
        End Function

        Public Function SelectAll() As DataTable Implements ICommonDBAccess.SelectAll
            Dim dtToReturn As New DataTable(Get_Tablename())
            Execute_Procedure(Get_Procedure("SelectAll"), dtToReturn)
            Return dtToReturn
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_cpMainConnectionProvider = Nothing
        End Sub

        ''' <summary>
        ''' Calls the stored procedure sProcedure on the provider's connection, opening it only when it
        ''' is closed and then closing it again. Fills dtResult when one is given. True when
        ''' @iErrorCode comes back as AllOk.
        ''' </summary>
        Protected Function Execute_Procedure(ByVal sProcedure As String, ByVal dtResult As DataTable, ByVal ParamArray prmParameters() As SqlParameter) As Boolean
            Dim cmdToExecute As New SqlCommand
            Dim scoConnection As SqlConnection = m_cpMainConnectionProvider.scoDBConnection
            Dim bOpened As Boolean = False

            cmdToExecute.CommandText = sProcedure
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = scoConnection
            cmdToExecute.Parameters.AddRange(prmParameters)
            Dim prmErrorCode As SqlParameter = cmdToExecute.Parameters.Add("@iErrorCode", SqlDbType.Int)
            prmErrorCode.Direction = ParameterDirection.Output

            Try
                If scoConnection.State = ConnectionState.Closed Then
                    scoConnection.Open()
                    bOpened = True
                End If
                If dtResult Is Nothing Then
                    cmdToExecute.ExecuteNonQuery()
                Else
                    Dim daFill As New SqlDataAdapter(cmdToExecute)
                    daFill.Fill(dtResult)
                    daFill.Dispose()
                End If
                Return CInt(prmErrorCode.Value) = LLBLError.AllOk
            Finally
                If bOpened Then scoConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' The class that inherits clsDBInteractionBase directly; its name less "cls" is the table.
        ''' </summary>
        Private Function Get_Tableclass() As Type
            Dim tpClass As Type = Me.GetType()
            While tpClass.BaseType IsNot GetType(clsDBInteractionBase)
                tpClass = tpClass.BaseType
            End While
            Return tpClass
        End Function

        Private Function Get_Tablename() As String
            Return Get_Tableclass().Name.Substring(3)
        End Function

        ''' <summary>
        ''' The procedure of one action on this class's table: pr_&lt;Table&gt;_&lt;sAction&gt;.
        ''' </summary>
        Private Function Get_Procedure(ByVal sAction As String) As String
            Return "pr_" & Get_Tablename() & "_" & sAction
        End Function

        ''' <summary>
        ''' The table class's SqlTypes properties in the order they are declared; the first is the key.
        ''' </summary>
        Private Function Get_Properties() As List(Of PropertyInfo)
            Dim lstProperties As New List(Of PropertyInfo)
            For Each piProperty As PropertyInfo In Get_Tableclass().GetProperties(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                If GetType(INullable).IsAssignableFrom(piProperty.PropertyType) Then lstProperties.Add(piProperty)
            Next
            lstProperties.Sort(Function(a, b) a.MetadataToken.CompareTo(b.MetadataToken))
            Return lstProperties
        End Function

        ''' <summary>
        ''' The column of a property is its name less the lower-case prefix: sFilename -> Filename.
        ''' </summary>
        Private Function Get_Columnname(ByVal piProperty As PropertyInfo) As String
            Return piProperty.Name.TrimStart("abcdefghijklmnopqrstuvwxyz".ToCharArray())
        End Function

        Private Function Get_Parameters(ByVal bKeyOnly As Boolean) As SqlParameter()
            Dim lstParameters As New List(Of SqlParameter)
            For Each piProperty As PropertyInfo In Get_Properties()
                Dim oValue As Object = piProperty.GetValue(Me, Nothing)
                Dim prmParameter As New SqlParameter("@" & piProperty.Name, Get_SqlDbType(piProperty.PropertyType))
                If CType(oValue, INullable).IsNull Then
                    prmParameter.Value = DBNull.Value
                Else
                    prmParameter.Value = oValue.Value
                End If
                If prmParameter.SqlDbType = SqlDbType.VarBinary Then prmParameter.Size = -1
                lstParameters.Add(prmParameter)
                If bKeyOnly Then Exit For
            Next
            Return lstParameters.ToArray()
        End Function

        Private Function Get_SqlDbType(ByVal tpProperty As Type) As SqlDbType
            Select Case tpProperty.Name
                Case "SqlInt32"
                    Return SqlDbType.Int
                Case "SqlBoolean"
                    Return SqlDbType.Bit
                Case "SqlDateTime"
                    Return SqlDbType.DateTime
                Case "SqlDouble"
                    Return SqlDbType.Float
                Case "SqlBinary"
                    Return SqlDbType.VarBinary
                Case Else
                    Return SqlDbType.VarChar
            End Select
        End Function

    End Class
End Namespace
