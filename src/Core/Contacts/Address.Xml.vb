Namespace TorriTra.IXNOTRO.Core.Contacts

    ''' <summary>
    ''' An address as XML, the form the order manager's lists carry it in: an &lt;Address&gt;
    ''' element holding one element per field, named after the property.
    ''' </summary>
    Partial Public Class Address

        ''' <summary>
        ''' The address as XML: &lt;Address&gt;&lt;ID&gt;..&lt;/ID&gt;&lt;FirstName&gt;..&lt;/FirstName&gt;...&lt;/Address&gt;.
        ''' </summary>
        Public Function ToXml() As String
            Dim doc As New System.Xml.XmlDocument
            Dim root As System.Xml.XmlElement = doc.CreateElement("Address")
            doc.AppendChild(root)
            AddField(root, "ID", CStr(ID))
            AddField(root, "FirstName", FirstName)
            AddField(root, "MiddleInitial", MiddleInitial)
            AddField(root, "LastName", LastName)
            AddField(root, "CompanyName", CompanyName)
            AddField(root, "StreetLine1", StreetLine1)
            AddField(root, "StreetLine2", StreetLine2)
            AddField(root, "City", City)
            AddField(root, "StateName", StateName)
            AddField(root, "StateCode", CStr(StateCode))
            AddField(root, "PostalCode", PostalCode)
            AddField(root, "CountryName", CountryName)
            AddField(root, "CountryCode", CountryCode)
            AddField(root, "PhoneNumber", PhoneNumber)
            AddField(root, "FaxNumber", FaxNumber)
            AddField(root, "WebSiteURL", WebSiteURL)
            Return doc.OuterXml
        End Function

        Private Shared Sub AddField(ByVal root As System.Xml.XmlElement, ByVal name As String, ByVal value As String)
            Dim el As System.Xml.XmlElement = root.OwnerDocument.CreateElement(name)
            el.InnerText = value & ""
            root.AppendChild(el)
        End Sub

        ''' <summary>
        ''' Sets the address from XML in the form ToXml writes; fields the XML leaves out keep
        ''' their values. False, the address unchanged, when the text is not such XML.
        ''' </summary>
        Public Function FromXml(ByVal xml As String) As Boolean
            Dim doc As New System.Xml.XmlDocument
            Try
                doc.LoadXml(xml & "")
            Catch ex As System.Xml.XmlException
                Return False
            End Try
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "Address" Then Return False
            For Each el As System.Xml.XmlNode In doc.DocumentElement.ChildNodes
                Dim v As String = el.InnerText
                Select Case el.Name
                    Case "ID" : ID = CInt(Val(v))
                    Case "FirstName" : FirstName = v
                    Case "MiddleInitial" : MiddleInitial = v
                    Case "LastName" : LastName = v
                    Case "CompanyName" : CompanyName = v
                    Case "StreetLine1" : StreetLine1 = v
                    Case "StreetLine2" : StreetLine2 = v
                    Case "City" : City = v
                    Case "StateName" : StateName = v
                    Case "StateCode" : StateCode = CInt(Val(v))
                    Case "PostalCode" : PostalCode = v
                    Case "CountryName" : CountryName = v
                    Case "CountryCode" : CountryCode = v
                    Case "PhoneNumber" : PhoneNumber = v
                    Case "FaxNumber" : FaxNumber = v
                    Case "WebSiteURL" : WebSiteURL = v
                End Select
            Next
            Return True
        End Function

    End Class

End Namespace
