' Holds the refund request (token, notes, optional amount) and its response, and turns the
' response's failure flags into a message. GetErrorMessage reads PaymentRefunded and Errors
' together. It builds text only when the refund did not happen and an Errors object is present;
' otherwise it returns an empty string.
Imports System.Text

Namespace ClientContracts.Refunds


    Public Class RefundCompletedPaymentErrors
        Public Property PaymentAlreadyRefunded() As Boolean
        Public Property PaymentStillInProgress() As Boolean
        Public Property OriginalPaymentNotSuccessful() As Boolean
        Public Property RefundsNotSupported() As Boolean
        Public Property PaymentDoesNotExist() As Boolean
        Public Property InvalidRefundAmount() As Boolean
        Public Property PartialRefundsNotSupported() As Boolean
    End Class

    Public Class RefundPaymentRequest
        Public Property Token() As String
        Public Property RefundNotes() As String
        ''' <summary>
        ''' Nullable, so a request can leave the amount out entirely instead of sending zero.
        ''' </summary>
        Public Property RefundAmountInCents() As Long?
    End Class

    Public Class RefundPaymentResponse
        Public Property PaymentRefunded() As Boolean
        Public Property TotalRefundedAmountInCents() As Long
        Public Property OriginalPaymentAmountInCents() As Long
        Public Property Errors() As RefundCompletedPaymentErrors

        ''' <summary>
        ''' Fragments are appended in a fixed order, whatever order the flags were set in. For
        ''' example, with PaymentAlreadyRefunded and PaymentDoesNotExist both true, the result is "
        ''' Payment Already Refunded.  Payment Does not exist. ", with its leading, doubled and
        ''' trailing spaces kept.
        ''' </summary>
        Public Function GetErrorMessage() As String
            Dim sb As New StringBuilder()

            ' A true PaymentRefunded suppresses every flag even if some are set. A Nothing Errors
            ' also yields "" instead of throwing.
            If Not PaymentRefunded AndAlso Errors IsNot Nothing Then
                If Errors.InvalidRefundAmount Then
                    sb.Append(" Invalid Refund Amount.")
                End If

                If Errors.OriginalPaymentNotSuccessful Then
                    sb.Append(" Invalid Original Payment wasn't Successful. ")
                End If

                If Errors.PartialRefundsNotSupported Then
                    sb.Append(" Partial Refund not supported. ")
                End If

                If Errors.PaymentAlreadyRefunded Then
                    sb.Append(" Payment Already Refunded. ")
                End If

                If Errors.PaymentDoesNotExist Then
                    sb.Append(" Payment Does not exist. ")
                End If

                If Errors.PaymentStillInProgress Then
                    sb.Append(" Payment still in progress. ")
                End If

                If Errors.RefundsNotSupported Then
                    sb.Append(" Refund not supported. ")
                End If
            End If

            Return sb.ToString()
        End Function

    End Class

End Namespace
