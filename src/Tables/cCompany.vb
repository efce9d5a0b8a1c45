' The table [dbo].[Company]: the companies (travel agencies) of the system
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cCompany
        Inherits cTable
        ''' <summary>
        ''' The fields are declared in the same order as the constructor adds them, and each one
        ''' stays Nothing until the constructor assigns it from AddField or AddUploadField.
        ''' </summary>
        Public CompanyID, Name_Unused, CompanyCode, AgentID, CountryID, CityID, CompanyLogo, WebSite, zEmail, SenderEmail, SenderName, BCC, HotLine, Phone, Fax, GoogleMap, CreateDate, Address, BestOffers_OfferActivation, UmrahPrice_OfferActivation, GoogleAnalytics, BookingConditions, FlightDepartueMinDay, BrawserTitle, MetaKeyword, MetaDescription, Photo, Code, Show_The_Travel_System_Website, Special_The_Travel_System_Website, CurrencyID, Views, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(page As AspNetMakerPage)
            ' The last argument, CompanyID, is the same column name that the first AddField call
            ' below uses.
            MyBase.New(page, "Company", "Company", "Company", "CompanyID")
            CompanyID = AddField("CompanyID", cField.TypeInteger, "Company ID")
            ' The member and the column string both keep the _Unused suffix while the label reads
            ' Name; names in each language sit in cCompanyDictionary, which holds a CompanyID and
            ' a LanguageID beside each Name.
            Name_Unused = AddField("Name_Unused", cField.TypeString, "Name")
            CompanyCode = AddField("CompanyCode", cField.TypeString, "Company Code")
            AgentID = AddField("AgentID", cField.TypeInteger, "Agent")
            CountryID = AddField("CountryID", cField.TypeInteger, "Country")
            CityID = AddField("CityID", cField.TypeInteger, "City")
            ' AddUploadField takes no type constant; CompanyLogo and Photo both pass the same
            ' uploads/ folder string, as do the photo fields of cHomeSection and cSiteManagement.
            CompanyLogo = AddUploadField("CompanyLogo", "Company Logo", "uploads/")
            WebSite = AddField("WebSite", cField.TypeString, "Web Site")
            ' Only the member is called zEmail; the column string passed is Email, the same as the
            ' label.
            zEmail = AddField("Email", cField.TypeString, "Email")
            SenderEmail = AddField("SenderEmail", cField.TypeString, "Sender Email")
            SenderName = AddField("SenderName", cField.TypeString, "Sender Name")
            BCC = AddField("BCC", cField.TypeString, "BCC")
            HotLine = AddField("HotLine", cField.TypeString, "Hot Line")
            Phone = AddField("Phone", cField.TypeString, "Phone")
            Fax = AddField("Fax", cField.TypeString, "Fax")
            GoogleMap = AddField("GoogleMap", cField.TypeString, "Google Map")
            ' CreateDate is a separate date field from Date_Add further down, and nothing in this
            ' class ties the two together.
            CreateDate = AddField("CreateDate", cField.TypeDate, "Create Date")
            Address = AddField("Address", cField.TypeString, "Address")
            ' Both activation flags are typed boolean, like the two website flags added later in
            ' this constructor.
            BestOffers_OfferActivation = AddField("BestOffers_OfferActivation", cField.TypeBoolean, "Best Offers Activation")
            UmrahPrice_OfferActivation = AddField("UmrahPrice_OfferActivation", cField.TypeBoolean, "Umrah Price Activation")
            GoogleAnalytics = AddField("GoogleAnalytics", cField.TypeString, "Google Analytics")
            BookingConditions = AddField("BookingConditions", cField.TypeString, "Booking Conditions")
            ' The column string keeps the spelling FlightDepartueMinDay, as the member does, and
            ' only the label is spelled Departure; BrawserTitle below is handled the same way.
            FlightDepartueMinDay = AddField("FlightDepartueMinDay", cField.TypeInteger, "Flight Departure Min Day")
            BrawserTitle = AddField("BrawserTitle", cField.TypeString, "Browser Title")
            MetaKeyword = AddField("MetaKeyword", cField.TypeString, "Meta Keyword")
            MetaDescription = AddField("MetaDescription", cField.TypeString, "Meta Description")
            Photo = AddUploadField("Photo", "Photo", "uploads/")
            Code = AddField("Code", cField.TypeString, "Code")
            Show_The_Travel_System_Website = AddField("Show_The_Travel_System_Website", cField.TypeBoolean, "Show on The Travel System Website")
            Special_The_Travel_System_Website = AddField("Special_The_Travel_System_Website", cField.TypeBoolean, "Special on The Travel System Website")
            CurrencyID = AddField("CurrencyID", cField.TypeInteger, "Currency")
            Views = AddField("Views", cField.TypeInteger, "Views")
            ' These four audit fields, an integer user ID and a date for the add and for the edit,
            ' recur with the same column strings in cCompany_About, cSiteManagement and
            ' czLanguage.
            UserID_Add = AddField("UserID_Add", cField.TypeInteger, "Added By")
            Date_Add = AddField("Date_Add", cField.TypeDate, "Date Added")
            UserID_Edit = AddField("UserID_Edit", cField.TypeInteger, "Edited By")
            Date_Edit = AddField("Date_Edit", cField.TypeDate, "Date Edited")
        End Sub
    End Class
End Class
