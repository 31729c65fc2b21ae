''' <summary>
''' Permission ids (Permissions.PermissionId, PermissionMapping.PermissionId) that the time clock
''' looks for by number.
''' </summary>
Public NotInheritable Class PermissionConstants

    ''' <summary>
    ''' The permission whose assignment lets a user clock out without the tips declaration: the
    ''' seed's Manager (1).
    ''' </summary>
    Public Const AllowClockOutWithoutApproval As Integer = 1

    ''' <summary>
    ''' The job a clock-in looks for: the one InsertDefaultUserPermissionMap maps a user to
    ''' (setting ServerPermissionId, 2 in the seed), so the mapping it adds is found next time.
    ''' </summary>
    Public Const ClockIn As Integer = 2

End Class
