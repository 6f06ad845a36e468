Namespace Model.Domain
''' <summary>
''' Holds one sales person's login state. The constructor is private, so instances come only from
''' the shared members below. The shared fields keep one current user and one pending override user
''' for the whole process.
''' </summary>
Public Class SalesCode

    ''' <summary>
    ''' Gets the SalesCode column of the matched record; SavePassword later uses it to find that
    ''' record again.
    ''' </summary>
    Public Property bs As String
    Public Property Password As String
    Public Property LoggedIn As Boolean
    Public Property ExpiredPassword As Boolean
    ''' <summary>
    ''' Permission string from the database, passed unchanged to
    ''' Configuration.Permissions.CheckPermission.
    ''' </summary>
    Public Property Permissions As String
    Private Shared mSalesCode As SalesCode
    Private Shared mOverrideSalesCode As SalesCode
    ''' <summary>
    ''' Instance property over a shared field, so every instance reads and writes the same override
    ''' user that OverrideUser fills.
    ''' </summary>
    Public Property OverrideSalesCode As SalesCode
        Get
            Return mOverrideSalesCode
        End Get
        Set(value As SalesCode)
            mOverrideSalesCode = value
        End Set
    End Property
    ''' <summary>
    ''' Set on the current user only by a successful OverrideUser; the next CheckPermissions call
    ''' that needs it clears it.
    ''' </summary>
    Public Property Override As Boolean = False
    ''' <summary>
    ''' Result text left by SavePassword for the caller to show, since that method returns nothing.
    ''' </summary>
    Public Property Message As String

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Grants on this user's own permissions first. Only when those deny does it fall back to a
    ''' pending override, and that override is used once: the flag and the override user are both
    ''' cleared whether or not the override grants the right. OverrideUser must therefore run just
    ''' before the call that needs it.
    ''' </summary>
    Public Function CheckPermissions(ByVal permissonType As Configuration.Permissions.PermissionFor) As Boolean

        'Purpose: Check permissions.

        If Configuration.Permissions.CheckPermission(Me.Permissions, permissonType) Then
            Return True
        Else
            If Me.Override Then
                Me.Override = False
                If Configuration.Permissions.CheckPermission(mOverrideSalesCode.Permissions, permissonType) Then
                    mOverrideSalesCode = Nothing
                    Return True
                Else
                    mOverrideSalesCode = Nothing
                    Return False
                End If
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Creates the shared user lazily on first use and returns the same object afterwards,
    ''' including after LoginUser.
    ''' </summary>
    Public Overloads Shared Function CurrentUser() As SalesCode

        'Purpose: Get user object.

        If mSalesCode Is Nothing Then
            mSalesCode = New SalesCode
        End If
        Return mSalesCode

    End Function

    ''' <summary>
    ''' Copies only the code, password and permission string; LoggedIn and ExpiredPassword keep
    ''' their defaults.
    ''' </summary>
    Private Sub Initialize(ByVal pDBSalesCode As DBSalesCode)

        'Purpose: Move Value.

        With pDBSalesCode
            Me.bs = .SalesCode
            Me.Password = .Password
            Me.Permissions = .Permission
        End With

    End Sub

    ''' <summary>
    ''' Looks up by exact SalesCode only and returns a new, separate object; the shared current user
    ''' is left unchanged.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal psSalesCode As String) As SalesCode

        'Purpose: Load Sales Person.

        Dim oSalesCode As New SalesCode
        Dim lstConditions As New List(Of DBCondition)

        'Add search condition
        Dim oSearchCondition As New DBCondition("SalesCode", "=", psSalesCode, "Where")
        lstConditions.Add(oSearchCondition)

        Dim oDBSalesCode As DBSalesCode
        oDBSalesCode = DBSalesCode.Load(lstConditions)
        oSalesCode.Initialize(oDBSalesCode)

        Return oSalesCode

    End Function

    ''' <summary>
    ''' Fills the shared current user in place, so references already held to it see the new state.
    ''' </summary>
    Public Overloads Shared Function LoginUser(psSalesCode As String, psPassword As String) As SalesCode

        'Purpose: Login a SalesCode.

        mSalesCode = CurrentUser()

        Dim lstConditions As New List(Of DBCondition)
        Dim oSearchCondition As New DBCondition("SalesCode", "=", psSalesCode, "Where")
        lstConditions.Add(oSearchCondition)
        ' The "Or" condition lets the user type either the sales code or its shortcut.
        oSearchCondition = New DBCondition("ShortCut", "=", psSalesCode, "Or")
        lstConditions.Add(oSearchCondition)
        Dim oDBSalesCode As DBSalesCode = DBSalesCode.Load(lstConditions)
        ' The code is stored before the password check, so a failed login still records which
        ' record was matched.
        mSalesCode.bs = oDBSalesCode.SalesCode

        ' Both passwords are trimmed before comparing, and a blank stored SalesCode fails the
        ' check.
        If Trim(oDBSalesCode.Password) = Trim(psPassword) And Trim(oDBSalesCode.SalesCode) > " " Then
            mSalesCode.LoggedIn = True
            mSalesCode.Permissions = oDBSalesCode.Permission
            ' The password counts as expired once ResetDate is before today; SavePassword pushes
            ' that date 90 days ahead.
            If oDBSalesCode.ResetDate < Today Then
                mSalesCode.ExpiredPassword = True
            Else
                mSalesCode.ExpiredPassword = False
            End If
        Else
            'Don't throw an exception.
            mSalesCode.LoggedIn = False
        End If

        Return mSalesCode

    End Function

    ''' <summary>
    ''' Replaces the shared user with an empty one; objects obtained earlier keep their old values.
    ''' </summary>
    Public Overloads Shared Sub Logout()

        'Purpose: Logout Sales Person.

        mSalesCode = New SalesCode

    End Sub

    ''' <summary>
    ''' Always starts a fresh override user and matches on sales code or shortcut, in the same way
    ''' as LoginUser.
    ''' </summary>
    Public Overloads Shared Function OverrideUser(psSalesCode As String, psPassword As String) As SalesCode

        'Purpose: Login an override Salescode.

        mOverrideSalesCode = New SalesCode

        Dim lstConditions As New List(Of DBCondition)
        Dim oSearchCondition As New DBCondition("SalesCode", "=", psSalesCode, "Where")
        lstConditions.Add(oSearchCondition)
        oSearchCondition = New DBCondition("ShortCut", "=", psSalesCode, "Or")
        lstConditions.Add(oSearchCondition)
        Dim oDBSalesCode As DBSalesCode = DBSalesCode.Load(lstConditions)
        mOverrideSalesCode.bs = oDBSalesCode.SalesCode

        ' Unlike LoginUser, the passwords are compared here without trimming.
        If oDBSalesCode.Password = psPassword And Trim(oDBSalesCode.SalesCode) > " " Then
            ' Arms the single-use fallback that CheckPermissions reads on the current user.
            mSalesCode.Override = True
            mOverrideSalesCode.LoggedIn = True
            mOverrideSalesCode.Permissions = oDBSalesCode.Permission
            If oDBSalesCode.ResetDate < Today Then
                mOverrideSalesCode.ExpiredPassword = True
            Else
                mOverrideSalesCode.ExpiredPassword = False
            End If
        Else
            mOverrideSalesCode.LoggedIn = False
        End If

        Return mOverrideSalesCode

    End Function

    ''' <summary>
    ''' Reloads the record by bs, so the object must hold a code from an earlier load or login.
    ''' </summary>
    Public Sub SavePassword(psPassword As String)

        'Purpose: Update a salesperson's password.

        Dim lstConditions As New List(Of DBCondition)
        Dim oSearchCondition As New DBCondition("SalesCode", "=", Me.bs, "Where")
        lstConditions.Add(oSearchCondition)
        Dim oDBSalesCode As DBSalesCode = DBSalesCode.Load(lstConditions)

        With oDBSalesCode
            ' The new password is rejected if it equals any of the four history fields; the result
            ' is reported through Message.
            If psPassword <> .LastFourPwd And psPassword <> .LastThirdPwd And _
                psPassword <> .LastSecondPwd And psPassword <> .LastPwd Then
                ' Shifts the history down one place: the oldest entry is dropped and the current
                ' password becomes LastPwd.
                .LastFourPwd = .LastThirdPwd
                .LastThirdPwd = .LastSecondPwd
                .LastSecondPwd = .LastPwd
                .LastPwd = .Password
                .Password = psPassword
                ' The new expiry is today plus 90 days; a change made on day D expires on D+90.
                .ResetDate = Now().Date.Add(New TimeSpan(90, 0, 0, 0))
                .Save()
                Message = "Password Changed"
            Else
                Message = "You must pick a new password not one of the last four"
            End If
        End With
    End Sub

End Class
End Namespace
