Imports GoogleApi.Entities.Common.Enums
''' <summary>
''' Numbering starts at 1, so _opos is 2 and _kbw is 3; zero matches no member.
''' </summary>
Public Enum eBarcodeScannerType
    _serialPort = 1
    _opos
    _kbw
End Enum

Public Enum eDBBackupMethod
    none
    endofday
    drawerreset
End Enum

Public Enum eGiftCardMethod
    _localDatabase
    _privateCloud
    _GIFTePay
End Enum
