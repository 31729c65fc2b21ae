' Loads rewards configuration from settings and lists, adds and deletes rewards rules through a
' fresh AppDBContext per call, disposing it before returning. No state is shared between calls, so
' they may run in any order. Every method catches all exceptions, logs them with WriteErrorLog and
' returns a sentinel instead: Nothing for the settings and rule list, 0 for the add and delete
' results.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

Namespace Rewards
    Public Class RewardsHelpers

        Public Shared Async Function RewardsSettings() As Task(Of LormeTia.RewardsServiceSettings)
            Try
                Dim result As New LormeTia.RewardsServiceSettings
                With result
                    .IsEnabled = Await PosExtensions.Utilities.MiscUtilities.GetBool("RewardsEnabled")
                    .Url = Await PosExtensions.Utilities.MiscUtilities.GetString("RewardsServiceUrl")
                    ' CInt rounds a fractional value to the nearest integer, ties to even (2.5
                    ' becomes 2), and throws on overflow, which the catch below handles.
                    .Method = CInt(Await PosExtensions.Utilities.MiscUtilities.GetNumeric("RewardsMethod"))
                    .AmountPerPoint = Await PosExtensions.Utilities.MiscUtilities.GetNumeric("RewardsAmountPerPoint")
                    .DeductTax = Await PosExtensions.Utilities.MiscUtilities.GetBool("RewardsDeductTax")
                    .DeductSurcharge = Await PosExtensions.Utilities.MiscUtilities.GetBool("RewardsDeductSurcharge")
                    .DeductGratuities = Await PosExtensions.Utilities.MiscUtilities.GetBool("RewardsDeductGratuities")
                    .DeductDeliveryCharge = Await PosExtensions.Utilities.MiscUtilities.GetBool("RewardsDeductDeliveryCharge")
                    .UseLegacyLoyaltyCardService = Await PosExtensions.Utilities.MiscUtilities.GetBool("UseLegacyLoyaltyCardService")
                End With
                Return result
            Catch ex As Exception
                ' A single failed read discards the whole object, so callers get Nothing rather
                ' than partially filled settings.
                WriteErrorLog(ex)
                Return Nothing
            End Try
        End Function

        Public Shared Async Function GetRewardsRules() As Task(Of IEnumerable(Of LormeTia.RewardsRule))
            Try
                Using db As New LormeTia.AppDBContext
                    ' The list is materialized before the context is disposed, so callers can
                    ' enumerate it afterwards.
                    Return Await db.RewardsRules.ToListAsync
                End Using
            Catch ex As Exception
                WriteErrorLog(ex)
                Return Nothing
            End Try
        End Function

        Public Shared Async Function AddRewardsRule(rewardsRule As LormeTia.RewardsRule) As Task(Of Integer)
            Try
                Dim entry As LormeTia.RewardsRule
                Using db As New LormeTia.AppDBContext
                    entry = db.RewardsRules.Add(rewardsRule)
                    Await db.SaveChangesAsync
                End Using
                ' Id is read after the save, so a key assigned by the database on insert is what
                ' gets returned.
                Return entry.Id
            Catch ex As Exception
                WriteErrorLog(ex)
                Return 0
            End Try
        End Function

        Public Shared Async Function DeleteRewardsRule(rewardsRule As LormeTia.RewardsRule) As Task(Of Integer)
            Try
                Dim selected As LormeTia.RewardsRule
                Using db As New LormeTia.AppDBContext
                    ' Attaching first lets Remove accept a rule loaded by another, already
                    ' disposed context; the save then deletes it by key.
                    db.RewardsRules.Attach(rewardsRule)
                    selected = db.RewardsRules.Remove(rewardsRule)
                    Await db.SaveChangesAsync
                End Using
                ' 0 from the catch signals failure, for example when no stored row matches the
                ' rule.
                Return selected.Id
            Catch ex As Exception
                WriteErrorLog(ex)
                Return 0
            End Try
        End Function

    End Class
End Namespace
