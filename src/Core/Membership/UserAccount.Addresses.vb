Namespace TorriTra.IXNOTRO.Core.Membership

    Partial Public Class UserAccount

        Private _Addresses As Contacts.AddressCollection

        ''' <summary>
        ''' The user's address book, read from the store when first used; MembershipServices.UpdateUser
        ''' saves it with the user.
        ''' </summary>
        Public Property Addresses() As Contacts.AddressCollection
            Get
                If _Addresses Is Nothing Then _Addresses = ContactServices.Addresses.LoadAddressBook(ID)
                Return _Addresses
            End Get
            Set(ByVal value As Contacts.AddressCollection)
                _Addresses = value
            End Set
        End Property

    End Class

End Namespace
