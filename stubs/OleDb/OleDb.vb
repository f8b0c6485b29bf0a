' Stands in for System.Data.OleDb, which Mono does not implement: the work goes on to System.Data.Odbc.
Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend Odbc As Odbc.OdbcConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        ''' <summary>Provider=MSDASQL (OLE DB over ODBC) is opened through ODBC; any other provider throws.</summary>
        Public Sub Open()
            Dim Provider As String = "", Rest As New List(Of String)
            For Each Part In ConnectionString.Split(";"c)
                If Part.Trim.StartsWith("provider=", StringComparison.OrdinalIgnoreCase) Then
                    Provider = Part.Substring(Part.IndexOf("="c) + 1).Trim
                Else
                    Rest.Add(Part)
                End If
            Next
            ' Only MSDASQL is accepted here, while the real OleDbConnection would load any
            ' installed provider named in the string.
            If Not Provider.Equals("MSDASQL", StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("The OLE DB provider '" & Provider & "' is not available on this machine.")
            End If
            Close()
            Odbc = New Odbc.OdbcConnection(String.Join(";", Rest))
            Odbc.Open()
        End Sub

        Public Sub Close()
            If Odbc IsNot Nothing Then Odbc.Dispose()
            Odbc = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend Values As New List(Of Object)

        ''' <summary>Positional, as in OLE DB: the name is not used, each value fills the next ?.</summary>
        Public Sub AddWithValue(ByVal Name As String, ByVal Value As Object)
            Values.Add(Value)
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        Private Function Odbc() As Odbc.OdbcCommand
            If Connection Is Nothing OrElse Connection.Odbc Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            Dim Command As New Odbc.OdbcCommand(CommandText, Connection.Odbc)
            For Each Value In Parameters.Values
                Command.Parameters.AddWithValue("?", Value)
            Next
            Return Command
        End Function

        ''' <summary>Reads all rows at once, so several readers may be open on one connection.</summary>
        Public Function ExecuteReader() As OleDbDataReader
            Dim Result As New OleDbDataReader
            Using Command = Odbc(), Reader = Command.ExecuteReader
                For i = 0 To Reader.FieldCount - 1
                    Result.Names.Add(Reader.GetName(i))
                Next
                While Reader.Read
                    Dim Row(Reader.FieldCount - 1) As Object
                    Reader.GetValues(Row)
                    Result.Rows.Add(Row)
                End While
            End Using
            Return Result
        End Function

        ''' <summary>
        ''' Empty: each ExecuteReader builds and disposes its own ODBC command, whereas the real
        ''' OleDbCommand releases its resources here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader

        Friend Names As New List(Of String)
        Friend Rows As New List(Of Object())
        Private Row As Integer = -1

        Public Function Read() As Boolean
            Row += 1
            Return Row < Rows.Count
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                Dim i = Names.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException(Name)
                Return Rows(Row)(i)
            End Get
        End Property

        ''' <summary>
        ''' Does nothing, unlike the real reader's Close, which ends reading and frees the
        ''' connection for other commands.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

End Namespace
