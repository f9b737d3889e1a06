' Jobs 13 and 14: sign-in and session times, user management.
Public Class UserTests

    <Fact>
    Public Sub AuthenticatesAUserForADatabase()
        ' The user is matched by name and password, and only through access rows for the given DB
        ' prefix.
        Assert.Equal("SELECT UD.Access_To, U.User_NId, U.isAdmin  FROM [User] U , User_access UD  WHERE UD.User_NId = U.User_NId AND UD.DB_Prefix = 'UT' AND U.User_Name = 'ann' AND U.User_PWD = 'pw'",
                     NewQueries().User_Authenticate("ann", "pw", "UT"))
    End Sub

    <Fact>
    Public Sub AddsAnAdministrator()
        ' True is stored as 1 in isAdmin.
        Assert.Equal("INSERT INTO [User](User_Name,User_PWD,isAdmin)  VALUES('ann','pw',1)", NewQueries().UserMgmt_AddUser("ann", "pw", True))
    End Sub

End Class
