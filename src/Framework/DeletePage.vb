' The page objects of the delete pages: the rows of the keys asked for (?KEY=n, or the key_m
' values posted), shown for confirmation, then deleted.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Handles a delete: Page_Main builds a parameterised key filter, then either shows the rows
    ''' through LoadRecordset, LoadRowValues and RenderRow, or deletes them with DeleteRows.
    ''' </summary>
    Public Class cDeletePage
        Inherits AspNetMakerPage
        Implements IDisposable
        Public Recordset As SqlDataReader
        Public TotalRecs As Integer = 0
        Public RecCnt As Integer
        ''' <summary>
        ''' The trimmed key strings accepted by Page_Main, in the order given.
        ''' </summary>
        Public RecKeys As New ArrayList()
        Protected ListPage As String
        Private KeyName As String
        Private KeyParameters As New OrderedDictionary()

        Protected Sub Init(page As AspNetMaker9_Travel_System_Centralized, table As cTable)
            m_ParentPage = page
            m_Page = Me
            m_PageID = "delete"
            m_TableName = table.TableName
            m_Table = table
            ' Only the first key field is used, so each key is a single integer.
            KeyName = table.KeyFieldNames(0)
            ListPage = table.TableVar & "list.aspx"
            CurrentTable = table
            If Language Is Nothing Then Language = New cLanguage(Me)
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        Public Sub Page_Init()
            InitSecurity(Function() Security.CanDelete, ListPage)
        End Sub

        Public Sub Page_Main()
            ' The keys: the one in the query string, else those posted; only whole numbers count
            Dim keys As String() = If(ew_Get(KeyName) <> "", New String() {ew_Get(KeyName)}, HttpContext.Current.Request.Form.GetValues("key_m"))
            Dim filter As New List(Of String)
            If keys IsNot Nothing Then
                For Each key As String In keys
                    If ew_CheckInteger(key) AndAlso ew_NotEmpty(key) Then
                        RecKeys.Add(key.Trim())
                        ' filter.Count is read before the Add, so parameter and clause share an
                        ' index: keys "5", "x", "9" give "[KeyName] = @key0 OR [KeyName] = @key1"
                        ' with @key0=5 and @key1=9, and "x" is skipped.
                        KeyParameters("@key" & filter.Count) = CInt(key)
                        filter.Add("[" & KeyName & "] = @key" & filter.Count)
                    End If
                Next
            End If
            ' With no usable key, the page closes and goes back to the list.
            If filter.Count = 0 Then Page_Terminate(ListPage)
            m_Table.CurrentFilter = String.Join(" OR ", filter)
            ' A posted a_delete of "D" means the user confirmed; any other value shows the rows
            ' for confirmation.
            If ObjForm.GetValue("a_delete") = "D" Then
                m_Table.CurrentAction = "D"
                If DeleteRows() Then
                    SuccessMessage = Language.Phrase("DeleteSuccess")
                    Page_Terminate(m_Table.ReturnUrl)
                End If
            Else
                m_Table.CurrentAction = "I"
            End If
        End Sub

        ' The rows to delete; TotalRecs is their number
        Public Function LoadRecordset() As SqlDataReader
            TotalRecs = Convert.ToInt32(Conn.ExecuteScalar("SELECT COUNT(*) FROM [dbo].[" & TableName & "] WHERE " & m_Table.CurrentFilter, KeyParameters))
            Return Conn.GetDataReader(m_Table.SQL, KeyParameters)
        End Function

        Public Sub LoadRowValues(dr As SqlDataReader)
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            m_Table.Row_Selected(row)
            For Each fld As cField In m_Table.Fields
                If fld.FldType = cField.TypeBoolean Then
                    ' Boolean fields are stored as "1" or "0".
                    fld.DbValue = If(ew_ConvertToBool(row(fld.FldName)), "1", "0")
                Else
                    fld.DbValue = row(fld.FldName)
                End If
            Next
        End Sub

        Public Sub RenderRow()
            m_Table.Row_Rendering()
            For Each fld As cField In m_Table.Fields
                fld.ViewValue = fld.CurrentValue
            Next
            m_Table.Row_Rendered()
        End Sub

        ' Deletes the rows of the keys, in one transaction
        Private Function DeleteRows() As Boolean
            ' The rows are read before the transaction starts, and no rows means a failure without
            ' a transaction.
            Dim rows As ArrayList = Conn.GetRows(m_Table.SQL, KeyParameters)
            If rows.Count = 0 Then
                FailureMessage = Language.Phrase("NoRecord")
                Return False
            End If
            Conn.BeginTrans()
            Try
                For Each row As OrderedDictionary In rows
                    ' If Row_Deleting refuses any row, the whole transaction rolls back, including
                    ' rows already deleted.
                    If Not m_Table.Row_Deleting(row) Then
                        Conn.RollbackTrans()
                        FailureMessage = If(m_Table.CancelMessage <> "", m_Table.CancelMessage, Language.Phrase("DeleteCancelled"))
                        Return False
                    End If
                    m_Table.Delete(row)
                Next
                Conn.CommitTrans()
            Catch ex As Exception
                Conn.RollbackTrans()
                FailureMessage = ex.Message
                Return False
            End Try
            Return True
        End Function


        Public Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL closes the connection and table without redirecting.
            Page_Terminate("")
        End Sub
    End Class
End Class
