Namespace TorriTra.IXNOTRO.Core.Contacts

    ''' <summary>
    ''' A list of addresses, such as a user's address book (UserAccount.Addresses), in the user's
    ''' order.
    ''' </summary>
    <Serializable()> Public Class AddressCollection
        Inherits System.Collections.ObjectModel.Collection(Of Address)
    End Class

End Namespace
