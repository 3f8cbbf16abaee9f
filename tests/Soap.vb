Imports System.Net
Imports System.Xml

''' <summary>
''' A tiny SOAP 1.1 client for the store's web services: posts one method's envelope with named
''' parameters and returns the response envelope (a fault too) as an XmlDocument.
''' </summary>
Public Class Soap

    ''' <summary>The store's main service, relative to Browser.Root.</summary>
    Public Const Service As String = "WebServices2.asmx"
    ''' <summary>XML namespace of WebServices2 (its WebService attribute).</summary>
    Public Const Ns As String = "http://www.storevendor.example/bvc2004/schemas/2004/11/01/WebServices2"
    ''' <summary>The web farm service, relative to Browser.Root.</summary>
    Public Const FarmService As String = "WebFarmServices.asmx"
    ''' <summary>XML namespace of WebFarmServices.</summary>
    Public Const FarmNs As String = "http://store.example/schemas/2005/03/22/WebFarmServices"

    ''' <summary>Wraps XML written as is into a parameter (an object such as an Address: its child elements).</summary>
    Public Class Raw
        Public ReadOnly Xml As String
        Public Sub New(ByVal xml As String)
            Me.Xml = xml
        End Sub
    End Class

    ''' <summary>
    ''' Calls a WebServices2 method with the token ID (Nothing: no token element) and name/value
    ''' pairs; an array value becomes one child per item, named after its type (string, int, RolePermission).
    ''' </summary>
    Public Shared Function [Call](ByVal method As String, ByVal tokenID As String, ByVal ParamArray nameValues() As Object) As XmlDocument
        Dim args As New List(Of Object)
        If tokenID IsNot Nothing Then
            args.Add("token")
            args.Add(New Raw("<TokenID>" & Esc(tokenID) & "</TokenID><TokenRejected>false</TokenRejected>"))
        End If
        args.AddRange(nameValues)
        Return Post(Service, Ns, method, args.ToArray)
    End Function

    ''' <summary>Posts a method's envelope to a service (path under Browser.Root) of the namespace.</summary>
    Public Shared Function Post(ByVal service As String, ByVal ns As String, ByVal method As String, ByVal ParamArray nameValues() As Object) As XmlDocument
        Dim body As New System.Text.StringBuilder
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            body.Append("<" & CStr(nameValues(i)) & ">" & ToXml(nameValues(i + 1)) & "</" & CStr(nameValues(i)) & ">")
        Next
        Dim envelope As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            "<" & method & " xmlns=""" & ns & """>" & body.ToString & "</" & method & "></soap:Body></soap:Envelope>"
        Dim client As New WebClient
        client.Encoding = System.Text.Encoding.UTF8
        client.Headers("Content-Type") = "text/xml; charset=utf-8"
        client.Headers("SOAPAction") = """" & ns & "/" & method & """"
        Dim text As String
        Try
            text = client.UploadString(Browser.Root & service, envelope)
        Catch ex As WebException When ex.Response IsNot Nothing
            ' A SOAP fault comes back with status 500: its envelope is still the answer.
            text = New IO.StreamReader(ex.Response.GetResponseStream).ReadToEnd
        End Try
        Dim doc As New XmlDocument
        doc.LoadXml(text)
        Return doc
    End Function

    ''' <summary>Text of the first element of that local name in the response (MethodResult, TokenRejected, faultstring...), or Nothing.</summary>
    Public Shared Function Value(ByVal doc As XmlDocument, ByVal localName As String) As String
        Dim n As XmlNode = doc.SelectSingleNode("//*[local-name()='" & localName & "']")
        Return If(n Is Nothing, Nothing, n.InnerText)
    End Function

    ''' <summary>The method's return value as text (the &lt;MethodResult&gt; element), or Nothing.</summary>
    Public Shared Function Result(ByVal doc As XmlDocument, ByVal method As String) As String
        Return Value(doc, method & "Result")
    End Function

    ''' <summary>True when the response's token came back with TokenRejected set.</summary>
    Public Shared Function TokenRejected(ByVal doc As XmlDocument) As Boolean
        Dim n As XmlNode = doc.SelectSingleNode("//*[local-name()='token']/*[local-name()='TokenRejected']")
        Return n IsNot Nothing AndAlso n.InnerText = "true"
    End Function

    ''' <summary>Signs in through MembershipServices_Login; the token ID, or "" when refused.</summary>
    Public Shared Function Login(Optional ByVal userName As String = "admin@store.example", Optional ByVal password As String = "password") As String
        Dim doc As XmlDocument = [Call]("MembershipServices_Login", Nothing, "username", userName, "password", password)
        Dim n As XmlNode = doc.SelectSingleNode("//*[local-name()='MembershipServices_LoginResult']/*[local-name()='TokenID']")
        Return If(n Is Nothing, "", n.InnerText)
    End Function

    Private Shared Function ToXml(ByVal v As Object) As String
        If v Is Nothing Then Return ""
        If TypeOf v Is Raw Then Return CType(v, Raw).Xml
        If TypeOf v Is Boolean Then Return XmlConvert.ToString(CBool(v))
        If TypeOf v Is DateTime Then Return XmlConvert.ToString(CDate(v), XmlDateTimeSerializationMode.RoundtripKind)
        If TypeOf v Is Decimal OrElse TypeOf v Is Double Then Return XmlConvert.ToString(CDec(v))
        If TypeOf v Is Array AndAlso Not TypeOf v Is String Then
            Dim s As New System.Text.StringBuilder
            For Each item As Object In CType(v, Array)
                Dim name As String = If(TypeOf item Is String, "string", If(TypeOf item Is Integer, "int", item.GetType.Name))
                s.Append("<" & name & ">" & ToXml(item) & "</" & name & ">")
            Next
            Return s.ToString
        End If
        Return Esc(v.ToString)
    End Function

    Private Shared Function Esc(ByVal s As String) As String
        Return System.Security.SecurityElement.Escape(s)
    End Function

End Class
