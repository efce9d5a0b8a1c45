' The page that adds a home section, with its photo.
Partial Public Class HomeSectionadd
    Inherits AspNetMaker9_Travel_System_Centralized
    Public HomeSection_add As cHomeSection_add

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        HomeSection_add = New cHomeSection_add(Me)
        CurrentPage = HomeSection_add
        HomeSection_add.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        HomeSection_add.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If HomeSection_add IsNot Nothing Then HomeSection_add.Dispose()
    End Sub

    Public Class cHomeSection_add
        Inherits AspNetMakerPage
        Implements System.IDisposable

        ' The fields the form posts, in the order it shows them (the photo is uploaded apart)
        Private ReadOnly Property FormFields As cField()
            Get
                ' LoadFormValues, RenderRow and AddRow all use this list, so a field added here is
                ' read from the post, shown again and inserted. The getter builds a new array on
                ' each call.
                With HomeSection
                    Return {.Position, .Title_AR, .Title_EN, .Caption_AR, .Caption_EN, .Description_AR, .Description_EN, .LinkAR, .LinkEN, .BootStrapIcon, .Sort_AR, .Sort_EN, .Show_AR, .Show_EN, .Special_AR, .Special_EN}
                End With
            End Get
        End Property

        Public ReadOnly Property HomeSection As cHomeSection
            Get
                Return ParentPage.HomeSection
            End Get
        End Property

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "HomeSection_add"
            m_PageObjTypeName = "cHomeSection_add"
            ' Language and Conn are created only when not already set, and HomeSection is created
            ' on the parent page only if missing, so the HomeSection property reads that shared
            ' object.
            If Language Is Nothing Then Language = New cLanguage(Me)
            If ParentPage.HomeSection Is Nothing Then ParentPage.HomeSection = New cHomeSection(Me)
            m_TableName = "HomeSection"
            m_Table = HomeSection
            CurrentTable = HomeSection
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        Public Sub Page_Init()
            ' Security.CanAdd is the check passed to InitSecurity, and HomeSectionlist.aspx is the
            ' page given with it for users who fail that check.
            InitSecurity(Function() Security.CanAdd, "HomeSectionlist.aspx")
        End Sub

        Public Sub Page_Main()
            ' A post carries a_add, and its value becomes the action. Only a posted "A" that
            ' passes validation reaches the insert; a first visit shows the empty form as "I".
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then
                HomeSection.CurrentAction = ObjForm.GetValue("a_add")
                LoadFormValues()
                If Not ValidateForm() Then
                    HomeSection.CurrentAction = "I" ' Form error, show the form again
                    HomeSection.EventCancelled = True
                    FailureMessage = gsFormError
                End If
            Else
                HomeSection.CurrentAction = "I"
            End If
            If HomeSection.CurrentAction = "A" Then
                HomeSection.SendEmail = True
                ' On success the page ends toward ReturnUrl. On failure EventCancelled is set and
                ' the form is drawn again below.
                If AddRow() Then
                    SuccessMessage = Language.Phrase("AddSuccess")
                    Page_Terminate(HomeSection.ReturnUrl)
                Else
                    HomeSection.EventCancelled = True
                End If
            End If
            HomeSection.RowType = EW_ROWTYPE_ADD
            HomeSection.ResetAttrs()
            RenderRow()
        End Sub

        ' The posted values and photo; an unticked box posts nothing
        Private Sub LoadFormValues()
            For Each fld As cField In FormFields
                fld.FormValue = ObjForm.GetValue("x_" & fld.FldName)
                ' Each boolean field ends up holding "1" or "0", whatever was posted.
                If fld.FldType = cField.TypeBoolean Then fld.FormValue = If(ew_ConvertToBool(fld.FormValue), "1", "0")
            Next
            ' The upload gets the form's row index, so it reads the file field of the same row as
            ' the other fields.
            HomeSection.Photo.Upload.Index = ObjForm.Index
            HomeSection.Photo.Upload.SetForm(ObjForm)
            ' If the file cannot be received, its message is written and the request ends here,
            ' before validation.
            If Not HomeSection.Photo.Upload.UploadFile() Then
                ew_Write(HomeSection.Photo.Upload.Message)
                Page_Terminate("")
                ew_End()
            End If
            HomeSection.Photo.CurrentValue = HomeSection.Photo.Upload.FileName
        End Sub

        Private Sub RenderRow()
            HomeSection.Row_Rendering()
            For Each fld As cField In FormFields
                ' Values are HTML-encoded before they go into the inputs; the photo input is
                ' always left blank.
                fld.EditValue = ew_HtmlEncode(fld.CurrentValue)
            Next
            HomeSection.Photo.EditValue = ""
            HomeSection.SetupFieldTitles()
            HomeSection.Row_Rendered()
        End Sub

        ' The photo's type and size, the required fields and the whole-number sorts
        Private Function ValidateForm() As Boolean
            ' Messages are appended to gsFormError, so it is emptied first. The form is valid only
            ' if it is still empty at the end.
            gsFormError = ""
            If Not ew_CheckFileType(HomeSection.Photo.Upload.FileName) Then ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            ' Checks add messages rather than stop, so one post can report a bad file type, an
            ' oversize file and several missing fields together.
            If HomeSection.Photo.Upload.FileSize > 2000000 Then ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", "2000000"))
            For Each fld As cField In {HomeSection.Title_AR, HomeSection.LinkAR, HomeSection.Sort_AR, HomeSection.Sort_EN}
                If ew_Empty(fld.FormValue) Then ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & fld.FldCaption)
            Next
            ' The sort fields are required above and must also be integers here; a sort that is
            ' filled but not an integer adds that field's own FldErrMsg.
            For Each fld As cField In {HomeSection.Sort_AR, HomeSection.Sort_EN}
                If Not ew_CheckInteger(Convert.ToString(fld.FormValue)) Then ew_AddMessage(gsFormError, fld.FldErrMsg)
            Next
            Return ew_Empty(gsFormError)
        End Function

        ' Inserts the row with the adding user and time, and stores the photo under a free name
        Private Function AddRow() As Boolean
            Dim rsnew As New OrderedDictionary()
            For Each fld As cField In FormFields
                ' For an empty value, a boolean field defaults to False and any other field to
                ' DBNull; each field also passes its ReadOnly flag.
                fld.SetDbValue(rsnew, fld.CurrentValue, If(fld.FldType = cField.TypeBoolean, CObj(False), DBNull.Value), fld.ReadOnly)
            Next
            Dim upload As cUpload = HomeSection.Photo.Upload
            ' Photo is DBNull when no file was uploaded. Otherwise the name comes from
            ' ew_UploadFileNameEx for the physical upload path, and the file is later saved under
            ' that same name.
            rsnew("Photo") = If(IsDBNull(upload.Value), DBNull.Value, CObj(ew_UploadFileNameEx(ew_UploadPathEx(True, HomeSection.Photo.UploadPath), upload.FileName)))
            HomeSection.UserID_Add.DbValue = CurrentUserID()
            rsnew("UserID_Add") = HomeSection.UserID_Add.DbValue
            HomeSection.Date_Add.DbValue = ew_CurrentDateTime()
            rsnew("Date_Add") = HomeSection.Date_Add.DbValue
            ' Row_Inserting can stop the insert. Its CancelMessage, if any, is shown and then
            ' cleared so it does not carry over.
            If Not HomeSection.Row_Inserting(Nothing, rsnew) Then
                FailureMessage = If(HomeSection.CancelMessage <> "", HomeSection.CancelMessage, Language.Phrase("InsertCancelled"))
                HomeSection.CancelMessage = ""
                Return False
            End If
            Try
                HomeSection.Insert(rsnew)
                ' The file is saved only after the insert succeeds, under the name stored in the
                ' row; an exception from either returns False with its message.
                If Not IsDBNull(upload.Value) Then upload.SaveToFile(HomeSection.Photo.UploadPath, CStr(rsnew("Photo")), False)
            Catch ex As Exception
                FailureMessage = ex.Message
                Return False
            End Try
            ' The new key is read on the same connection right after the insert, before
            ' Row_Inserted runs.
            HomeSection.HomeSectionID.DbValue = Conn.GetLastInsertId()
            HomeSection.Row_Inserted(Nothing, rsnew)
            Return True
        End Function


        Public Sub Dispose() Implements System.IDisposable.Dispose
            Page_Terminate("")
        End Sub
    End Class
End Class
