' The table [dbo].[Company_About]: a company's "about" entries and the applications they show in
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cCompany_About
        Inherits cTable
        Public AboutID, CompanyID, Title_Unused, Sort, Show, ApplicationIDs, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(page As AspNetMakerPage)
            ' The key AboutID is the value that cCompany_AboutDictionary refers to through its own
            ' AboutID field.
            MyBase.New(page, "Company_About", "Company_About", "Company About", "AboutID")
            AboutID = AddField("AboutID", cField.TypeInteger, "About ID")
            CompanyID = AddField("CompanyID", cField.TypeInteger, "Company")
            ' The _Unused suffix stays on both the member and the column string while the label
            ' reads Title; titles in each language sit in cCompany_AboutDictionary.
            Title_Unused = AddField("Title_Unused", cField.TypeString, "Title")
            Sort = AddField("Sort", cField.TypeInteger, "Sort")
            Show = AddField("Show", cField.TypeBoolean, "Show")
            ' ApplicationIDs is typed as a string rather than an integer, so all the applications
            ' of an entry are held as text in this one field.
            ApplicationIDs = AddField("ApplicationIDs", cField.TypeString, "Applications")
            UserID_Add = AddField("UserID_Add", cField.TypeInteger, "Added By")
            Date_Add = AddField("Date_Add", cField.TypeDate, "Date Added")
            UserID_Edit = AddField("UserID_Edit", cField.TypeInteger, "Edited By")
            Date_Edit = AddField("Date_Edit", cField.TypeDate, "Date Edited")
        End Sub
    End Class
End Class
