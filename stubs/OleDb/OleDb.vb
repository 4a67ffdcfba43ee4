' Stands in for System.Data.OleDb with the Jet / ACE OLE DB providers (Areas.lib, the call
' history DeviceData.mdb): those providers are not to be had here and Mono's own OleDb fails.
' Only the members devEquipment calls, handing the SQL to SQLite through Mono.Data.Sqlite.
' "Data source=" in the connection string names the file; Provider= and Mode= are ignored.
Imports Mono.Data.Sqlite

Namespace System.Data

    Public Enum ConnectionState
        Closed = 0
        Open = 1
    End Enum

End Namespace

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Public ConnectionString As String = ""
        Friend m_Conn As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(sConnection As String)
            ConnectionString = sConnection
        End Sub

        Public Sub Open()
            Dim sFile As String = ""
            For Each sPart As String In ConnectionString.Split(";"c)
                If sPart.Trim().StartsWith("Data source=", StringComparison.OrdinalIgnoreCase) Then sFile = Mid(sPart.Trim(), 13)
            Next
            ' Jet fails on a missing file; SQLite would create an empty one.
            If Not Global.System.IO.File.Exists(sFile) Then Throw New Global.System.IO.FileNotFoundException("Could not find file '" & sFile & "'.")
            m_Conn = New SqliteConnection("Data Source=" & sFile)
            m_Conn.Open()
        End Sub

        Public Sub Close()
            If m_Conn IsNot Nothing Then m_Conn.Close()
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If m_Conn IsNot Nothing AndAlso m_Conn.State = Global.System.Data.ConnectionState.Open Then Return ConnectionState.Open
                Return ConnectionState.Closed
            End Get
        End Property
    End Class

    Public Class OleDbParameterCollection
        Friend m_Values As New Global.System.Collections.Generic.List(Of Object)

        ' OLE DB binds by position: the name is not used.
        Public Sub AddWithValue(sName As String, vValue As Object)
            m_Values.Add(vValue)
        End Sub
    End Class

    Public Class OleDbCommand
        Private m_Sql As String
        Private m_Connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New(sSql As String, xConnection As OleDbConnection)
            m_Sql = sSql
            m_Connection = xConnection
        End Sub

        ' Every "?" or "@name" outside quotes and brackets becomes "?" and takes the next value.
        Private Function Prepare() As SqliteCommand
            Dim sSql As String = ""
            Dim cQuote As Char = Nothing
            Dim i As Integer = 0
            Do While i < m_Sql.Length
                Dim c As Char = m_Sql(i)
                If cQuote <> Nothing Then
                    If c = cQuote Then cQuote = Nothing
                ElseIf c = "'"c Or c = """"c Then
                    cQuote = c
                ElseIf c = "["c Then
                    cQuote = "]"c
                ElseIf c = "@"c Then
                    c = "?"c
                    Do While i + 1 < m_Sql.Length AndAlso (Char.IsLetterOrDigit(m_Sql(i + 1)) Or m_Sql(i + 1) = "_"c)
                        i += 1
                    Loop
                End If
                sSql &= c
                i += 1
            Loop
            Dim xCommand As New SqliteCommand(sSql, m_Connection.m_Conn)
            For Each vValue As Object In Parameters.m_Values
                xCommand.Parameters.Add(New SqliteParameter With {.Value = vValue})
            Next
            Return xCommand
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Prepare().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Prepare().ExecuteNonQuery()
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    Public Class OleDbDataReader
        Private m_Reader As SqliteDataReader

        Friend Sub New(xReader As SqliteDataReader)
            m_Reader = xReader
        End Sub

        Public Function Read() As Boolean
            Return m_Reader.Read()
        End Function

        Default Public ReadOnly Property Item(sName As String) As Object
            Get
                Return m_Reader(sName)
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return m_Reader.FieldCount
            End Get
        End Property

        Public Function GetName(i As Integer) As String
            Return m_Reader.GetName(i)
        End Function

        Public Sub Close()
            m_Reader.Close()
        End Sub
    End Class

End Namespace
