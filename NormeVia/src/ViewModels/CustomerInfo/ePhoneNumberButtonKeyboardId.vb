Namespace ViewModels.CustomerInfo
    ''' <summary>
    ''' The keys of the phone number pad besides the digits 0 to 9, which pass their own value:
    ''' backspace (99, as on the other number pads) and add customer (100, the pad's green button).
    ''' </summary>
    Public Enum ePhoneNumberButtonKeyboardId
        pnBackspace = 99
        addCustomer = 100
    End Enum
End Namespace
