' Defines the settings record for the 7shifts interface. Each property carries a DataAnnotations
' Display attribute that supplies a label and help text for an editing UI. Boolean flags turn the
' interface, time punching, paid breaks, schedule enforcement, notifications and logging on or
' off, while strings carry the endpoint, access token and resource ids. The class holds data only,
' and other code reads these properties.
Imports System.ComponentModel.DataAnnotations

Namespace SevenShifts


    Public Class SevenShiftsSettingsInfo

        <Display(Name:="Enabled", Description:="Check the box to enable the 7shifts interface.")>
        Public Property SevenShiftsEnabled As Boolean

        ''' <summary>
        ''' Editable(False) is metadata only: the setter stays public, so code can still assign the
        ''' endpoint while a UI that honors the attribute shows it read-only.
        ''' </summary>
        <Editable(False)>
        <Display(Name:="API Endpoint", Description:="Enter the 7shifts API endpoint. This value cannot be modified and is displayed for informational purposes only.")>
        Public Property SevenShiftsApiEndpoint As String
        <Display(Name:="Access Token", Description:="Enter the 7shifts access token from the Developer Tools | Access tokens tab in the 7shifts portal.")>
        Public Property SevenShiftsAccessToken As String

        ''' <summary>
        ''' The company and location ids are kept as text, whereas the response models type
        ''' company_id and location_id as Integer, so matching them needs a conversion.
        ''' </summary>
        <Display(Name:="Company Id", Description:="Enter the 7shifts company id from the Developer Tools | Resource IDs tab in the 7shifts portal.")>
        Public Property SevenShiftsCompanyId As String

        <Display(Name:="Location Id", Description:="Enter the 7shifts location id from the Developer Tools | Resource IDs tab in the 7shifts portal.")>
        Public Property SevenShiftsLocationId As String

        <Display(Name:="Enable Time Punch", Description:="Check the box to post time clock data to 7shifts.")>
        Public Property SevenShiftsTimePunchEnabled As Boolean
        <Display(Name:="Paid Breaks", Description:="Check the box if breaks are not deducted from the employees hours.")>
        Public Property SevenShiftsPaidBreaks As Boolean

        <Display(Name:="Enable Schedule Enforcement", Description:="Check the box to only allow clock-ins employees that are scheduled to work.")>
        Public Property SevenShiftsScheduleEnforcementEnabled As Boolean
        ''' <summary>
        ''' Measured in whole minutes. With 15, a shift scheduled to start up to 15 minutes from now
        ''' falls inside the window and allows the clock-in.
        ''' </summary>
        <Display(Name:="Schedule Enforcement Grace Period", Description:="Amount of time in minutes that the employee should be allowed to clock in before the shift is scheduled to start, i.e., number of minutes between now and end of the timeframe for finding shifts that are scheduled to start or have already started within the timeframe.")>
        Public Property SevenShiftsScheduleGracePeriod As Integer

        <Display(Name:="Show Notifications", Description:="Check the box to display a notification for each successful 7shifts transaction. Note that notifications are always displayed for errors.")>
        Public Property SevenShiftsNotificationsEnabled As Boolean

        <Display(Name:="Enable Logging", Description:="Check the box to enable saving each 7shifts transaction to the diagnostic log. The diagnostic log requires additional system resource and should be enabled for initial setup or troubleshooting.")>
        Public Property SevenShiftsLoggingEnabled As Boolean
    End Class

End Namespace
