' Defines serializable payment contracts whose wire keys are fixed by each DataMember Name rather
' than by property names. Token appears in both RequestPageRedirectionInfo and
' GetPaymentResultRequest. CLIENT_REF appears in both TransactionPaymentData and PaymentResult.
' PaymentResultCodes holds the response code value that counts as success.
Imports System.Runtime.Serialization

''' <summary>
''' DataContract serialization is opt-in, so only properties marked DataMember are read or written.
''' </summary>
<DataContract()>
Public Class GetPaymentResultRequest
    <DataMember(Name:="Token")>
    Public Property Token() As String
    <DataMember(Name:="IsFailsafeNotification")>
    Public Property IsFailsafeNotification() As Boolean
End Class

<DataContract()>
Public Class PaymentResult
    ''' <summary>
    ''' The serialized key differs from the property name, so renaming the property leaves the
    ''' format unchanged, but editing Name breaks compatibility.
    ''' </summary>
    <DataMember(Name:="RESPONSE_CODE")>
    Public Property PaymentResponseCode() As String
    <DataMember(Name:="RESPONSE_TEXT")>
    Public Property PaymentResponseText() As String
    <DataMember(Name:="BANK_REFERENCE")>
    Public Property BankReference() As String
    <DataMember(Name:="AUTHCODE")>
    Public Property BankAuthCode() As String
    <DataMember(Name:="CLIENT_REF")>
    Public Property ClientReference() As String
    <DataMember(Name:="DISPLAY_DATA")>
    Public Property BankDisplayDataXml() As String
    <DataMember(Name:="CARD_NO")>
    Public Property CardNumber() As String
    <DataMember(Name:="CARD_HASH")>
    Public Property CardHash() As String
End Class

Public Class PaymentResultCodes
    ''' <summary>
    ''' A string, not a number, so only the exact two-character text "00" matches under ordinal
    ''' comparison; "0" would not.
    ''' </summary>
    Public Const Success As String = "00"

End Class
<DataContract()>
Public Class RequestPageRedirectionInfo
    <DataMember(Name:="REDIRECT_URL")>
    Public Property RedirectUrl() As String
    <DataMember(Name:="TOKEN")>
    Public Property Token() As String
End Class

<DataContract()>
Public Class TransactionPaymentData
    <DataMember(Name:="APPLICATION_ID")>
    Public Property ApplicationId() As String
    <DataMember(Name:="CLIENT_MACHINE_ID")>
    Public Property ClientMachineId() As String
    <DataMember(Name:="CINEMA_ID")>
    Public Property CinemaId() As String
    <DataMember(Name:="PAYMENT_METHOD")>
    Public Property PaymentMethod() As String
    ''' <summary>
    ''' Serialized as a whole number; any fractional amount cannot be carried in this field.
    ''' </summary>
    <DataMember(Name:="AMOUNT")>
    Public Property Amount() As Long
    <DataMember(Name:="CLIENT_REF")>
    Public Property ClientReference() As String
    <DataMember(Name:="CUST_NAME")>
    Public Property CustomerName() As String
    <DataMember(Name:="CUST_EMAIL")>
    Public Property CustomerEmail() As String
    <DataMember(Name:="CUST_PHONE")>
    Public Property CustomerPhone() As String
    <DataMember(Name:="RETURN_URL")>
    Public Property ReturnUrl() As String
End Class
