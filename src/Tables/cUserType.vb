' The table [dbo].[UserType]: the user levels
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cUserType
        Inherits cTable
        Public UserTypeID, UserTypeName, Sort, Show As cField

        Public Sub New(page As AspNetMakerPage)
            ' UserTypeID is both the key named to the base constructor and the first field added;
            ' Sort and Show follow the same integer and boolean pattern as cFlightCompany.
            MyBase.New(page, "UserType", "UserType", "User Type", "UserTypeID")
            UserTypeID = AddField("UserTypeID", cField.TypeInteger, "User Type ID")
            UserTypeName = AddField("UserTypeName", cField.TypeString, "User Type Name")
            Sort = AddField("Sort", cField.TypeInteger, "Sort")
            Show = AddField("Show", cField.TypeBoolean, "Show")
        End Sub
    End Class
End Class
