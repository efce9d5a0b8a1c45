' Sign-in state and the per-table permissions of the signed-in user's level (user type).
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Keeps one table's permission bits for the signed-in user; LoadCurrentUserLevel must run
    ''' before the Can properties are read, and until it does they all return False because
    ''' CurrentUserLevel starts at 0.
    ''' </summary>
    Public Class cAdvancedSecurity
        Public Const AdministratorLevel As Integer = -1
        ''' <summary>
        ''' These are bit flags: a stored permission of 13 (8 + 4 + 1) grants list, edit and add but
        ''' not delete.
        ''' </summary>
        Private Const PermissionAdd As Integer = 1, PermissionDelete As Integer = 2, PermissionEdit As Integer = 4, PermissionList As Integer = 8
        Private ReadOnly Page As AspNetMakerPage
        ''' <summary>
        ''' Holds the bits for the table most recently passed to LoadCurrentUserLevel.
        ''' </summary>
        Private CurrentUserLevel As Integer

        Public Sub New(page As AspNetMakerPage)
            Me.Page = page
        End Sub

        ''' <summary>
        ''' Every key is prefixed with the project name, so "Status" is stored in session under
        ''' EW_PROJECT_NAME &amp; "_Status".
        ''' </summary>
        Private Shared Property SessionValue(name As String) As Object
            Get
                Return ew_Session(EW_PROJECT_NAME & "_" & name)
            End Get
            Set(value As Object)
                ew_Session(EW_PROJECT_NAME & "_" & name) = value
            End Set
        End Property

        Public Function IsLoggedIn() As Boolean
            ' A user counts as signed in only when Status is exactly "login", as ValidateUser sets
            ' it; a missing value converts to an empty string.
            Return Convert.ToString(SessionValue("Status")) = "login"
        End Function

        ' The site keeps no saved logins, so there is nothing to sign in with automatically.
        Public Function AutoLogin() As Boolean
            Return IsLoggedIn()
        End Function

        ' The address asked for, to come back to after signing in
        Public Sub SaveLastUrl()
            SessionValue("LastUrl") = HttpContext.Current.Request.RawUrl
        End Sub

        Public ReadOnly Property LastUrl As String
            Get
                Dim url As String = Convert.ToString(SessionValue("LastUrl"))
                ' With no saved address, the user goes to the user type list.
                Return If(url = "", "UserTypelist.aspx", url)
            End Get
        End Property

        ' Checks the user name and password against [dbo].[Users]; on a match the user is signed in.
        Public Function ValidateUser(userName As String, password As String) As Boolean
            If ew_Empty(userName) OrElse ew_Empty(password) Then Return False
            Dim parameters As New OrderedDictionary()
            parameters("@UserName") = userName.Trim()
            Using dr As SqlDataReader = Page.Conn.GetDataReader("SELECT [UserID], [Password], [UserTypeID], [CompanyID] FROM [dbo].[Users] WHERE [UserName] = @UserName", parameters)
                ' An unknown user name and a wrong password both return False and leave the
                ' session untouched; the user name is trimmed for the lookup, but the password is
                ' compared exactly as given.
                If Not dr.Read() OrElse Convert.ToString(dr("Password")) <> password Then Return False
                SessionValue("Status") = "login"
                SessionValue("UserName") = userName.Trim()
                SessionValue("UserID") = dr("UserID")
                ' The user's type becomes the level that LoadCurrentUserLevel reads, and CompanyID
                ' is stored as ParentUserID.
                SessionValue("UserLevel") = dr("UserTypeID")
                SessionValue("ParentUserID") = dr("CompanyID")
            End Using
            Return True
        End Function

        ' Reads the permissions of the user's level on the table; the administrator level holds all.
        Public Sub LoadCurrentUserLevel(tableName As String)
            ' The reset comes first, so a user who is not signed in, or whose type has no row for
            ' this table, ends with no rights.
            CurrentUserLevel = 0
            If Not IsLoggedIn() Then Return
            Dim level As Integer = Convert.ToInt32(SessionValue("UserLevel"))
            If level = AdministratorLevel Then
                CurrentUserLevel = PermissionAdd Or PermissionDelete Or PermissionEdit Or PermissionList
                Return
            End If
            Dim parameters As New OrderedDictionary()
            parameters("@UserTypeID") = level
            parameters("@TableName") = tableName
            Dim permission As Object = Page.Conn.ExecuteScalar("SELECT [Permission] FROM [dbo].[UserTypePermissions] WHERE [UserTypeID] = @UserTypeID AND [TableName] = @TableName", parameters)
            ' A missing row or a NULL permission leaves the level at 0.
            If permission IsNot Nothing AndAlso Not IsDBNull(permission) Then CurrentUserLevel = Convert.ToInt32(permission)
        End Sub

        Public ReadOnly Property CanAdd As Boolean
            Get
                Return (CurrentUserLevel And PermissionAdd) <> 0
            End Get
        End Property

        Public ReadOnly Property CanDelete As Boolean
            Get
                ' With 13, 13 And 2 is 0, so CanDelete is False, while 13 And 1 is 1, so CanAdd is
                ' True.
                Return (CurrentUserLevel And PermissionDelete) <> 0
            End Get
        End Property

        Public ReadOnly Property CanEdit As Boolean
            Get
                Return (CurrentUserLevel And PermissionEdit) <> 0
            End Get
        End Property

        Public ReadOnly Property CanList As Boolean
            Get
                Return (CurrentUserLevel And PermissionList) <> 0
            End Get
        End Property

        ' The user ID is kept in session from the sign-in.
        Public Sub LoadUserID()
        End Sub

        ' Events
        Public Sub TablePermission_Loading()
        End Sub

        Public Sub TablePermission_Loaded()
        End Sub

        Public Sub UserID_Loading()
        End Sub

        Public Sub UserID_Loaded()
        End Sub
    End Class
End Class
