' The table [dbo].[CompanyDictionary]: a company's name in each language
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cCompanyDictionary
        Inherits cTable
        Public CompanyDictionaryID, CompanyID, LanguageID, Name As cField

        Public Sub New(page As AspNetMakerPage)
            ' Each row ties a Name to a CompanyID of cCompany and a LanguageID of czLanguage; its
            ' own key field carries only the label ID.
            MyBase.New(page, "CompanyDictionary", "CompanyDictionary", "Company Dictionary", "CompanyDictionaryID")
            CompanyDictionaryID = AddField("CompanyDictionaryID", cField.TypeInteger, "ID")
            CompanyID = AddField("CompanyID", cField.TypeInteger, "Company")
            LanguageID = AddField("LanguageID", cField.TypeInteger, "Language")
            Name = AddField("Name", cField.TypeString, "Name")
        End Sub
    End Class
End Class
