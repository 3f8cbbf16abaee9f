Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the running store over HTTP as a user's browser would: keeps cookies, follows
''' redirects, and posts a page's form back with its hidden fields and the clicked button.
''' </summary>
Public Class Browser

    Public Shared ReadOnly Root As String = If(Environment.GetEnvironmentVariable("STORE_URL"), "http://127.0.0.1:8080/")
    Private ReadOnly _cookies As New CookieContainer
    Public Property Html As String = ""
    Public Property Url As String = ""
    ''' <summary>
    ''' When False, a redirect is not followed and Url holds its target.
    ''' </summary>
    Public Property FollowRedirects As Boolean = True

    Public Function [Get](ByVal path As String) As String
        Return Send(New Uri(New Uri(Root), path).ToString, Nothing)
    End Function

    ''' <summary>
    ''' Posts the current page's form: its hidden fields and inputs, then the given fields (Nothing
    ''' leaves one out, as an unticked box), then the clicked button (an image button sends its .x/.y pair).
    ''' </summary>
    Public Function Post(ByVal button As String, ByVal ParamArray fields() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name As String = Attr(m.Value, "name"), type As String = If(Attr(m.Value, "type"), "text").ToLower
            If name Is Nothing OrElse type = "submit" OrElse type = "image" OrElse type = "button" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.ToLower.Contains("checked") Then Continue For
            form(name) = WebUtility.HtmlDecode(If(Attr(m.Value, "value"), If(type = "checkbox", "on", "")))
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim sel As Match = Regex.Match(m.Groups(2).Value, "<option[^>]*selected[^>]*value=""([^""]*)""|<option[^>]*value=""([^""]*)""[^>]*selected", RegexOptions.IgnoreCase)
            Dim first As Match = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""", RegexOptions.IgnoreCase)
            ' A list box with nothing selected sends nothing; a drop-down sends its first option.
            If sel.Success Then
                form(m.Groups(1).Value) = WebUtility.HtmlDecode(sel.Groups(1).Value & sel.Groups(2).Value)
            ElseIf first.Success AndAlso Not Regex.IsMatch(m.Value, "^<select[^>]*\b(size|multiple)=", RegexOptions.IgnoreCase) Then
                form(m.Groups(1).Value) = WebUtility.HtmlDecode(first.Groups(1).Value)
            End If
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' A browser drops the line break that follows the opening tag.
            form(m.Groups(1).Value) = Regex.Replace(WebUtility.HtmlDecode(m.Groups(2).Value), "^\r?\n", "")
        Next
        For i As Integer = 0 To fields.Length - 2 Step 2
            If fields(i + 1) Is Nothing Then form.Remove(FieldName(fields(i))) Else form(FieldName(fields(i))) = fields(i + 1)
        Next
        If button IsNot Nothing Then
            Dim tag As Match = Regex.Match(Html, "<input[^>]*name=""([^""]*" & Regex.Escape(button) & ")""[^>]*>", RegexOptions.IgnoreCase)
            Dim name As String = tag.Groups(1).Value
            If If(Attr(tag.Value, "type"), "").ToLower = "image" Then
                form(name & ".x") = "1" : form(name & ".y") = "1"
            Else
                form(name) = If(Attr(tag.Value, "value"), "")
            End If
        End If
        Dim body As New System.Text.StringBuilder
        If _upload IsNot Nothing Then
            ' multipart/form-data: each field, then the file, as a browser sends a form with a file input.
            For Each kv As KeyValuePair(Of String, String) In form
                body.Append("--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""" & kv.Key & """" & vbCrLf & vbCrLf & kv.Value & vbCrLf)
            Next
            body.Append("--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""" & FieldName(_upload(0)) & """; filename=""" & _upload(1) & """" & vbCrLf)
            body.Append("Content-Type: application/octet-stream" & vbCrLf & vbCrLf & _upload(2) & vbCrLf & "--" & Boundary & "--" & vbCrLf)
        Else
            For Each kv As KeyValuePair(Of String, String) In form
                body.Append(If(body.Length > 0, "&", "")).Append(Uri.EscapeDataString(kv.Key)).Append("=").Append(Uri.EscapeDataString(kv.Value))
            Next
        End If
        Dim action As String = WebUtility.HtmlDecode(If(Attr(Regex.Match(Html, "<form[^>]*>", RegexOptions.IgnoreCase).Value, "action"), Url))
        Return Send(New Uri(New Uri(Url), action).ToString, body.ToString)
    End Function

    Private Const Boundary As String = "----TestFormBoundary7d93b2"
    Private _upload() As String = Nothing

    ''' <summary>
    ''' Posts the form as Post does, with a file (its name and text content) in the given file input.
    ''' </summary>
    Public Function PostFile(ByVal button As String, ByVal fileInput As String, ByVal fileName As String, ByVal content As String, ByVal ParamArray fields() As String) As String
        _upload = New String() {fileInput, fileName, content}
        Try
            Return Post(button, fields)
        Finally
            _upload = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The full name of the input whose name ends with the given control ID.
    ''' </summary>
    Public Function FieldName(ByVal id As String) As String
        Dim m As Match = Regex.Match(Html, "name=""([^""]*\b" & Regex.Escape(id) & ")""", RegexOptions.IgnoreCase)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), id)
    End Function

    Private Function Send(ByVal target As String, ByVal body As String) As String
        Dim req As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
        req.CookieContainer = _cookies
        ' Redirects are followed here, each as a new GET (Mono's own following of a POST's redirect
        ' now and then upsets mod_mono's reading of the next request's body).
        req.AllowAutoRedirect = False
        req.Timeout = 120000
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = If(_upload IsNot Nothing, "multipart/form-data; boundary=" & Boundary, "application/x-www-form-urlencoded")
            Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(body)
            Using s As IO.Stream = req.GetRequestStream
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse, HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using r As New IO.StreamReader(resp.GetResponseStream)
            Html = r.ReadToEnd
        End Using
        Url = If(resp.Headers("Location"), resp.ResponseUri.ToString)
        resp.Close()
        If FollowRedirects AndAlso resp.Headers("Location") IsNot Nothing Then Return Send(New Uri(New Uri(target), Url).ToString, Nothing)
        Return Html
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(tag, "\b" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

End Class
