' The table [dbo].[HomeSection]: the sections of the home page
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cHomeSection
        Inherits cTable
        ''' <summary>
        ''' Most fields come in pairs with AR and EN suffixes; only the add audit pair is declared,
        ''' with no UserID_Edit or Date_Edit as cCompany has.
        ''' </summary>
        Public HomeSectionID, Position, Title_AR, Title_EN, Photo, Caption_AR, Caption_EN, Description_AR, Description_EN, LinkAR, LinkEN, BootStrapIcon, Sort_AR, Sort_EN, Show_AR, Show_EN, Special_AR, Special_EN, UserID_Add, Date_Add As cField

        Public Sub New(page As AspNetMakerPage)
            MyBase.New(page, "HomeSection", "HomeSection", "Home Section", "HomeSectionID")
            HomeSectionID = AddField("HomeSectionID", cField.TypeInteger, "Home Section ID")
            ' Position is a string field, not an integer, so nothing in this class limits its
            ' values.
            Position = AddField("Position", cField.TypeString, "Position")
            Title_AR = AddField("Title_AR", cField.TypeString, "Title AR")
            Title_EN = AddField("Title_EN", cField.TypeString, "Title EN")
            ' This is the one upload field, and it uses the same uploads/ string as the photo
            ' fields of the other tables.
            Photo = AddUploadField("Photo", "Photo", "uploads/")
            Caption_AR = AddField("Caption_AR", cField.TypeString, "Caption AR")
            Caption_EN = AddField("Caption_EN", cField.TypeString, "Caption EN")
            Description_AR = AddField("Description_AR", cField.TypeString, "Description AR")
            Description_EN = AddField("Description_EN", cField.TypeString, "Description EN")
            ' LinkAR and LinkEN drop the underscore that the other AR and EN pairs here use, in
            ' both the member and the column string.
            LinkAR = AddField("LinkAR", cField.TypeString, "Link AR")
            LinkEN = AddField("LinkEN", cField.TypeString, "Link EN")
            ' The member and the column are both BootStrapIcon; only the label is shortened to
            ' Icon.
            BootStrapIcon = AddField("BootStrapIcon", cField.TypeString, "Icon")
            Sort_AR = AddField("Sort_AR", cField.TypeInteger, "Sort AR")
            Sort_EN = AddField("Sort_EN", cField.TypeInteger, "Sort EN")
            Show_AR = AddField("Show_AR", cField.TypeBoolean, "Show AR")
            Show_EN = AddField("Show_EN", cField.TypeBoolean, "Show EN")
            ' Sort, Show and Special are each kept per suffix, so a section can be ordered, shown
            ' or marked differently for AR and for EN.
            Special_AR = AddField("Special_AR", cField.TypeBoolean, "Special AR")
            Special_EN = AddField("Special_EN", cField.TypeBoolean, "Special EN")
            UserID_Add = AddField("UserID_Add", cField.TypeInteger, "Added By")
            Date_Add = AddField("Date_Add", cField.TypeDate, "Date Added")
        End Sub
    End Class
End Class
