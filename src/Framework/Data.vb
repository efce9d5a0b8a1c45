' The database connection, the posted form and the language phrases of a page.
Imports System.Configuration
Imports System.Xml

Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' The connection to the database, with its transaction and temporary reader
    '
    Public Class cConnection
        Implements IDisposable
        Public Conn As SqlConnection
        Public Trans As SqlTransaction
        Private TempDataReader As SqlDataReader

        ' The connection string of web.config; %NAME% parts are taken from the environment.
        Public Sub New()
            Dim connectionString As String = ConfigurationManager.ConnectionStrings(EW_PROJECT_NAME).ConnectionString
            Conn = New SqlConnection(Environment.ExpandEnvironmentVariables(connectionString))
            Conn.Open()
        End Sub

        ' A command with its parameters, in the current transaction; the connection runs one
        ' reader at a time, so a lookup's reader still open is closed first
        Private Function Command(sql As String, Optional parameters As OrderedDictionary = Nothing) As SqlCommand
            CloseTempDataReader()
            Dim cmd As New SqlCommand(sql, Conn, Trans)
            If parameters IsNot Nothing Then
                For Each p As DictionaryEntry In parameters
                    cmd.Parameters.AddWithValue(CStr(p.Key), If(p.Value, DBNull.Value))
                Next
            End If
            Return cmd
        End Function

        Public Function GetDataReader(sql As String, Optional parameters As OrderedDictionary = Nothing) As SqlDataReader
            Return Command(sql, parameters).ExecuteReader()
        End Function

        ' A reader for a lookup; the one before it is closed first.
        Public Function GetTempDataReader(sql As String) As SqlDataReader
            CloseTempDataReader()
            TempDataReader = GetDataReader(sql)
            Return TempDataReader
        End Function

        Public Sub CloseTempDataReader()
            If TempDataReader IsNot Nothing Then TempDataReader.Close()
            TempDataReader = Nothing
        End Sub

        ' The current row of a reader, by column name; no reader, no row
        Public Function GetRow(dr As SqlDataReader) As OrderedDictionary
            If dr Is Nothing OrElse dr.IsClosed Then Return Nothing
            Dim row As New OrderedDictionary()
            For i As Integer = 0 To dr.FieldCount - 1
                row(dr.GetName(i)) = dr.GetValue(i)
            Next
            Return row
        End Function

        ' All rows of a query
        Public Function GetRows(sql As String, Optional parameters As OrderedDictionary = Nothing) As ArrayList
            Dim rows As New ArrayList()
            Using dr As SqlDataReader = GetDataReader(sql, parameters)
                While dr.Read()
                    rows.Add(GetRow(dr))
                End While
            End Using
            Return rows
        End Function

        ' Runs a statement with its parameters; returns the rows it changed.
        Public Function Execute(sql As String, Optional parameters As OrderedDictionary = Nothing) As Integer
            Using cmd As SqlCommand = Command(sql, parameters)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar(sql As String, Optional parameters As OrderedDictionary = Nothing) As Object
            Using cmd As SqlCommand = Command(sql, parameters)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ' The identity of the row just inserted on this connection
        Public Function GetLastInsertId() As Object
            Return ExecuteScalar("SELECT @@IDENTITY")
        End Function

        Public Sub BeginTrans()
            CloseTempDataReader()
            Trans = Conn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            If Trans IsNot Nothing Then Trans.Commit()
            Trans = Nothing
        End Sub

        Public Sub RollbackTrans()
            If Trans IsNot Nothing Then Trans.Rollback()
            Trans = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseTempDataReader()
            Conn.Close()
        End Sub
    End Class

    '
    ' The posted form. Index > 0 reads the fields of that grid row: "x_Name" is posted as "x1_Name".
    '
    Public Class cFormObj
        Public Index As Integer = 0

        Private Function Key(name As String) As String
            If Index <= 0 Then Return name
            Dim p As Integer = name.IndexOf("_"c)
            Return If(p < 0, name, name.Substring(0, p) & Index & name.Substring(p))
        End Function

        Public Function GetValue(name As String) As String
            Return HttpContext.Current.Request.Form(Key(name))
        End Function

        Public Function HasValue(name As String) As Boolean
            Return HttpContext.Current.Request.Form(Key(name)) IsNot Nothing
        End Function
    End Class

    '
    ' The phrases of the site's language, from App_Data/english.xml: <phrase id="..." value="..." />
    '
    Public Class cLanguage
        Private Shared Phrases As Dictionary(Of String, String)

        Public Sub New(page As AspNetMakerPage)
            If Phrases Is Nothing Then
                Dim doc As New XmlDocument()
                doc.Load(HttpContext.Current.Server.MapPath("~/App_Data/english.xml"))
                Dim all As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each node As XmlElement In doc.SelectNodes("//phrase")
                    all(node.GetAttribute("id")) = node.GetAttribute("value")
                Next
                Phrases = all
            End If
        End Sub

        Public Function Phrase(id As String) As String
            Dim value As String = Nothing
            Return If(Phrases.TryGetValue(id, value), value, id)
        End Function
    End Class
End Class
