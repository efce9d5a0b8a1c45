' The detail grid of an add page: the rows of a detail table entered with their master row. The
' grid page shows one input row a language; the rows are posted with the master form as
' x1_Name, x2_Name, ... (key_count rows), checked with it, and inserted after the master row in
' the same transaction, with the master's new key. A row left empty is not inserted.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    Public Class cGrid
        Inherits AspNetMakerPage
        Implements IDisposable
        Public KeyCount As Integer
        Public Languages As ArrayList
        Private Detail As cTable
        Private MasterKey As cField
        Private InputFields As cField()
        Private RequiredFields As cField()
        Private CopiedRows As ArrayList

        Protected Sub Init(page As AspNetMaker9_Travel_System_Centralized, detail As cTable, masterKey As cField, inputFields As cField(), requiredFields As cField())
            m_ParentPage = page
            m_Page = Me
            m_PageID = "grid"
            m_TableName = detail.TableName
            m_Table = detail
            Me.Detail = detail
            Me.MasterKey = masterKey
            Me.InputFields = inputFields
            Me.RequiredFields = requiredFields
            If Language Is Nothing Then Language = New cLanguage(Me)
            If ObjForm Is Nothing Then ObjForm = New cFormObj()
        End Sub

        ' The grid page: a row a language; a copy starts from the rows of the master copied
        Public Sub Page_Main()
            Languages = Conn.GetRows("SELECT [LanguageID], [LanguageName] FROM [dbo].[Language] ORDER BY [LanguageID]")
            KeyCount = Math.Max(Languages.Count, 1)
            If ew_Get("mode") = "copy" AndAlso ew_CheckInteger(ew_Get(MasterKey.FldName)) AndAlso ew_NotEmpty(ew_Get(MasterKey.FldName)) Then
                Dim parameters As New OrderedDictionary()
                parameters("@master") = CInt(ew_Get(MasterKey.FldName))
                CopiedRows = Conn.GetRows("SELECT * FROM [dbo].[" & TableName & "] WHERE [" & MasterKey.FldName & "] = @master", parameters)
                KeyCount = Math.Max(KeyCount, CopiedRows.Count)
            End If
        End Sub

        ' The values of a row: as posted, else copied, else empty with the row's language
        Public Sub LoadRow(row As Integer)
            ObjForm.Index = row
            Dim posted As Boolean = ObjForm.HasValue("x_" & InputFields(0).FldName)
            For Each fld As cField In InputFields
                If posted Then
                    fld.CurrentValue = ObjForm.GetValue("x_" & fld.FldName)
                ElseIf CopiedRows IsNot Nothing AndAlso row <= CopiedRows.Count Then
                    fld.CurrentValue = CType(CopiedRows(row - 1), OrderedDictionary)(fld.FldName)
                ElseIf fld.FldName = "LanguageID" AndAlso CopiedRows Is Nothing AndAlso row <= Languages.Count Then
                    fld.CurrentValue = CType(Languages(row - 1), OrderedDictionary)(0)
                Else
                    fld.CurrentValue = ""
                End If
            Next
            ObjForm.Index = 0
        End Sub

        ' A posted row with nothing but its language is empty
        Private Function IsEmptyRow() As Boolean
            Return InputFields.All(Function(fld) fld.FldName = "LanguageID" OrElse ew_Empty(ObjForm.GetValue("x_" & fld.FldName)))
        End Function

        Private ReadOnly Property PostedRows As Integer
            Get
                Dim count As String = HttpContext.Current.Request.Form("key_count")
                Return If(ew_CheckInteger(count) AndAlso ew_NotEmpty(count), CInt(count), 0)
            End Get
        End Property

        ' Adds the messages of the rows' missing required fields to the form's error
        Public Sub ValidateGridForm()
            For row As Integer = 1 To PostedRows
                ObjForm.Index = row
                If Not IsEmptyRow() Then
                    For Each fld As cField In RequiredFields
                        If ew_Empty(ObjForm.GetValue("x_" & fld.FldName)) Then ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & fld.FldCaption)
                    Next
                End If
            Next
            ObjForm.Index = 0
        End Sub

        ' Inserts the rows that are not empty, with the master's key
        Public Function GridInsert() As Boolean
            Try
                For row As Integer = 1 To PostedRows
                    ObjForm.Index = row
                    If IsEmptyRow() Then Continue For
                    Dim rsnew As New OrderedDictionary()
                    For Each fld As cField In InputFields
                        fld.SetDbValue(rsnew, ObjForm.GetValue("x_" & fld.FldName), DBNull.Value, False)
                    Next
                    rsnew(MasterKey.FldName) = MasterKey.SessionValue
                    Detail.Insert(rsnew)
                Next
            Catch ex As Exception
                FailureMessage = ex.Message
                Return False
            Finally
                ObjForm.Index = 0
            End Try
            Return True
        End Function

        ' The connection and the table belong to the page that holds the grid.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Class
