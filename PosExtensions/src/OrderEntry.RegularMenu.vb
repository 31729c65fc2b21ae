' Prepares menu data for point-of-sale use. One function copies a modifier into a new _Optional.
' The other decides from today's weekday whether a regular menu applies. Both log any exception
' under their own name and return a fallback instead of throwing: a blank _Optional, or True as a
' String.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Partial Public Class OrderEntry
    ''' <summary>
    ''' For POS purposes
    ''' </summary>
    Public Shared Function ConvertModifierToOptional(modifier As _Optional) As _Optional
        Try
            ' The returned object is separate from modifier, but reference-typed values are shared
            ' between them. Properties not listed here keep their default values in the copy.
            Return New _Optional With {
                .OptionalId = modifier.OptionalId,
                .OptionalGroupId = modifier.OptionalGroupId,
                .OptionalName = modifier.OptionalName,
                .PrepText = modifier.PrepText,
                .Visibility = modifier.Visibility,
                .OptionalType = modifier.OptionalType,
                .ButtonPosition = modifier.ButtonPosition,
                .StoreOnly = modifier.StoreOnly,
                .WebOnly = modifier.WebOnly,
                .Price = modifier.Price,
                .PriceLevel1 = modifier.PriceLevel1,
                .PriceLevel2 = modifier.PriceLevel2,
                .PriceLevel3 = modifier.PriceLevel3,
                .PriceLevel4 = modifier.PriceLevel4,
                .PriceLevel5 = modifier.PriceLevel5,
                .ButtonImageId = modifier.ButtonImageId,
                .dnButtonBackground = modifier.dnButtonBackground,
                .dnButtonImagePathFill = modifier.dnButtonImagePathFill,
                .dnButtonForeground = modifier.dnButtonForeground,
                .dnImageType = modifier.dnImageType,
                .dnImagePathId = modifier.dnImagePathId,
                .ERPID = modifier.ERPID,
                .RevenueCenterId = modifier.RevenueCenterId,
                .StoreId = modifier.StoreId,
                .OriginaldnButtonBackground = modifier.OriginaldnButtonBackground,
                .OriginaldnButtonForeground = modifier.OriginaldnButtonForeground,
                .ButtonPathData = modifier.ButtonPathData,
                .ItemName = modifier.ItemName
            }
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ConvertModifierToOptional))
            ' A null modifier fails on its first property read and lands here, so the caller gets
            ' a blank _Optional rather than Nothing.
            Return New _Optional
        End Try
    End Function

    Public Shared Function RegularMenuWeekdayConverter(r As RegularMenu) As String
        Try
            ' When RestrictDays is anything but True, including unset, every day is allowed and
            ' the String result is "True".
            If Not r.RestrictDays = True Then Return True
            ' Sunday is 1 and Friday is 6 and reads Day6, while Saturday's 7 falls to Case Else
            ' and reads Day7.
            Select Case Weekday(Now, FirstDayOfWeek.Sunday)
                Case 1
                    Return r.Day1
                Case 2
                    Return r.Day2
                Case 3
                    Return r.Day3
                Case 4
                    Return r.Day4
                Case 5
                    Return r.Day5
                Case 6
                    Return r.Day6
                Case Else
                    Return r.Day7
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(RegularMenuWeekdayConverter))
            Return True
        End Try
    End Function
End Class
