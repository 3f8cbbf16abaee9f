' Stand-in for UPS's online tools (the library BVSoftware.UPS.OnlineTools), written from the store's
' callers: the licence and registration calls of configuration_Shipping_UPS_License.aspx and the
' rate request of ShippingServices.GetRealTimeRate. Nothing is sent anywhere. The licence and
' registration side stands in for UPS's licence server and ALWAYS refuses: it hands out the
' agreement text, but accepts no agreement, issues no licence number and registers no user.

Namespace BVSoftware.UPS.OnlineTools

    ''' <summary>
    ''' A store's request to UPS for a licence to use the online tools, and for a user under that
    ''' licence. GetLicense fetches the agreement to show; AcceptLicense sends it back with the
    ''' contact details and Register asks for a user; the stand-in licence server refuses both, so
    ''' LicenseNumber and SuggestedUsername stay empty and ErrorMessage and ErrorCode say why.
    ''' </summary>
    Public Class Registration

        ''' <summary>The error code of every refusal of the stand-in licence server.</summary>
        Public Const RefusedErrorCode As String = "250000"

        Public Property Name As String = ""
        Public Property Title As String = ""
        Public Property Company As String = ""
        Public Property Address1 As String = ""
        Public Property Address2 As String = ""
        Public Property Address3 As String = ""
        Public Property City As String = ""
        Public Property State As String = ""
        Public Property Zip As String = ""
        Public Property Country As String = ""
        Public Property Phone As String = ""
        Public Property Email As String = ""
        Public Property URL As String = ""
        ''' <summary>"yes" or "no": whether UPS may contact the store.</summary>
        Public Property ContactMe As String = ""
        Public Property AccountNumber As String = ""
        ''' <summary>The agreement text: filled by GetLicense, sent back by AcceptLicense.</summary>
        Public Property License As String = ""
        Public Property Username As String = ""
        Public Property Password As String = ""
        ''' <summary>When True, Register only asks the server for a user name to suggest.</summary>
        Public Property RequestSuggestedUsername As Boolean = False

        Private _LicenseNumber As String = ""
        Private _SuggestedUsername As String = ""
        Private _ErrorMessage As String = ""
        Private _ErrorCode As String = ""

        ''' <summary>The licence number an accepted agreement earns; the stand-in grants none.</summary>
        Public ReadOnly Property LicenseNumber() As String
            Get
                Return _LicenseNumber
            End Get
        End Property

        ''' <summary>The user name the server suggests; the stand-in suggests none.</summary>
        Public ReadOnly Property SuggestedUsername() As String
            Get
                Return _SuggestedUsername
            End Get
        End Property

        ''' <summary>Why the last call failed; empty after a call that succeeded.</summary>
        Public ReadOnly Property ErrorMessage() As String
            Get
                Return _ErrorMessage
            End Get
        End Property

        ''' <summary>The error code of the last failed call; empty after a call that succeeded.</summary>
        Public ReadOnly Property ErrorCode() As String
            Get
                Return _ErrorCode
            End Get
        End Property

        ''' <summary>
        ''' Fetches the licence agreement from the server into License (lines separated by line
        ''' feeds) and returns True.
        ''' </summary>
        Public Function GetLicense(ByVal server As String) As Boolean
            ClearError()
            License = "UPS ONLINE TOOLS LICENSE AGREEMENT (stand-in)" & vbLf & _
                vbLf & _
                "This text comes from a stand-in for the UPS licence server on this machine." & vbLf & _
                "The stand-in shows the agreement so that the licence pages can be walked," & vbLf & _
                "but it accepts no agreement: it issues no licence number and registers no user." & vbLf & _
                "Accepting below therefore ends in a refusal."
            Return True
        End Function

        ''' <summary>
        ''' Sends the agreement back, accepted, with the contact details. The stand-in licence
        ''' server refuses every request: it returns False, LicenseNumber stays empty, and
        ''' ErrorMessage and ErrorCode say that the licence was refused.
        ''' </summary>
        Public Function AcceptLicense(ByVal server As String) As Boolean
            _LicenseNumber = ""
            Refuse("The UPS licence server refused the request: no licence was granted to " & Describe() & ".")
            Return False
        End Function

        ''' <summary>
        ''' Registers Username with Password under the licence (or, with RequestSuggestedUsername,
        ''' asks for a user name to suggest). The stand-in licence server refuses every request: it
        ''' returns False and SuggestedUsername stays empty.
        ''' </summary>
        Public Function Register(ByVal server As String) As Boolean
            _SuggestedUsername = ""
            Refuse("The UPS licence server refused the registration: there is no licence for " & Describe() & ".")
            Return False
        End Function

        Private Function Describe() As String
            Dim who As String = Company
            If who.Length = 0 Then who = Name
            If who.Length = 0 Then who = "this store"
            If AccountNumber.Length > 0 Then who &= " (UPS account " & AccountNumber & ")"
            Return who
        End Function

        Private Sub Refuse(ByVal message As String)
            _ErrorMessage = message
            _ErrorCode = RefusedErrorCode
        End Sub

        Private Sub ClearError()
            _ErrorMessage = ""
            _ErrorCode = ""
        End Sub

    End Class

End Namespace
