#Region "WeirdJson"
''' <summary>
''' The token is obtained after authenticating with the API.
''' It contains root property: access_token
''' </summary>
Public Class WebApiAccessToken

    ''' <summary>
    ''' Names mirror the token response's JSON keys; renaming one leaves it unfilled.
    ''' </summary>
    Public Property access_token As String 'The value of access_token property is the encrypted token that identifies an _apiUserName and its password
    Public Property token_type As String
    ''' <summary>
    ''' OAuth token lifetime, in seconds.
    ''' </summary>
    Public Property expires_in As Integer
    Public Property userName As String
    Public Property expires As DateTime 'This is the expires_in date time. 
    Public Property IsValid As Boolean 'Tells if the token is valid

End Class
#End Region
