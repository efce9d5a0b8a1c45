' The table [dbo].[Language]
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class czLanguage
        Inherits cTable
        Public LanguageID, LanguageName, LanguageCode, Description, LanguageIcon, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(page As AspNetMakerPage)
            ' Unlike in the other tables, the first two names differ: zLanguage comes first, then
            ' Language, which is the table name in the header comment.
            MyBase.New(page, "zLanguage", "Language", "Language", "LanguageID")
            LanguageID = AddField("LanguageID", cField.TypeInteger, "Language ID")
            LanguageName = AddField("LanguageName", cField.TypeString, "Language Name")
            LanguageCode = AddField("LanguageCode", cField.TypeString, "Language Code")
            Description = AddField("Description", cField.TypeString, "Description")
            ' LanguageIcon is added with AddField as a string, not with AddUploadField as the
            ' photo fields are.
            LanguageIcon = AddField("LanguageIcon", cField.TypeString, "Language Icon")
            ' These four audit fields match the column strings that cCompany uses.
            UserID_Add = AddField("UserID_Add", cField.TypeInteger, "Added By")
            Date_Add = AddField("Date_Add", cField.TypeDate, "Date Added")
            UserID_Edit = AddField("UserID_Edit", cField.TypeInteger, "Edited By")
            Date_Edit = AddField("Date_Edit", cField.TypeDate, "Date Edited")
        End Sub
    End Class
End Class
