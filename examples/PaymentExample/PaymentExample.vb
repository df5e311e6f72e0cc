Module PaymentExample

    Sub Main()
        ' Start a payment: the JSON sent to the gateway.
        Dim payment As New TransactionPaymentData With {
            .ApplicationId = "web", .CinemaId = "0001", .PaymentMethod = "CARD", .Amount = 1500,
            .ClientReference = "ORDER-1", .ReturnUrl = "http://localhost/return"}
        Dim request As New MemoryStream()
        Call New DataContractJsonSerializer(GetType(TransactionPaymentData)).WriteObject(request, payment)
        Console.WriteLine("Payment request: " & Encoding.UTF8.GetString(request.ToArray()))

        ' Get the payment's result: the gateway's JSON on standard input.
        Dim result As PaymentResult =
            New DataContractJsonSerializer(GetType(PaymentResult)).ReadObject(Console.OpenStandardInput())
        If result.PaymentResponseCode = PaymentResultCodes.Success Then
            Console.WriteLine("Payment succeeded: " & result.PaymentResponseText)
        Else
            Console.WriteLine("Payment failed: " & result.PaymentResponseText)
        End If

        ' A refund that failed says why.
        Dim refund As New RefundPaymentResponse With {
            .Errors = New RefundCompletedPaymentErrors With {.PaymentAlreadyRefunded = True}}
        Console.WriteLine("Refund failed:" & refund.GetErrorMessage())
    End Sub

End Module
