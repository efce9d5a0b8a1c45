' The table [dbo].[Company_AboutDictionary]: an "about" entry's title and text in each language
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cCompany_AboutDictionary
        Inherits cTable
        Public AboutDictionaryID, AboutID, LanguageID, Title, Description As cField

        Public Sub New(page As AspNetMakerPage)
            ' Each row gives a Title and a Description to an AboutID of cCompany_About in a
            ' LanguageID of czLanguage; its own key carries only the label ID.
            MyBase.New(page, "Company_AboutDictionary", "Company_AboutDictionary", "Company About Dictionary", "AboutDictionaryID")
            AboutDictionaryID = AddField("AboutDictionaryID", cField.TypeInteger, "ID")
            AboutID = AddField("AboutID", cField.TypeInteger, "About")
            LanguageID = AddField("LanguageID", cField.TypeInteger, "Language")
            Title = AddField("Title", cField.TypeString, "Title")
            ' Description is a plain string field, typed the same way as Title.
            Description = AddField("Description", cField.TypeString, "Description")
        End Sub
    End Class
End Class
