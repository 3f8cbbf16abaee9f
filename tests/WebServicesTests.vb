Imports System.Xml

''' <summary>
''' The SOAP services as a client uses them: service descriptions, tokens, the web farm service and
''' the security group, over HTTP against the running store.
''' </summary>
Public Class WebServicesTests

    <Fact>
    Public Sub BothServicesDescribeThemselves()
        ' Asks each endpoint for its description with ?WSDL. The main service names its operations
        ' with a group prefix, while the farm service uses bare names.
        Dim main As String = New Browser().Get(Soap.Service & "?WSDL")
        Assert.Contains("wsdl:definitions", main)
        Assert.Contains("MembershipServices_Login", main)
        Assert.Contains("SecurityServices_CreateRole", main)
        Dim farm As String = New Browser().Get(Soap.FarmService & "?WSDL")
        Assert.Contains("GetOrderNumber", farm)
        Assert.Contains("ReloadWebAppSettings", farm)
    End Sub

    <Fact>
    Public Sub OnlyAValidTokenIsAccepted()
        Dim token As String = Soap.Login()
        Assert.NotEqual("", token)
        Assert.Equal("", Soap.Login(password:="wrong"))

        ' Passes the token twice, once as the call's own token and once as the tokenID argument.
        ' Below, a random GUID is the call's token, which makes the answer false and rejected.
        Dim answer As XmlDocument = Soap.Call("MembershipServices_IsTokenValid", token, "tokenID", token)
        Assert.Equal("true", Soap.Result(answer, "MembershipServices_IsTokenValid"))
        Assert.False(Soap.TokenRejected(answer))

        answer = Soap.Call("MembershipServices_IsTokenValid", Guid.NewGuid.ToString, "tokenID", token)
        Assert.Equal("false", Soap.Result(answer, "MembershipServices_IsTokenValid"))
        Assert.True(Soap.TokenRejected(answer))

        ' An expired token is refused like a forged one.
        TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_AuthenticationToken SET Expires = @p1 WHERE TokenID = @p0", token, DateTime.Now.AddMinutes(-1))
        Assert.True(Soap.TokenRejected(Soap.Call("MembershipServices_IsTokenValid", token, "tokenID", token)))
    End Sub

    <Fact>
    Public Sub WebFarmHandsOutIncreasingOrderNumbersAndReloadsSettings()
        Dim original As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'LastOrderNumber'")
        Try
            ' Logs in afresh for each number. Each number must exceed the stored LastOrderNumber
            ' and the previous number.
            Dim first As Integer = FarmOrderNumber()
            Assert.True(first > CInt(original))
            Assert.True(FarmOrderNumber() > first)

            ' Without a signed-in token the farm hands out nothing.
            Dim refused As XmlDocument = Soap.Post(Soap.FarmService, Soap.FarmNs, "GetOrderNumber", "token", FarmToken(Guid.NewGuid.ToString))
            Assert.True(Soap.TokenRejected(refused))
            Assert.Equal("-1", Soap.Result(refused, "GetOrderNumber"))

            ' A value written straight to the database counts only after the reload.
            SetLastOrderNumber(CInt(original) + 100000)
            Assert.True(FarmOrderNumber() > CInt(original) + 100000)
        Finally
            SetLastOrderNumber(CInt(original))
        End Try
    End Sub

    <Fact>
    Public Sub SecurityGroupReadsAndWritesRoles()
        Dim token As String = Soap.Login()
        Dim roles As XmlDocument = Soap.Call("SecurityServices_GetRolesForUser", token, "userName", "admin@store.example")
        Assert.Contains("Administrators", Soap.Result(roles, "SecurityServices_GetRolesForUser"))

        Const role As String = "Soap test role"
        Try
            ' Creates the role, gives it CatalogFull and expects exactly that permission back.
            ' Finally deletes the role even if an assert failed, and the SQL count afterwards
            ' confirms that no row is left.
            Assert.Equal("true", Soap.Result(Soap.Call("SecurityServices_CreateRole", token, "roleName", role), "SecurityServices_CreateRole"))
            Soap.Call("SecurityServices_AddPermissionToRole", token, "permission", "CatalogFull", "roleName", role)
            Assert.Equal("CatalogFull", Soap.Result(Soap.Call("SecurityServices_GetRolePermissions", token, "roleName", role), "SecurityServices_GetRolePermissions"))
        Finally
            Assert.Equal("true", Soap.Result(Soap.Call("SecurityServices_DeleteRole", token, "roleName", role), "SecurityServices_DeleteRole"))
        End Try
        Assert.Equal("0", TestSite.Scalar(TestSite.StoreConnection, "SELECT COUNT(*) FROM bvc_Role WHERE RoleName = 'Soap test role'"))
    End Sub

    Private Shared Function FarmOrderNumber() As Integer
        Return CInt(Soap.Result(Soap.Post(Soap.FarmService, Soap.FarmNs, "GetOrderNumber", "token", FarmToken(Soap.Login())), "GetOrderNumber"))
    End Function

    ''' <summary>
    ''' Wraps the ID in a TokenID element, the form in which the farm's token parameter is posted.
    ''' </summary>
    Private Shared Function FarmToken(ByVal tokenID As String) As Soap.Raw
        Return New Soap.Raw("<TokenID>" & tokenID & "</TokenID>")
    End Function

    Private Shared Sub SetLastOrderNumber(ByVal number As Integer)
        ' Stores the number as text in the settings table, then calls ReloadWebAppSettings. The
        ' site only uses the new value after that reload.
        TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_WebAppSetting SET SettingValue = @p0 WHERE SettingName = 'LastOrderNumber'", number.ToString)
        Soap.Post(Soap.FarmService, Soap.FarmNs, "ReloadWebAppSettings", "token", FarmToken(Soap.Login()))
    End Sub

End Class
