Option Strict On
Option Explicit On

Imports System.Net
Imports System.Text
Imports System.IO
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Interfaces

Public Class PayPal
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()

	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try

			'Post back to the live server
			Dim strSandbox As String = "https://www.paypal.com/cgi-bin/webscr"
			'Set values for the transaction, in this case, we really want this order
			Dim strReceiverEmail As String = Request.Params("receiver_email")
			Dim strPaymentStatus As String = Request.Params("payment_status")
			Dim strTxnId As String = Request.Params("txn_id")
			Dim strInvoice As String = Request.Params("invoice")
			Dim strAmount As String = Request.Params("settle_amount")
			' The received form is posted back as is, with cmd=_notify-validate added, so the
			' service can confirm that it sent this notice.
			Dim strParams As String = Request.Form.ToString()
			strParams = strParams & "&cmd=_notify-validate"


			'Create the request back
			Dim req As HttpWebRequest = DirectCast(WebRequest.Create(strSandbox), HttpWebRequest)
			'Set values for the request back
			req.AllowAutoRedirect = False
			req.Method = "POST"
			req.ContentType = "application/x-www-form-urlencoded"

			'Write request back
			Dim streamOut As Stream = req.GetRequestStream()
			Dim strRequest As Byte() = Encoding.UTF8.GetBytes(strParams)
			streamOut.Write(strRequest, 0, strRequest.Length)
			streamOut.Close()

			'Send request back
			Dim res As HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)
			Try

			If (res.StatusCode = HttpStatusCode.OK) Then

				Dim streamIn As Stream = res.GetResponseStream()
				Dim encode As Encoding = System.Text.Encoding.GetEncoding("utf-8")
				Dim readStream As New StreamReader(streamIn, encode)

				' Only the first line of the reply is read and compared exactly against INVALID
				' and VERIFIED; any other reply changes nothing.
				Dim strResponse As String = readStream.ReadLine()
				If Not strResponse = "INVALID" Then
					If strResponse = "VERIFIED" Then
						' Notices for another receiver or with any other payment status are
						' ignored.
						If strReceiverEmail = WebAppSettings.PayPalUsername And strPaymentStatus = "Completed" Then
							' A non-numeric invoice throws here and is caught by the outer
							' handler, so no order is touched.
							Dim oOrder As Order = OrderServices.GetExistingOrder(CInt(strInvoice))
							If Not oOrder Is Nothing Then
								Try
									Dim dPayed As Double = Convert.ToDouble(strAmount)
									' A settled amount below the grand total leaves the order
									' unpaid and records no payment; for a total of 50.00, an
									' amount of 49.99 changes nothing.
									If dPayed >= Convert.ToDouble(oOrder.GrandTotal) Then
										oOrder.PaymentStatus = OrderPaymentStatus.Paid
										'Save payment
										Dim oPayment As New OrderPayment
										oPayment.OrderID = oOrder.ID
										oPayment.PaymentMethod = PaymentMethod.ElectronicCheck
										oPayment.Amount = CDec(dPayed)
										oPayment.AuditDate = DateTime.Now
										oPayment.Note = "Automated PayPal Response"
										oPayment.PaymentType = PaymentRecordType.Actual
										oPayment.TransactionReferenceNumber = strTxnId
										oPayment.TransactionResponseCode = strTxnId
										OrderServices.OrderPayments.CreateNew(oPayment)
										OrderServices.SaveOrder(oOrder)
									End If
								Catch ex As Exception
									Trace.Write(ex.Message)
									Trace.Write(ex.StackTrace)
									Throw
								End Try
							End If
						End If
					End If
				End If
				streamIn.Close()
				readStream.Close()
				res.Close()
			End If
			Finally
				res.Close()
			End Try

		Catch ex As Exception
			' Failures are traced and answered with an error status, so the service sends the notice again.
			Trace.Write(ex.Message)
			Trace.Write(ex.StackTrace)
			Response.StatusCode = 500
		End Try
	End Sub

End Class
