Imports System.Collections.Generic
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Admin control that lists the store's themes and lets the user pick one. The chosen style sheet
''' is passed to the page in Session("AffiliateStyleSheet") and ThemeChanged is raised. With
''' StoreTheme set (the styles page) the pick becomes the store's own theme instead.
''' </summary>
Public Class StyleSheetSelector
    Inherits System.Web.UI.UserControl

    Protected WithEvents ThemeList As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnSelectTheme As System.Web.UI.WebControls.ImageButton

    Public Event ThemeChanged As EventHandler

    ''' <summary>
    ''' When True, the picked theme is saved as the store's theme (WebAppSettings.StyleSheet) and
    ''' the list starts on it.
    ''' </summary>
    Public Property StoreTheme As Boolean = False

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            For Each theme As KeyValuePair(Of String, String) In PersonalizationServices.GetThemes()
                ThemeList.Items.Add(New ListItem(theme.Key, theme.Value))
            Next
            If StoreTheme Then
                Dim current As ListItem = ThemeList.Items.FindByValue(WebAppSettings.StyleSheet)
                If current IsNot Nothing Then
                    ThemeList.ClearSelection()
                    current.Selected = True
                End If
            End If
        End If
    End Sub

    Private Sub btnSelectTheme_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectTheme.Click
        If StoreTheme Then
            WebAppSettings.StyleSheet = ThemeList.SelectedValue
        Else
            Session("AffiliateStyleSheet") = ThemeList.SelectedValue
        End If
        RaiseEvent ThemeChanged(Me, EventArgs.Empty)
    End Sub

End Class
