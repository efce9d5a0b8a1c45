' Answers ew_UpdateOpt in the browser: the options of a list that follows another. It decrypts the
' list's SQL (s), puts the values chosen in the other list (f, comma-separated; lft "1": numbers)
' in its {filter_value} as parameters, and writes the rows as JSON: [[value, text], ...].
Partial Public Class ewlookup
    Inherits AspNetMaker9_Travel_System_Centralized

    Private Class cLookupPage
        Inherits AspNetMakerPage

        Public Sub New(page As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = page
            Conn = New cConnection()
            Security = New cAdvancedSecurity(Me)
        End Sub
    End Class

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lookup As New cLookupPage(Me)
        Try
            Dim sql As String = cTEA.Decrypt(Request("s"), "YOUR_ENCRYPTION_KEY")
            If Not Security.IsLoggedIn() OrElse sql Is Nothing Then
                Response.StatusCode = 403
                Return
            End If
            Dim parameters As New OrderedDictionary()
            If sql.Contains("{filter_value}") Then
                Dim names As New List(Of String)
                For Each value As String In Convert.ToString(Request("f")).Split(","c)
                    If value.Trim() = "" OrElse (Request("lft") = "1" AndAlso Not ew_CheckInteger(value)) Then Continue For
                    names.Add("@filter_value" & names.Count)
                    parameters(names(names.Count - 1)) = If(Request("lft") = "1", CObj(CLng(value)), value.Trim())
                Next
                sql = sql.Replace("{filter_value}", If(names.Count = 0, "NULL", String.Join(", ", names)))
            End If
            Dim options As New List(Of String)
            For Each row As OrderedDictionary In Conn.GetRows(sql, parameters)
                options.Add("[""" & ew_JsEncode2(row(0)) & """,""" & ew_JsEncode2(row(1)) & """]")
            Next
            Response.ContentType = "application/json; charset=utf-8"
            Response.Write("[" & String.Join(",", options) & "]")
        Finally
            Conn.Dispose()
        End Try
    End Sub
End Class
