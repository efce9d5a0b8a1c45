' The table [dbo].[Users]
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cUsers
        Inherits cTable

        Public Sub New(page As AspNetMakerPage)
            ' Only the base constructor runs here, naming UserID, and this class adds no fields.
            MyBase.New(page, "Users", "Users", "Users", "UserID")
        End Sub
    End Class
End Class
