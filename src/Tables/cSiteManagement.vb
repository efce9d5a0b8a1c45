' The table [dbo].[SiteManagement]: the site's titles, captions, meta fields and photo
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cSiteManagement
        Inherits cTable
        ''' <summary>
        ''' Unlike cHomeSection, the paired fields here join the suffix with no underscore, as in
        ''' TitleAR, in the member and the column string alike; only the audit fields use
        ''' underscores.
        ''' </summary>
        Public ID, TitleAR, TitleEN, DescriptionAR, DescriptionEN, Photo, CaptionAR, CaptionEN, URLTitleAR, URLTitleEN, BrowserTitleAR, BrowserTitleEN, MetaKeywordAR, MetaKeywordEN, MetaDescriptionAR, MetaDescriptionEN, SortAR, SortEN, ViewsAR, ViewsEN, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(page As AspNetMakerPage)
            ' The key column is just ID, and the first AddField call uses the same name.
            MyBase.New(page, "SiteManagement", "SiteManagement", "Site Management", "ID")
            ID = AddField("ID", cField.TypeInteger, "ID")
            TitleAR = AddField("TitleAR", cField.TypeString, "Title AR")
            TitleEN = AddField("TitleEN", cField.TypeString, "Title EN")
            DescriptionAR = AddField("DescriptionAR", cField.TypeString, "Description AR")
            DescriptionEN = AddField("DescriptionEN", cField.TypeString, "Description EN")
            ' Photo is the one upload field and, unlike the text fields around it, has no AR and
            ' EN pair.
            Photo = AddUploadField("Photo", "Photo", "uploads/")
            CaptionAR = AddField("CaptionAR", cField.TypeString, "Caption AR")
            CaptionEN = AddField("CaptionEN", cField.TypeString, "Caption EN")
            ' URL titles, browser titles, meta keywords and meta descriptions are each split into
            ' AR and EN string fields, as the titles above are.
            URLTitleAR = AddField("URLTitleAR", cField.TypeString, "URL Title AR")
            URLTitleEN = AddField("URLTitleEN", cField.TypeString, "URL Title EN")
            BrowserTitleAR = AddField("BrowserTitleAR", cField.TypeString, "Browser Title AR")
            BrowserTitleEN = AddField("BrowserTitleEN", cField.TypeString, "Browser Title EN")
            MetaKeywordAR = AddField("MetaKeywordAR", cField.TypeString, "Meta Keyword AR")
            MetaKeywordEN = AddField("MetaKeywordEN", cField.TypeString, "Meta Keyword EN")
            MetaDescriptionAR = AddField("MetaDescriptionAR", cField.TypeString, "Meta Description AR")
            MetaDescriptionEN = AddField("MetaDescriptionEN", cField.TypeString, "Meta Description EN")
            ' Sort and views are integers kept per suffix, so each suffix has its own ordering and
            ' its own count.
            SortAR = AddField("SortAR", cField.TypeInteger, "Sort AR")
            SortEN = AddField("SortEN", cField.TypeInteger, "Sort EN")
            ViewsAR = AddField("ViewsAR", cField.TypeInteger, "Views AR")
            ViewsEN = AddField("ViewsEN", cField.TypeInteger, "Views EN")
            ' These are the same four audit fields as in cCompany, with matching column strings.
            UserID_Add = AddField("UserID_Add", cField.TypeInteger, "Added By")
            Date_Add = AddField("Date_Add", cField.TypeDate, "Date Added")
            UserID_Edit = AddField("UserID_Edit", cField.TypeInteger, "Edited By")
            Date_Edit = AddField("Date_Edit", cField.TypeDate, "Date Edited")
        End Sub
    End Class
End Class
