Namespace Global.ClipClass
    ''' <summary>
    ''' The partner server's reply that Union shows: customers, buyers, income, raised, surplus, the
    ''' partner's PayPal account and one item per customer.
    ''' </summary>
    Public Class CuData
        Public Property Cus As Integer
        Public Property Pus As Integer
        Public Property Inc As Integer
        Public Property Rai As Integer
        Public Property Sur As Integer
        Public Property Pay As String
        Public Property Cli As New List(Of CuClient)
    End Class

    ''' <summary>
    ''' A customer: id, installation and purchase time, and whether it bought.
    ''' </summary>
    Public Class CuClient
        Public Property Cid As String
        Public Property InTime As String
        Public Property PuTime As String
        Public Property VIp As Boolean
    End Class
End Namespace
