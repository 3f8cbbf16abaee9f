Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Edits one product review: its rating, karma, text and approval. EditOK is raised once the
''' changes are saved, EditCanceled when the editor is left without saving.
''' </summary>
Public Class ProductReviewEditor
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' lblProductName and lblReviewDate only display values, while the remaining fields are read
    ''' back by btnOK_Click and written onto the review.
    ''' </summary>
    Protected WithEvents lblProductName As System.Web.UI.WebControls.Label
    Protected WithEvents lblReviewDate As System.Web.UI.WebControls.Label
    Protected WithEvents RatingField As System.Web.UI.WebControls.TextBox
    Protected WithEvents KarmaField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DescriptionField As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkApproved As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOK As System.Web.UI.WebControls.ImageButton
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    ''' <summary>
    ''' The control only raises these two events and leaves what happens next to its host; neither
    ''' event carries the review, so a handler reads ReviewID when it needs it.
    ''' </summary>
    Public Event EditCanceled As EventHandler
    Public Event EditOK As EventHandler

    ''' <summary>
    ''' The review being edited; kept in view state so the save on postback finds it.
    ''' </summary>
    Public Property ReviewID() As Integer
        Get
            ' An unset ID reads as 0, and that is the value LoadReview and btnOK_Click then pass
            ' to GetReview.
            If ViewState("ReviewID") Is Nothing Then Return 0
            Return CInt(ViewState("ReviewID"))
        End Get
        Set(ByVal value As Integer)
            ViewState("ReviewID") = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the fields from the review ReviewID names.
    ''' </summary>
    Public Sub LoadReview()
        ' Nothing in this control calls LoadReview, so the host sets ReviewID first and then calls
        ' it. On postbacks the fields keep their posted values.
        Dim review As Catalog.ProductReview = CatalogServices.ProductReviews.GetReview(ReviewID)
        If review Is Nothing Then
            msg.ShowError("Couldn't load review " & ReviewID)
            Exit Sub
        End If
        ' When the product can't be found, the label falls back to the bare product ID, so the
        ' editor still shows which product the review belongs to.
        Dim p As Catalog.Product = CatalogServices.Products.GetProduct(review.ProductID)
        If p IsNot Nothing Then
            lblProductName.Text = HttpUtility.HtmlEncode(p.ID & " " & p.ProductName)
        Else
            lblProductName.Text = HttpUtility.HtmlEncode(review.ProductID)
        End If
        lblReviewDate.Text = review.ReviewDate.ToString
        RatingField.Text = review.Rating.ToString
        KarmaField.Text = review.Karma.ToString
        DescriptionField.Text = review.Description
        chkApproved.Checked = review.Approved
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        RaiseEvent EditCanceled(Me, EventArgs.Empty)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOK.Click
        ' Messages from an earlier attempt are cleared first, so only the outcome of this save is
        ' shown.
        msg.Clear()
        ' The review is reloaded from the store rather than kept between requests, and only the
        ' four edited fields are overwritten on it.
        Dim review As Catalog.ProductReview = CatalogServices.ProductReviews.GetReview(ReviewID)
        If review Is Nothing Then
            msg.ShowError("Couldn't load review " & ReviewID)
            Exit Sub
        End If
        Dim rating, karma As Integer
        ' Both boxes must parse after trimming. For example, " 4 " gives 4, but "4.5" or an empty
        ' box shows the warning and changes nothing.
        If Not Integer.TryParse(RatingField.Text.Trim, rating) OrElse Not Integer.TryParse(KarmaField.Text.Trim, karma) Then
            msg.ShowWarning("Rating and karma must be whole numbers.")
            Exit Sub
        End If
        review.Rating = rating
        review.Karma = karma
        review.Description = DescriptionField.Text
        review.Approved = chkApproved.Checked
        ' EditOK is raised only when Update reports success. On failure the editor stays open with
        ' the error, and its host receives neither event.
        If CatalogServices.ProductReviews.Update(review) Then
            RaiseEvent EditOK(Me, EventArgs.Empty)
        Else
            msg.ShowError("Error while saving the review")
        End If
    End Sub

End Class
