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
    ''' <summary>
    ''' Other names of the store's own database, as the gift card and settle screens call it
    ''' (PaintCloud's payment runs the local process).
    ''' </summary>
    Local = _localDatabase
    eLocal = _localDatabase
    CurrentSystem = _localDatabase
    PaintCloud = _localDatabase
    ''' <summary>
    ''' Other names of the cloud service (CloudClient).
    ''' </summary>
    Cloud = _privateCloud
    eCloud = _privateCloud
    ClientSide = _privateCloud
    CloudOnly = _privateCloud
    WelsanexCloud = _privateCloud
    ''' <summary>
    ''' Other names of GIFTePay, which runs through NETePay.
    ''' </summary>
    ePay = _GIFTePay
    GIFTePay = _GIFTePay
    NETePay = _GIFTePay
    ''' <summary>
    ''' Methods that no stored setting selects: GiftCardMethod never returns them.
    ''' </summary>
    GivexDirect = 3
    BINLookup = 4
    BINType1 = 5
    ePostApproval = 6
    Manual = 7
    WelsanexCentral = 8
End Enum
