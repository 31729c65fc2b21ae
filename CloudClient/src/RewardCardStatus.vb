''' <summary>
''' Outcome of a reward card check, with fixed values; Valid is 0.
''' </summary>
Public Enum RewardCardStatus
    Valid = 0
    NotFound = 1
    Deactivated = 2
    Expired = 3
End Enum
