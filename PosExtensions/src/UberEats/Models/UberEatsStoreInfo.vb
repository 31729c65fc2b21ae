' Holds one page of store listings as nested classes of plain read-write properties, with no logic
' of their own. Each property name is lowercase and underscore-separated, so anything that fills
' these objects by name depends on those exact spellings. A Store groups its contact, location,
' preparation-time and tax details, and pagination_data carries what is needed to ask for the
' following page.
Namespace UberEats.Models
Public Class UberEatsStoreInfo
    Public Property stores As List(Of Store)
    ''' <summary>
    ''' Holds the token and size for fetching a later page, but nothing here reads it or loops over
    ''' pages.
    ''' </summary>
    Public Property pagination_data As Pagination_Data2

    Public Class Pagination_Data2
        Public Property next_page_token As String
        Public Property page_size As Integer
    End Class

    Public Class Store
        Public Property id As String
        Public Property name As String
        Public Property contact As Contact
        Public Property location As Location
        Public Property pickup_instructions As String
        Public Property timezone As String
        Public Property onboarding_status As String
        ''' <summary>
        ''' Emails come as an array, while stores is a List.
        ''' </summary>
        Public Property merchant_contact_emails As String()
        Public Property prep_times As Prep_Times
        Public Property tax_config As Tax_Config
    End Class

    Public Class Contact
        Public Property email As String
        Public Property name As String
        Public Property phone_number As String
    End Class

    Public Class Location
        ''' <summary>
        ''' A Single keeps about seven significant digits, so a value such as 37.7749295 comes back
        ''' as roughly 37.77493.
        ''' </summary>
        Public Property latitude As Single
        Public Property longitude As Single
        Public Property street_address_line_one As String
        Public Property street_address_line_two As String
        Public Property city As String
        Public Property country As String
        Public Property postal_code As String
        ''' <summary>
        ''' Only whole numbers fit here, and a missing value reads as 0.
        ''' </summary>
        Public Property unit_number As Integer
        Public Property business_name As String
    End Class

    Public Class Prep_Times
        Public Property default_value As Integer
        Public Property rules As Rules
        Public Property delay As Delay
    End Class

    Public Class Rules
        Public Property preparation_interval As Preparation_Interval
    End Class

    Public Class Preparation_Interval
        Public Property default_value As Integer
        Public Property start_time As Start_Time
        Public Property end_time As End_Time
        ''' <summary>
        ''' preparation_time sits beside a separate default_value, so callers must pick which one
        ''' they mean.
        ''' </summary>
        Public Property preparation_time As Integer
    End Class

    Public Class Start_Time
        Public Property day As String
        Public Property hour As Integer
        Public Property min As Integer
    End Class

    ''' <summary>
    ''' This has the same fields as Start_Time but is its own type, so the two cannot be assigned to
    ''' each other.
    ''' </summary>
    Public Class End_Time
        Public Property day As String
        Public Property hour As Integer
        Public Property min As Integer
    End Class

    Public Class Delay
        Public Property preparation_time_delay As Preparation_Time_Delay
    End Class

    Public Class Preparation_Time_Delay
        Public Property status As Status
        Public Property allowed As Boolean
    End Class

    Public Class Status
        Public Property type As String
        ''' <summary>
        ''' A non-nullable DateTime, so a missing value reads as DateTime.MinValue rather than
        ''' Nothing.
        ''' </summary>
        Public Property is_active_until As DateTime
        Public Property delay_duration As Integer
    End Class

    Public Class Tax_Config
        Public Property tax_configuration As String
    End Class

End Class
End Namespace
