Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' Which placed orders the order manager lists (the mode=N of orders_default.aspx).
    ''' FullyPaidOrders is another name of UnShippedOrders: paid and waiting to be shipped.
    ''' </summary>
    Public Enum OrderSearchMode
        All = 0
        CompleteOrders = 1
        OnHoldOrders = 2
        ProblemOrders = 3
        UnpaidOrders = 4
        UnShippedOrders = 5
        FullyPaidOrders = 5
    End Enum

    ''' <summary>
    ''' The order dates the order manager lists (the range=N of orders_default.aspx), counted back
    ''' from now; weeks start on Sunday.
    ''' </summary>
    Public Enum OrderSearchDateRange
        Today = 0
        Yesterday = 1
        ThisWeek = 2
        LastWeek = 3
        ThisMonth = 4
        LastMonth = 5
        Last31Days = 6
        ThisYear = 7
        LastYear = 8
        All = 9
    End Enum

End Namespace
