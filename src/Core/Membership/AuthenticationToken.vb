Namespace TorriTra.IXNOTRO.Core.Membership

    ''' <summary>
    ''' What a web service client signs in for and passes with each call: TokenID names a row of
    ''' bvc_AuthenticationToken. The service sets TokenRejected when a call is refused.
    ''' </summary>
    <Serializable()> _
    Public Class AuthenticationToken
        Public Property TokenID As String = String.Empty
        Public Property TokenRejected As Boolean = False
        Public Property UserName As String = String.Empty
        Public Property Expires As DateTime = DateTime.MinValue
    End Class

End Namespace
