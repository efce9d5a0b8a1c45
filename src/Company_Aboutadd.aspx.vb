Imports AspNetMaker9_Travel_System_Centralized

Partial Class Company_Aboutadd
    Inherits EW_PAGE
End Class
