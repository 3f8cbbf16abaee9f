Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Contacts

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' Postal addresses: checking, copying, comparing and showing them, and the users' address
    ''' books (bvc_UserAddress).
    ''' </summary>
    Public Class Addresses

        ''' <summary>
        ''' True when the address is complete enough to send or bill to: first and last name,
        ''' street, city, postal code and country are all given.
        ''' </summary>
        Public Shared Function Validate(ByRef a As Address) As Boolean
            If a Is Nothing Then Return False
            For Each s As String In New String() {a.FirstName, a.LastName, a.StreetLine1, a.City, a.PostalCode, a.CountryCode}
                If (s & "").Trim().Length = 0 Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Copies every field of the source but its ID into the destination; False when either is
        ''' Nothing.
        ''' </summary>
        Public Shared Function Copy(ByVal sourceAddress As Address, ByVal destinationAddress As Address) As Boolean
            If sourceAddress Is Nothing OrElse destinationAddress Is Nothing Then Return False
            With destinationAddress
                .FirstName = sourceAddress.FirstName
                .MiddleInitial = sourceAddress.MiddleInitial
                .LastName = sourceAddress.LastName
                .CompanyName = sourceAddress.CompanyName
                .StreetLine1 = sourceAddress.StreetLine1
                .StreetLine2 = sourceAddress.StreetLine2
                .City = sourceAddress.City
                .StateName = sourceAddress.StateName
                .StateCode = sourceAddress.StateCode
                .PostalCode = sourceAddress.PostalCode
                .CountryName = sourceAddress.CountryName
                .CountryCode = sourceAddress.CountryCode
                .PhoneNumber = sourceAddress.PhoneNumber
                .FaxNumber = sourceAddress.FaxNumber
                .WebSiteURL = sourceAddress.WebSiteURL
            End With
            Return True
        End Function

        ''' <summary>
        ''' True when the two addresses hold the same fields, their IDs aside; text is compared
        ''' without regard to case or outer spaces.
        ''' </summary>
        Public Shared Function AreAddressesEqual(ByRef a1 As Address, ByRef a2 As Address) As Boolean
            If a1 Is Nothing OrElse a2 Is Nothing Then Return a1 Is a2
            If a1.StateCode <> a2.StateCode Then Return False
            Dim t1() As String = {a1.FirstName, a1.MiddleInitial, a1.LastName, a1.CompanyName, a1.StreetLine1, a1.StreetLine2, a1.City, a1.StateName, a1.PostalCode, a1.CountryCode, a1.PhoneNumber, a1.FaxNumber, a1.WebSiteURL}
            Dim t2() As String = {a2.FirstName, a2.MiddleInitial, a2.LastName, a2.CompanyName, a2.StreetLine1, a2.StreetLine2, a2.City, a2.StateName, a2.PostalCode, a2.CountryCode, a2.PhoneNumber, a2.FaxNumber, a2.WebSiteURL}
            For i As Integer = 0 To t1.Length - 1
                If String.Compare((t1(i) & "").Trim(), (t2(i) & "").Trim(), StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' The address as HTML, one line per part and each part encoded: name, company, street
        ''' lines, "City, State PostalCode", country, phone. Empty parts are left out; Nothing gives
        ''' an empty string.
        ''' </summary>
        Public Shared Function ToHtmlString(ByRef a As Address) As String
            If a Is Nothing Then Return String.Empty
            Dim lines As New System.Collections.Generic.List(Of String)
            lines.Add(JoinParts(" ", a.FirstName, a.MiddleInitial, a.LastName))
            lines.Add((a.CompanyName & "").Trim())
            lines.Add((a.StreetLine1 & "").Trim())
            lines.Add((a.StreetLine2 & "").Trim())
            lines.Add(JoinParts(" ", JoinParts(", ", a.City, a.StateName), a.PostalCode))
            lines.Add((a.CountryName & "").Trim())
            lines.Add((a.PhoneNumber & "").Trim())
            Dim sb As New System.Text.StringBuilder
            For Each line As String In lines
                If line.Length > 0 Then
                    If sb.Length > 0 Then sb.Append("<br>")
                    sb.Append(HttpUtility.HtmlEncode(line))
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The address on one line of plain text, its parts as ToHtmlString has them but without
        ''' the phone, separated by ", ": e.g. "Ada Lovelace, 12 Elm St, Springfield, IL 62701,
        ''' United States". Empty parts are left out; Nothing gives an empty string.
        ''' </summary>
        Public Shared Function ToSummaryString(ByRef a As Address) As String
            If a Is Nothing Then Return String.Empty
            Return JoinParts(", ", JoinParts(" ", a.FirstName, a.MiddleInitial, a.LastName), a.CompanyName, a.StreetLine1, a.StreetLine2, _
                a.City, JoinParts(" ", a.StateName, a.PostalCode), a.CountryName)
        End Function

        Private Shared Function JoinParts(ByVal separator As String, ByVal ParamArray parts() As String) As String
            Dim kept As New System.Collections.Generic.List(Of String)
            For Each p As String In parts
                If (p & "").Trim().Length > 0 Then kept.Add((p & "").Trim())
            Next
            Return String.Join(separator, kept.ToArray())
        End Function

        ''' <summary>
        ''' The address book of the user with the ID, in the user's order; empty for ID 0.
        ''' </summary>
        Friend Shared Function LoadAddressBook(ByVal userID As Integer) As AddressCollection
            Dim book As New AddressCollection
            If userID = 0 Then Return book
            For Each r As DataRow In Db.GetTable("SELECT ID, " & ContactRecords.AddressColumns & " FROM bvc_UserAddress WHERE UserID = @p0 ORDER BY SortOrder, ID", userID).Rows
                book.Add(ContactRecords.ReadAddress(r))
            Next
            Return book
        End Function

        ''' <summary>
        ''' Stores the user's address book as it stands, in its order, in place of the saved one.
        ''' </summary>
        Friend Shared Sub SaveAddressBook(ByVal user As Membership.UserAccount)
            If user Is Nothing OrElse user.ID = 0 Then Exit Sub
            Dim book As AddressCollection = user.Addresses
            Db.Execute("DELETE FROM bvc_UserAddress WHERE UserID = @p0", user.ID)
            For i As Integer = 0 To book.Count - 1
                Dim a As Address = book(i)
                a.ID = Db.Insert("INSERT INTO bvc_UserAddress (UserID, SortOrder, FirstName, MiddleInitial, LastName, CompanyName, StreetLine1, StreetLine2, City, StateName, StateCode, PostalCode, CountryName, CountryCode, PhoneNumber, FaxNumber, WebSiteURL) " & _
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16)", _
                    user.ID, i, a.FirstName & "", a.MiddleInitial & "", a.LastName & "", a.CompanyName & "", a.StreetLine1 & "", a.StreetLine2 & "", a.City & "", a.StateName & "", a.StateCode, a.PostalCode & "", a.CountryName & "", a.CountryCode & "", a.PhoneNumber & "", a.FaxNumber & "", a.WebSiteURL & "")
            Next
        End Sub

    End Class

End Namespace
