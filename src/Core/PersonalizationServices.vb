Imports System.Collections.Generic

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Picks the style sheet a store page links to. A theme is a style sheet the store ships: the
    ''' default styles.css at the site root, or themes/Name/styles.css for each folder of themes/.
    ''' </summary>
    Public Class PersonalizationServices

        Public Const DefaultStyleSheet As String = "styles.css"
        Private Const ThemesFolder As String = "themes"

        ''' <summary>
        ''' The absolute URL of the style sheet for the current shopper: the theme of the affiliate
        ''' that referred the shopper, when AllowAffiliateThemes is on and that affiliate has one;
        ''' otherwise the store's theme (WebAppSettings.StyleSheet), or styles.css when none is set.
        ''' </summary>
        Public Shared Function GetPersonalizedStyleSheet() As String
            Dim sheet As String = (WebAppSettings.StyleSheet & "").Trim
            If WebAppSettings.AllowAffiliateThemes Then
                Dim affiliateID As Integer = ContactServices.Affiliates.GetCurrentAffiliateID()
                If affiliateID > 0 Then
                    Dim a As Contacts.Affiliate = ContactServices.Affiliates.GetAffiliate(affiliateID)
                    If a IsNot Nothing AndAlso (a.StyleSheet & "").Trim.Length > 0 Then sheet = a.StyleSheet.Trim
                End If
            End If
            If sheet.Length = 0 Then sheet = DefaultStyleSheet
            Return WebAppSettings.SiteStandardRoot & sheet
        End Function

        ''' <summary>
        ''' The themes the store ships, by name: "Default" (styles.css) first, then each folder of
        ''' themes/ that holds a styles.css, by folder name. Each value is the sheet's path under
        ''' the site root, as WebAppSettings.StyleSheet and Affiliate.StyleSheet keep it.
        ''' </summary>
        Public Shared Function GetThemes() As List(Of KeyValuePair(Of String, String))
            Dim result As New List(Of KeyValuePair(Of String, String))
            result.Add(New KeyValuePair(Of String, String)("Default", DefaultStyleSheet))
            Dim folder As String = System.IO.Path.Combine(HttpRuntime.AppDomainAppPath, ThemesFolder)
            If System.IO.Directory.Exists(folder) Then
                Dim dirs() As String = System.IO.Directory.GetDirectories(folder)
                Array.Sort(dirs, StringComparer.OrdinalIgnoreCase)
                For Each d As String In dirs
                    If System.IO.File.Exists(System.IO.Path.Combine(d, DefaultStyleSheet)) Then
                        Dim name As String = System.IO.Path.GetFileName(d)
                        result.Add(New KeyValuePair(Of String, String)(name, ThemesFolder & "/" & name & "/" & DefaultStyleSheet))
                    End If
                Next
            End If
            Return result
        End Function

    End Class

End Namespace
