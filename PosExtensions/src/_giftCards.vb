Imports Microsoft.VisualBasic

''' <summary>
''' The gift card service that this station uses.
''' </summary>
Public Module _giftCards

    ''' <summary>
    ''' The method stored in the station's GiftCardService preference, numbered as the location
    ''' setting of that name: 0 the store's database, 1 the cloud service, 2 GIFTePay. A missing
    ''' or non-numeric value gives the store's database, and so does an exception.
    ''' </summary>
    Public Function GiftCardMethod() As eGiftCardMethod
        Try
            Dim sMethod As String = Xamarin.Essentials.Preferences.Get("GiftCardService", "0")
            Return If(IsNumeric(sMethod), CType(CInt(sMethod), eGiftCardMethod), eGiftCardMethod._localDatabase)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GiftCardMethod")
            Return eGiftCardMethod._localDatabase
        End Try
    End Function

End Module
