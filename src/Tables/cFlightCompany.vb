' The table [dbo].[FlightCompany]: the airlines
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cFlightCompany
        Inherits cTable
        Public FlightCompanyID, Name_Unsed, Show, Sort As cField

        Public Sub New(page As AspNetMakerPage)
            MyBase.New(page, "FlightCompany", "FlightCompany", "Flight Company", "FlightCompanyID")
            FlightCompanyID = AddField("FlightCompanyID", cField.TypeInteger, "Flight Company ID")
            ' The member and the column string are both spelled Name_Unsed, not Name_Unused as in
            ' the other tables, and the label is Name.
            Name_Unsed = AddField("Name_Unsed", cField.TypeString, "Name")
            ' Show and Sort form the same boolean and integer pair that cUserType declares.
            Show = AddField("Show", cField.TypeBoolean, "Show")
            Sort = AddField("Sort", cField.TypeInteger, "Sort")
        End Sub
    End Class
End Class
