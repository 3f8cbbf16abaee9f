Namespace TorriTra.IXNOTRO.Core.Pipelines

    ''' <summary>
    ''' What an order still needs from the customer at checkout.
    ''' </summary>
    Public Class OrderPipelineResponse
        ''' <summary>True when something of the order ships, so it needs a shipping address.</summary>
        Public Property ShippingAddressRequired As Boolean
        ''' <summary>True when something of the order ships, so it needs a shipping method.</summary>
        Public Property ShippingMethodRequired As Boolean
    End Class

    ''' <summary>
    ''' Looks at an order in checkout and tells what the checkout steps must ask for.
    ''' </summary>
    Public Class CheckoutPipeline

        ''' <summary>
        ''' An order with lines that ship needs a shipping address and a shipping method; one that
        ''' ships nothing needs neither.
        ''' </summary>
        Public Shared Function Run(ByVal o As Orders.Order) As OrderPipelineResponse
            Dim response As New OrderPipelineResponse
            If o IsNot Nothing AndAlso o.HasShippingItems Then
                response.ShippingAddressRequired = True
                response.ShippingMethodRequired = True
            End If
            Return response
        End Function

    End Class

End Namespace
