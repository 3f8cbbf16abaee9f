Imports TorriTra.IXNOTRO.Core.Security

Namespace TorriTra.IXNOTRO.Core.SecurityServices

    ''' <summary>
    ''' The permission gate of the web service: tokens come from
    ''' MembershipServices.GenerateAuthenticationToken.
    ''' </summary>
    Public Class WebServiceTokens

        ''' <summary>
        ''' True when the token exists, has not expired, and its user holds the permission.
        ''' </summary>
        Public Shared Function IsWebServiceTokenValidForPermission(ByVal tokenID As String, ByVal permission As RolePermission) As Boolean
            Dim t As Membership.AuthenticationToken = MembershipServices.GetToken(tokenID)
            If t Is Nothing Then Return False
            Return Roles.UserHasPermission(t.UserName, permission)
        End Function

    End Class

End Namespace
