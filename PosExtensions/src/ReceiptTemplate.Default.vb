' Returns the text of a built-in receipt template stored as an embedded resource. The enum picks
' one manifest resource name, and the resource is read line by line into a string. Any failure is
' logged and turned into an empty string, so callers never get an exception from here.
Imports System.IO
Imports System.Reflection

Partial Public Class ReceiptTemplate
#Region "Constants and Properties"
    Public Enum DefaultTemplateType
        Receipt
        ReceiptShort
        ReceiptLong
        OrderItems
        Payments
        DiscountDetails
        CustomerInfo
    End Enum
#End Region

    Public Shared Function DefaultTemplate(ByVal defaultTemplateType As DefaultTemplateType) As String
        Try
            Dim result As String = String.Empty
            Dim resourcePath As String = String.Empty
            Dim a As Assembly = Assembly.GetExecutingAssembly()
            Select Case defaultTemplateType
                Case DefaultTemplateType.Receipt : resourcePath = "PosExtensions.DefaultReceiptTemplate.txt"
                Case DefaultTemplateType.ReceiptShort : resourcePath = "PosExtensions.DefaultReceiptTemplateShort.txt"
                Case DefaultTemplateType.ReceiptLong : resourcePath = "PosExtensions.DefaultReceiptTemplateLong.txt"
                Case DefaultTemplateType.OrderItems : resourcePath = "PosExtensions.DefaultOrderItemsTemplate.txt"
                Case DefaultTemplateType.Payments : resourcePath = "PosExtensions.DefaultPaymentsTemplate.txt"
                Case DefaultTemplateType.DiscountDetails : resourcePath = "PosExtensions.DefaultDiscountDetailsTemplate.txt"
                Case DefaultTemplateType.CustomerInfo : resourcePath = "PosExtensions.DefaultCustomerInfoTemplate.txt"
            End Select

            ' GetManifestResourceStream returns Nothing when no resource has that name. The
            ' StreamReader constructor then throws, and the Catch below returns an empty string.
            Using s As Stream = a.GetManifestResourceStream(resourcePath)
                Dim sr As New StreamReader(s)
                While sr.Peek >= 0
                    ' Lines are rejoined with vbNewLine, so the result always ends in a line break
                    ' and LF-only resource text comes back with CRLF: "A" LF "B" becomes "A" CRLF
                    ' "B" CRLF.
                    result = result & sr.ReadLine & vbNewLine
                End While
                sr.Close()
                Return result
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "DefaultTemplate", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\ReceiptTemplates\ReceiptTemplate.Default.vb", 49)
            Return String.Empty
        End Try
    End Function

End Class
