Namespace TorriTra.IXNOTRO.Core.Membership

    ''' <summary>
    ''' Why creating, updating or signing in a user failed.
    ''' </summary>
    Public Enum CreateUserStatus
        None = 0
        DuplicateEmail = 1
        DuplicateUserName = 2
        InvalidData = 3
        InvalidEmail = 4
        InvalidPassword = 5
        InvalidUserName = 6
        MissingRequiredField = 7
        UpdateFailed = 8
        UserRejected = 9
    End Enum

    ''' <summary>
    ''' Thrown by MembershipServices; Status tells the pages which case it is, Message is fit to
    ''' show.
    ''' </summary>
    Public Class BVMembershipUserException
        Inherits Exception

        Private _Status As CreateUserStatus

        Public Sub New(ByVal status As CreateUserStatus, ByVal message As String)
            MyBase.New(message)
            _Status = status
        End Sub

        Public ReadOnly Property Status() As CreateUserStatus
            Get
                Return _Status
            End Get
        End Property

    End Class

End Namespace
