' Wraps a success flag and the hotel-details payload for a details response.
Imports SettingsHelpers
Public Class GetHotelDetailsResponse
    Public Property success As Boolean
    Public Property data As GetHotelDetailsResponseRoot
End Class
