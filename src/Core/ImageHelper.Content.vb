Namespace TorriTra.IXNOTRO.Core

    Partial Public Class ImageHelper

        ''' <summary>
        ''' The HTML that plays a Flash movie (.swf) at the URL in a box of the given size.
        ''' </summary>
        Public Shared Function GetSWFTag(ByVal url As String, ByVal width As Integer, ByVal height As Integer) As String
            Dim src As String = HttpUtility.HtmlAttributeEncode(url)
            Return "<object type=""application/x-shockwave-flash"" data=""" & src & """ width=""" & width & """ height=""" & height & """>" & _
                "<param name=""movie"" value=""" & src & """ /><param name=""quality"" value=""high"" /></object>"
        End Function

        ''' <summary>
        ''' The HTML that shows an SVG drawing at the URL in a box of the given size.
        ''' </summary>
        Public Shared Function GetSVGTag(ByVal url As String, ByVal width As Integer, ByVal height As Integer) As String
            Return "<object type=""image/svg+xml"" data=""" & HttpUtility.HtmlAttributeEncode(url) & """ width=""" & width & """ height=""" & height & """></object>"
        End Function

    End Class

End Namespace
