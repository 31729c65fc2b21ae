' Lets code outside the dependency-injection constructors reach view models by type, through one
' Shared function per view model that asks the CommunityToolkit Ioc.Default provider for it. The
' class keeps no fields, and its functions do not call one another; the process-wide Ioc.Default
' is the only state they share. Every function repeats the same shape of Try, GetRequiredService,
' Catch, log and Return Nothing, so they differ only in the type they request. The Imports bring
' the view model namespaces into scope so the short type names resolve.
Imports NormeVia.ViewModels.CustomerInfo
Imports NormeVia.ViewModels.Settle
Imports NormeVia.ViewModels.SmsEditor
Imports NormeVia.ViewModels.OrderEntry
Imports SettingsHelpers
Imports NormeVia.ViewModels.GiftCards
Imports NormeVia.ViewModels.CreditCards
Imports CommunityToolkit.Mvvm.DependencyInjection

''' <summary>
''' Static lookups for view models held in Ioc.Default. Each lookup logs the exception and returns
''' Nothing instead of throwing when resolution fails, so every caller must check for Nothing before
''' use. Ioc.Default must be configured before the first call, or every lookup here fails this way.
''' Whether a call returns a shared or a new instance depends on how the type was registered, not on
''' this class.
''' </summary>
Public Class ServiceReferences

    Public Shared Function AgeVerificationRef() As AgeVerificationViewModel
        ' GetRequiredService throws instead of returning Nothing when the type is not registered
        ' or when building it or one of its dependencies fails. Both cases end up in the Catch
        ' below.
        Try
            ' Each lookup has its own Try, so one failed registration does not affect the others.
            Return Ioc.Default.GetRequiredService(Of AgeVerificationViewModel)()
        Catch ex As Exception
            ' The log is the only record of the cause, because the caller receives just Nothing.
            ErrorLog.WriteErrorLog(ex)
            ' A caller that reads a member straight off the result gets a NullReferenceException
            ' after a failed lookup.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Nothing is cached in this class, so each call goes back to the provider. After a failed
    ''' lookup, the next call tries again and writes another log entry, so a caller that retries in
    ''' a loop adds one log entry per attempt.
    ''' </summary>
    Public Shared Function BarTabStartRef() As BarTabStartViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of BarTabStartViewModel)()
        Catch ex As Exception
            ' If WriteErrorLog itself throws, that exception is raised from inside the Catch and
            ' is not handled by this Try, so it reaches the caller instead of Nothing.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function CloudBedsRef() As CloudbedsViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of CloudbedsViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    Public Shared Function CreditCardsRef() As CreditCardsViewModel
        Try
            ' GetRequiredService(Of T) already returns T, so no cast is needed. The generic
            ' argument alone decides which registration is looked up, so it has to change together
            ' with the declared return type.
            Return Ioc.Default.GetRequiredService(Of CreditCardsViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function CustomerInfoRef() As CustomerInfoViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of CustomerInfoViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function DateTimeSelectionRef() As DateTimeSelectionViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of DateTimeSelectionViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function DeliveriesRef() As DeliveriesViewModel
        ' A registration cycle, where two view models each need the other in their constructors,
        ' makes the provider throw during resolution, and that too ends in the Catch below as
        ' Nothing.
        Try
            Return Ioc.Default.GetRequiredService(Of DeliveriesViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function EmployeeMessagesRef() As EmployeeMessagesViewModel
        ' If a registered view model's constructor calls another Ref function here, a failure in
        ' that inner lookup is logged and yields Nothing inside the constructor. The outer lookup
        ' still succeeds, so the outer object can be built holding Nothing where it expected a
        ' view model.
        Try
            Return Ioc.Default.GetRequiredService(Of EmployeeMessagesViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function GiftCardsRef() As GiftCardsViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of GiftCardsViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function LoginRef() As LoginViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of LoginViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function MainWindowRef() As MainWindowViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of MainWindowViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Function ManagerRef() As ManagerViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of ManagerViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Function NoSaleRef() As NoSaleViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of NoSaleViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function OnScreenKeyboardRef() As OnScreenKeyboardViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of OnScreenKeyboardViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function OnScreenNumberPadRef() As OnScreenNumberPadViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of OnScreenNumberPadViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' When the type is registered as transient, each successful call builds a fresh object. State
    ''' set on one result is then not visible through the next call, so callers that need the same
    ''' instance must keep the reference they got.
    ''' </summary>
    Public Shared Function OrderEntryRef() As OrderEntryViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of OrderEntryViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function OrdersListRef() As OrdersListViewModel
        ' Because the exception is caught here, a caller that wraps this call in its own Try never
        ' sees a resolution failure. Its own Catch runs only for errors in its own code, and it
        ' must test the result for Nothing instead.
        Try
            Return Ioc.Default.GetRequiredService(Of OrdersListViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function PayoutRef() As PayoutViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of PayoutViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Function ReservationsRef() As ReservationsViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of ReservationsViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function RoomChargeRef() As RoomChargeViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of RoomChargeViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resolves the designer view model, which is a different type from the one
    ''' SeatingChartXamarinRef returns.
    ''' </summary>
    Public Shared Function SeatingChartRef() As SeatingChartDesignerViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of SeatingChartDesignerViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The two seating chart lookups ask for different types and succeed or fail independently. A
    ''' screen that uses both must check each result for Nothing on its own.
    ''' </summary>
    Public Shared Function SeatingChartXamarinRef() As SeatingChartXamarinViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of SeatingChartXamarinViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Function SettleScreenRef() As SettleScreenViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of SettleScreenViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function SmsEditorRef() As SmsEditorViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of SmsEditorViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function TableStatusRef() As TableStatusViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of TableStatusViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function TimeClockRef() As TimeClockViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of TimeClockViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Function TransactionButtonsRef() As TransactionButtonsViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of TransactionButtonsViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Function UberEatsRef() As UberEatsViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of UberEatsViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A new view model needs both its own registration in Ioc.Default and a function of this same
    ''' shape here. Adding only the function makes it log and return Nothing on every call.
    ''' </summary>
    Public Shared Function WebOrderStatusRef() As WebOrderStatusViewModel
        Try
            Return Ioc.Default.GetRequiredService(Of WebOrderStatusViewModel)()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
