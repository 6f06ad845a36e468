Imports Xunit
Imports CAP
Imports CAP.Model.Domain
Imports P = CAP.Configuration.Permissions.PermissionFor

Public Class SalesCodeTests
    Implements IDisposable

    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    ' The seed's salesperson is the one the other tests sell as.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a new instance for every test and disposes it afterwards, so this login
        ' runs after each test in the class and undoes whatever user a test left logged in.
        SalesCode.LoginUser("01", "1234")
    End Sub

    ' A salesperson as CAP stores one; only the character ChrW(2) grants the permission at its position.
    Friend Shared Sub Salesperson(code As String, shortCut As String, password As String, ParamArray granted As P())
        ' The 200 'N' characters grant nothing. Each granted PermissionFor value is used directly
        ' as a character index, so every value passed must be below 200.
        Dim perms As Char() = New String("N"c, 200).ToCharArray()
        For Each g In granted
            perms(g) = ChrW(2)
        Next
        Call New DBSalesCode With {.SalesCode = code, .Store = 1, .ShortCut = shortCut, .Password = password, .Permission = New String(perms)}.Save()
    End Sub

    <Fact>
    Public Sub LoginTakesTheRightPasswordAndRefusesAWrongOne()
        ' The first login below uses the code and the second uses the short cut. So LoginUser is
        ' expected to accept either, as long as the password matches.
        Salesperson("91", "NB", "pw1", P.Sell_Void)
        Assert.False(SalesCode.LoginUser("91", "pw2").LoggedIn)
        Dim user As SalesCode = SalesCode.LoginUser("NB", "pw1")
        Assert.True(user.LoggedIn)
        Assert.Same(user, SalesCode.CurrentUser)
        ' Trim is applied so that padding in the stored value does not affect the comparison.
        Assert.Equal("91", Trim(user.bs))
        Assert.False(user.ExpiredPassword)
        Assert.True(user.CheckPermissions(P.Sell_Void))
        Assert.False(user.CheckPermissions(P.Sell_Cancel))
        SalesCode.Logout()
        ' After Logout, CurrentUser is still an object, just not logged in, so it can be read
        ' without a null check.
        Assert.False(SalesCode.CurrentUser.LoggedIn)
    End Sub

    <Fact>
    Public Sub AnOverrideGrantsItsPermissionOnce()
        Salesperson("92", "OC", "pw1")
        Salesperson("94", "MG", "boss", P.Sell_Cancel)
        Dim user As SalesCode = SalesCode.LoginUser("92", "pw1")
        ' A failed override must grant nothing. The check on the next line proves Sell_Cancel is
        ' still refused.
        Assert.False(SalesCode.OverrideUser("94", "wrong").LoggedIn)
        Assert.False(user.CheckPermissions(P.Sell_Cancel))
        Assert.True(SalesCode.OverrideUser("94", "boss").LoggedIn)
        ' A good override lends the overriding user's Sell_Cancel to the logged-in user for one
        ' check only. The very next identical check is refused again.
        Assert.True(user.CheckPermissions(P.Sell_Cancel))
        Assert.False(user.CheckPermissions(P.Sell_Cancel))
    End Sub

    <Fact>
    Public Sub SavePasswordRefusesOneOfTheLastFour()
        Salesperson("93", "PW", "pw1")
        Dim user As SalesCode = SalesCode.LoginUser("93", "pw1")
        user.SavePassword("pw2")
        Assert.Equal("Password Changed", user.Message)
        Dim row = DBSalesCode.Load(New List(Of DBCondition) From {New DBCondition("SalesCode", "=", "93", "Where")})
        ' Changing a password stores a reset date 90 days ahead. Date drops any time part before
        ' comparing.
        Assert.Equal(Today.AddDays(90), row.ResetDate.Date)
        ' Going back to pw1, which is among the recent passwords, is refused with a message. The
        ' logins below confirm that the stored password stays pw2.
        user.SavePassword("pw1")
        Assert.Equal("You must pick a new password not one of the last four", user.Message)
        Assert.False(SalesCode.LoginUser("93", "pw1").LoggedIn)
        Assert.True(SalesCode.LoginUser("93", "pw2").LoggedIn)
    End Sub
End Class
