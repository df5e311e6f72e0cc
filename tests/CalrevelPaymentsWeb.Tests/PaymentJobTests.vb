''' <summary>
''' Checks the JSON contracts and rules that the payment jobs depend on by round-tripping data
''' contracts through DataContractJsonSerializer. ToJson and FromJson wrap serialization over UTF-8
''' memory streams. Each test either serializes a request and looks for exact key-value fragments,
''' or parses a literal reply and checks the members it fills. The tests share no state, so they can
''' run in any order.
''' </summary>
Public Class PaymentJobTests

    Private Shared Function ToJson(Of T)(value As T) As String
        Dim stream As New MemoryStream()
        Call New DataContractJsonSerializer(GetType(T)).WriteObject(stream, value)
        Return Encoding.UTF8.GetString(stream.ToArray())
    End Function

    Private Shared Function FromJson(Of T)(json As String) As T
        Return New DataContractJsonSerializer(GetType(T)).ReadObject(New MemoryStream(Encoding.UTF8.GetBytes(json)))
    End Function

    <Fact>
    Public Sub StartPaymentWritesEachKeyAndReadsTheRedirect()
        Dim json = ToJson(New TransactionPaymentData With {
            .ApplicationId = "app", .ClientMachineId = "pc1", .CinemaId = "c7", .PaymentMethod = "CARD",
            .Amount = 1250, .ClientReference = "ref9", .CustomerName = "Ann", .CustomerEmail = "ann@x.org",
            .CustomerPhone = "555", .ReturnUrl = "http://localhost/back"})
        ' Fragments are matched as raw text, so key spelling and value formatting both count.
        ' DataContractJsonSerializer escapes "/" as "\/", which is why the return URL fragment
        ' reads http:\/\/localhost\/back.
        For Each pair In {"""APPLICATION_ID"":""app""", """CLIENT_MACHINE_ID"":""pc1""", """CINEMA_ID"":""c7""",
                          """PAYMENT_METHOD"":""CARD""", """AMOUNT"":1250", """CLIENT_REF"":""ref9""",
                          """CUST_NAME"":""Ann""", """CUST_EMAIL"":""ann@x.org""", """CUST_PHONE"":""555""",
                          """RETURN_URL"":""http:\/\/localhost\/back"""}
            Assert.Contains(pair, json)
        Next

        Dim redirect = FromJson(Of RequestPageRedirectionInfo)("{""REDIRECT_URL"":""http://pay/p"",""TOKEN"":""t1""}")
        Assert.Equal("http://pay/p", redirect.RedirectUrl)
        Assert.Equal("t1", redirect.Token)
    End Sub

    <Fact>
    Public Sub GetPaymentResultWritesTheRequestAndReadsTheReply()
        Dim json = ToJson(New GetPaymentResultRequest With {.Token = "t1", .IsFailsafeNotification = True})
        ' This request uses the member names themselves as keys, unlike the uppercase keys of the
        ' payment types.
        Assert.Contains("""Token"":""t1""", json)
        Assert.Contains("""IsFailsafeNotification"":true", json)

        Dim result = FromJson(Of PaymentResult)("{""RESPONSE_CODE"":""00"",""RESPONSE_TEXT"":""APPROVED"",""BANK_REFERENCE"":""b"",""AUTHCODE"":""a"",""CLIENT_REF"":""r"",""DISPLAY_DATA"":""<d/>"",""CARD_NO"":""4111"",""CARD_HASH"":""h""}")
        Assert.Equal({"00", "APPROVED", "b", "a", "r", "<d/>", "4111", "h"},
                     {result.PaymentResponseCode, result.PaymentResponseText, result.BankReference, result.BankAuthCode,
                      result.ClientReference, result.BankDisplayDataXml, result.CardNumber, result.CardHash})
        ' A reply code of "00" counts as success.
        Assert.Equal(PaymentResultCodes.Success, result.PaymentResponseCode)
    End Sub

    <Fact>
    Public Sub RefundErrorMessageJoinsEveryFlagInOrder()
        Dim response As New RefundPaymentResponse With {.Errors = New RefundCompletedPaymentErrors With {
            .PaymentAlreadyRefunded = True, .PaymentStillInProgress = True, .OriginalPaymentNotSuccessful = True,
            .RefundsNotSupported = True, .PaymentDoesNotExist = True, .InvalidRefundAmount = True,
            .PartialRefundsNotSupported = True}}
        ' The flags are set in a different order from the one expected here, so the message
        ' follows a fixed order of its own. Each part keeps its exact leading and trailing spaces.
        Assert.Equal(" Invalid Refund Amount. Invalid Original Payment wasn't Successful.  Partial Refund not supported. " &
                     " Payment Already Refunded.  Payment Does not exist.  Payment still in progress.  Refund not supported. ",
                     response.GetErrorMessage())
    End Sub

    <Fact>
    Public Sub RulesTheJobsRestOn()
        Dim errors As New RefundCompletedPaymentErrors With {.InvalidRefundAmount = True}
        ' If PaymentRefunded is True, the message is empty even when error flags are set, and it
        ' is also empty when Errors is left unset.
        Assert.Equal("", New RefundPaymentResponse With {.PaymentRefunded = True, .Errors = errors}.GetErrorMessage())
        Assert.Equal("", New RefundPaymentResponse().GetErrorMessage())

        ' The success code is compared as an exact string, so "0" and " 00" do not count as
        ' success.
        Assert.NotEqual(PaymentResultCodes.Success, "0")
        Assert.NotEqual(PaymentResultCodes.Success, " 00")

        ' JSON keys are case-sensitive, so "Token" does not fill the member read from "TOKEN".
        Assert.Null(FromJson(Of RequestPageRedirectionInfo)("{""Token"":""t1""}").Token)

        ' An unset refund amount serializes differently from an explicit zero.
        Assert.NotEqual(ToJson(New RefundPaymentRequest()), ToJson(New RefundPaymentRequest With {.RefundAmountInCents = 0}))
    End Sub

End Class
