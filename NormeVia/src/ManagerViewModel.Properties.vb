' Holds the manager screen's bindable state and a few click handlers for the partial
' ManagerViewModel. InitializeProperties fills the shared objects and collections with empty
' instances, which the handlers later read and change. SaveNotes and SpecialEventButtonClicked
' send EndOfDayInfo through Dataservice.HttpClient and then set confirmation flags on that same
' object. The employee banking handler picks a user from EmployeeBankingList and derives the
' end-shift state from it. Every method wraps its body in Try/Catch and passes any exception to
' ErrorLog with the current method name, without rethrowing. The properties share one setter
' pattern: return early on an unchanged value, store it, then raise OnPropertyChanged so bound
' views refresh.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports Xamarin.Forms

Partial Public Class ManagerViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Assigns a fixed literal string to each of the six WeatherImagePathData slots; nothing here
    ''' chooses between them or changes them later. If any assignment throws, the later ones are
    ''' skipped and the exception is only logged, so some slots can keep their earlier values.
    ''' </summary>
    Private Sub SetWeatherImagePathData()
        Try
            WeatherImagePathData1 = "F1 M 31,16C 33.7614,16 36,18.2386 36,21C 36,23.7615 33.7615,26 30.9797,26L 14.5,26.0001C 13.1193,26 12,24.8807 12,23.5C 12,22.2758 12.8799,21.2572 14.0417,21.042L 14,20.5C 14,18.6206 15.4814,17.0872 17.3402,17.0036C 18.1629,14.6713 20.3863,13 23,13C 25.4816,13 27.6113,14.5065 28.5245,16.6549C 29.2543,16.2382 30.0994,16 31,16 Z M 15.6667,30.5C 16,29.5 16.6667,28.5 17.3333,27.5C 18,28.5 18.6667,29.5 19,30.5C 19.3333,31.5 19.3333,32.5 18.6667,33C 18,33.5 16.6667,33.5 16,33C 15.3333,32.5 15.3333,31.5 15.6667,30.5 Z M 22,32C 22.3333,31 23,30 23.6667,29C 24.3333,30 25,31 25.3333,32C 25.6667,33 25.6667,34 25,34.5C 24.3333,35 23,35 22.3333,34.5C 21.6667,34 21.6667,33 22,32 Z M 27.6667,29.5C 28,28.5 28.6667,27.5 29.3333,26.5C 30,27.5 30.6667,28.5 31,29.5C 31.3333,30.5 31.3333,31.5 30.6667,32C 30,32.5 28.6667,32.5 28,32C 27.3333,31.5 27.3333,30.5 27.6667,29.5 Z "
            WeatherImagePathData2 = "F1 M 49.0833,41.1667C 53.4555,41.1667 57,44.7111 57,49.0833C 57,53.4556 53.4557,56.9999 49.0511,56.9999L 22.9583,57.0001C 20.7722,57 19,55.2278 19,53.0417C 19,51.1033 20.3931,49.4904 22.2328,49.1497L 22.1667,48.2916C 22.1667,45.316 24.5123,42.8879 27.4553,42.7556C 28.7579,39.0629 32.2783,36.4166 36.4167,36.4166C 40.3459,36.4166 43.7179,38.802 45.1637,42.2035C 46.3193,41.5437 47.6573,41.1667 49.0833,41.1667 Z M 61.9265,41.022L 57.7704,41.9762C 56.7238,40.7368 55.3533,39.7798 53.7893,39.2359L 53.7924,36.8188L 61.9265,41.022 Z M 14.0735,34.978L 22.9993,32.9288C 22.3291,34.9052 22.0442,37.0273 22.2076,39.1813L 14.0735,34.978 Z M 23.2183,18.9445L 30.9775,23.8062C 29.0371,24.7634 27.3565,26.089 25.9983,27.67L 23.2183,18.9445 Z M 41.022,14.0735L 43.0712,22.9993C 41.0948,22.3292 38.9728,22.0443 36.8187,22.2077L 41.022,14.0735 Z M 57.0555,23.2183L 52.1938,30.9775C 51.2366,29.0372 49.911,27.3566 48.3301,25.9984L 57.0555,23.2183 Z M 38,25.3334C 44.9956,25.3334 50.6666,31.0044 50.6666,38L 50.6458,38.7325C 49.0537,38.7567 47.5602,39.1883 46.2653,39.9278C 44.5971,36.0029 40.7063,33.2505 36.1727,33.2505C 31.3976,33.2505 27.3357,36.3039 25.8328,40.5648L 25.5962,40.5798C 25.4239,39.7469 25.3333,38.884 25.3333,38C 25.3333,31.0044 31.0044,25.3334 38,25.3334 Z "
            WeatherImagePathData3 = "F1 M 49.0833,25.3333C 53.4555,25.3333 57,28.8777 57,33.2499C 57,37.6222 53.4557,41.1665 49.0511,41.1665L 46.3853,41.1665C 45.5086,42.281 44.6428,42.9667 44.3333,42.75C 44.1034,42.589 44.2366,41.969 44.6268,41.1666L 36.8853,41.1666C 36.0086,42.281 35.1428,42.9667 34.8333,42.75C 34.6034,42.589 34.7366,41.969 35.1268,41.1666L 27.3853,41.1666C 26.5085,42.281 25.6428,42.9667 25.3333,42.75C 25.1034,42.589 25.2366,41.969 25.6268,41.1667L 22.9583,41.1667C 20.7722,41.1666 19,39.3944 19,37.2083C 19,35.2699 20.3931,33.657 22.2328,33.3163L 22.1667,32.4582C 22.1667,29.4826 24.5123,27.0545 27.4553,26.9222C 28.7579,23.2295 32.2783,20.5832 36.4167,20.5832C 40.3459,20.5832 43.7179,22.9686 45.1637,26.3701C 46.3193,25.7103 47.6573,25.3333 49.0833,25.3333 Z M 23.3345,47.1807C 24.3376,45.7481 25.4411,44.79 25.7993,45.0408C 26.1574,45.2916 25.6346,46.6562 24.6315,48.0888C 23.6283,49.5215 22.5248,50.4795 22.1666,50.2287C 21.8085,49.978 22.3313,48.6133 23.3345,47.1807 Z M 20.1678,53.952C 21.1709,52.5193 22.2745,51.5613 22.6326,51.8121C 22.9908,52.0629 22.4679,53.4275 21.4648,54.8601C 20.4617,56.2927 19.3581,57.2508 19,57C 18.6418,56.7492 19.1647,55.3846 20.1678,53.952 Z M 29.6678,44.014C 30.6709,42.5814 31.7745,41.6233 32.1326,41.8741C 32.4908,42.1249 31.9679,43.4896 30.9648,44.9222C 29.9617,46.3548 28.8581,47.3128 28.5,47.0621C 28.1418,46.8113 28.6647,45.4466 29.6678,44.014 Z M 26.5011,50.7853C 27.5043,49.3527 28.6078,48.3946 28.966,48.6454C 29.3241,48.8962 28.8013,50.2608 27.7981,51.6935C 26.795,53.1261 25.6915,54.0841 25.3333,53.8334C 24.9752,53.5826 25.498,52.2179 26.5011,50.7853 Z M 32.8345,47.1807C 33.8376,45.748 34.9411,44.79 35.2993,45.0408C 35.6574,45.2915 35.1346,46.6562 34.1315,48.0888C 33.1283,49.5214 32.0248,50.4795 31.6666,50.2287C 31.3085,49.9779 31.8313,48.6133 32.8345,47.1807 Z M 29.6678,53.952C 30.6709,52.5193 31.7745,51.5613 32.1326,51.8121C 32.4908,52.0628 31.9679,53.4275 30.9648,54.8601C 29.9617,56.2927 28.8581,57.2508 28.5,57C 28.1418,56.7492 28.6647,55.3846 29.6678,53.952 Z M 39.1678,44.014C 40.1709,42.5814 41.2745,41.6233 41.6326,41.8741C 41.9908,42.1249 41.4679,43.4895 40.4648,44.9222C 39.4617,46.3548 38.3581,47.3128 38,47.062C 37.6418,46.8113 38.1647,45.4466 39.1678,44.014 Z M 36.0011,50.7853C 37.0043,49.3527 38.1078,48.3946 38.466,48.6454C 38.8241,48.8962 38.3013,50.2608 37.2981,51.6934C 36.295,53.1261 35.1915,54.0841 34.8333,53.8333C 34.4752,53.5826 34.998,52.2179 36.0011,50.7853 Z M 42.3345,47.1807C 43.3376,45.748 44.4411,44.79 44.7993,45.0408C 45.1575,45.2915 44.6346,46.6562 43.6315,48.0888C 42.6283,49.5214 41.5248,50.4795 41.1667,50.2287C 40.8085,49.9779 41.3313,48.6133 42.3345,47.1807 Z M 39.1678,53.9519C 40.171,52.5193 41.2745,51.5613 41.6326,51.812C 41.9908,52.0628 41.4679,53.4275 40.4648,54.8601C 39.4617,56.2927 38.3581,57.2508 38,57C 37.6418,56.7492 38.1647,55.3846 39.1678,53.9519 Z M 48.6678,44.014C 49.671,42.5814 50.7745,41.6233 51.1326,41.8741C 51.4908,42.1249 50.9679,43.4895 49.9648,44.9221C 48.9617,46.3548 47.8581,47.3128 47.5,47.062C 47.1418,46.8113 47.6647,45.4466 48.6678,44.014 Z M 45.5012,50.7853C 46.5043,49.3527 47.6078,48.3946 47.966,48.6454C 48.3241,48.8962 47.8013,50.2608 46.7981,51.6934C 45.795,53.1261 44.6915,54.0841 44.3333,53.8333C 43.9752,53.5826 44.498,52.2179 45.5012,50.7853 Z "
            WeatherImagePathData4 = "M 49.0833,23.75C 53.4555,23.75 57,27.2945 57,31.6667C 57,36.0389 53.4557,39.5832 49.0511,39.5833L 22.9583,39.5834C 20.7722,39.5833 19,37.8111 19,35.625C 19,33.6867 20.3931,32.0738 22.2328,31.733L 22.1667,30.8749C 22.1667,27.8993 24.5123,25.4713 27.4553,25.3389C 28.7579,21.6462 32.2783,18.9999 36.4167,18.9999C 40.3459,18.9999 43.7179,21.3853 45.1637,24.7869C 46.3193,24.127 47.6573,23.75 49.0833,23.75 Z M 20.4785,45.8657L 24.6262,45.4298L 22.1748,42.0558L 23.4558,41.1252L 25.9071,44.4991L 27.6034,40.6892L 29.0498,41.3332L 27.3535,45.1431L 31.5012,44.7072L 31.6667,46.2818L 27.519,46.7178L 29.9704,50.0918L 28.6894,51.0224L 26.2381,47.6484L 24.5418,51.4583L 23.0954,50.8143L 24.7917,47.0044L 20.644,47.4404L 20.4785,45.8657 Z M 42.7178,47.3619L 46.7462,46.2825L 43.7972,43.3335L 44.9168,42.2139L 47.8658,45.1629L 48.9452,41.1345L 50.4746,41.5443L 49.3952,45.5727L 53.4235,44.4933L 53.8333,46.0227L 49.805,47.1021L 52.7539,50.051L 51.6343,51.1706L 48.6854,48.2216L 47.606,52.25L 46.0766,51.8402L 47.156,47.8119L 43.1276,48.8912L 42.7178,47.3619 Z M 32.0303,53.7273L 36.0587,52.648L 33.1097,49.699L 34.2293,48.5794L 37.1783,51.5284L 38.2577,47.5L 39.787,47.9098L 38.7076,51.9382L 42.736,50.8588L 43.1458,52.3882L 39.1174,53.4676L 42.0664,56.4165L 40.9468,57.5361L 37.9979,54.5871L 36.9185,58.6155L 35.3891,58.2057L 36.4685,54.1773L 32.4401,55.2567L 32.0303,53.7273 Z "
            WeatherImagePathData5 = "M 61.9265,41.022L 53.0007,43.0713C 53.6708,41.0949 53.9557,38.9728 53.7924,36.8188L 61.9265,41.022 Z M 52.7817,57.0555L 45.0225,52.1939C 46.9628,51.2366 48.6434,49.9111 50.0017,48.3301L 52.7817,57.0555 Z M 34.978,61.9265L 32.9287,53.0007C 34.9051,53.6708 37.0272,53.9557 39.1812,53.7924L 34.978,61.9265 Z M 18.9445,52.7817L 23.8061,45.0225C 24.7634,46.9629 26.0889,48.6435 27.6699,50.0017L 18.9445,52.7817 Z M 14.0735,34.978L 22.9993,32.9288C 22.3292,34.9052 22.0443,37.0272 22.2076,39.1812L 14.0735,34.978 Z M 23.2183,18.9445L 30.9775,23.8062C 29.0371,24.7634 27.3565,26.0889 25.9983,27.6699L 23.2183,18.9445 Z M 41.022,14.0735L 43.0712,22.9993C 41.0948,22.3292 38.9728,22.0443 36.8188,22.2076L 41.022,14.0735 Z M 57.0555,23.2183L 52.1938,30.9775C 51.2366,29.0371 49.9111,27.3566 48.3301,25.9983L 57.0555,23.2183 Z M 38,25.3333C 44.9956,25.3333 50.6667,31.0044 50.6667,38C 50.6667,44.9956 44.9956,50.6667 38,50.6667C 31.0044,50.6667 25.3333,44.9956 25.3333,38C 25.3333,31.0044 31.0044,25.3333 38,25.3333 Z "
            WeatherImagePathData6 = "F1 M 49.0833,23.7499C 53.4555,23.7499 57,27.2944 57,31.6666C 57,36.0389 53.4557,39.5831 49.0511,39.5832L 22.9583,39.5833C 20.7722,39.5833 19,37.811 19,35.6249C 19,33.6866 20.3931,32.0737 22.2328,31.733L 22.1667,30.8749C 22.1667,27.8992 24.5123,25.4712 27.4553,25.3389C 28.7579,21.6462 32.2783,18.9999 36.4167,18.9999C 40.3459,18.9999 43.7179,21.3852 45.1637,24.7868C 46.3193,24.127 47.6573,23.7499 49.0833,23.7499 Z M 49.875,41.1667L 43.9375,47.1042L 49.2153,47.1042L 38.6597,57L 42.8819,49.0833L 38,49.0833L 43.2778,41.1667L 49.875,41.1667 Z M 34.4375,41.1667L 29.0937,46.5104L 33.8437,46.5104L 24.3437,55.4167L 28.1437,48.2917L 23.75,48.2917L 28.5,41.1667L 34.4375,41.1667 Z "
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>
    ''' Sends the whole EndOfDayInfo object through UpdateNotes, then shows the weather panel and
    ''' the notes confirmation on that same object. Both flags are set only after UpdateNotes
    ''' returns without throwing. A failed save therefore leaves the confirmation hidden and only
    ''' writes to the error log, so the user gets no confirmation for it.
    ''' </summary>
    Public Sub SaveNotes()
        Try
            Dataservice.HttpClient.UpdateNotes(EndOfDayInfo)
            EndOfDayInfo.WeatherVisible = True
            EndOfDayInfo.NotesConfirmationVisible = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Handles an end-shift click for the user whose UserGuid equals the argument; the loop stops
    ''' at the first match. If no user matches, EmployeeBankingSelectedUserInfo keeps whatever it
    ''' held before, and the steps after the loop still run against that earlier selection.
    ''' EndShiftVisible is set to True in both cases.
    ''' </summary>
    Private Sub EmployeeBankingEndShiftButtonClicked(UserGuid As String)
        Try
            For Each user In EmployeeBankingList
                If user.UserGuid = UserGuid Then
                    ' The chosen user becomes the shared selection that the end-shift panel binds
                    ' to and that the lines after the loop read.
                    EmployeeBankingSelectedUserInfo = user
                    ' Copies the button state from the selected user's liability report at the
                    ' moment of selection; it is a one-time Boolean copy taken here, not a link to
                    ' the report.
                    EndShiftButtonEnabled = EmployeeBankingSelectedUserInfo.LiabilityReport.EndShiftButtonEnabled
                    ' Drivers get the driver message and every other user gets the server message.
                    EndShiftMessage = If(user.IsDriver, TT_ENDSHIFTDRIVERMESSAGE, TT_ENDSHIFTSERVERMESSAGE)
                    Exit For
                End If
            Next

            For Each openOrder In EmployeeBankingSelectedUserInfo.LiabilityReport.OpenOrders
            Next

            ' Opens the end-shift panel only after the selection, button state and message are
            ' set, so its bindings read the new values when it appears.
            EndShiftVisible = True


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' Prints the given text again under the fixed title "end shift report"; the text is passed
    ''' through unchanged.
    ''' </summary>
    Private Sub EmployeeBankingEndShiftReprintButtonClicked(textReport As String)
        Try
            MiniReportFormat.PrintMiniReport(textReport, "end shift report")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen event's id and description on EndOfDayInfo, sends that object to the
    ''' server, then reveals the weather panel and the event confirmation. The fields are set before
    ''' the update call so the object sent already carries them. The two flags follow only if the
    ''' call returns without an exception.
    ''' </summary>
    Public Sub SpecialEventButtonClicked(specialEventId As Integer)
        Try
            ' Takes the description of the first event whose id matches. Example: with events {3:
            ' "Concert", 5: "Holiday"}, id 5 gives "Holiday". For an id with no entry,
            ' FirstOrDefault yields Nothing, so the description is cleared while the id is still
            ' stored and sent.
            Dim description As String = (From x In EndOfDaySpecialEvents Where x.SpecialEventId = specialEventId Select x.SpecialEventDescription).FirstOrDefault
            EndOfDayInfo.SpecialEventDescription = description
            EndOfDayInfo.SpecialEventId = specialEventId
            Dataservice.HttpClient.UpdateEndOfDaySpecialEvent(EndOfDayInfo)
            EndOfDayInfo.WeatherVisible = True
            EndOfDayInfo.SpecialEventConfirmationVisible = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Records the selected menu item counter id as given; it is not checked against
    ''' MenuItemCounters.
    ''' </summary>
    Private Sub MenuItemCounterItemSelected(ID As Integer)
        Try
            SelectedMenuItemCounterItemId = ID
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

  ''' <summary>
  ''' Gives each shared object and collection a fresh empty instance, so bindings and handlers have
  ''' something to read before any data is loaded. If one constructor throws, the assignments after
  ''' it are skipped and the error is only logged. Calling this again replaces every instance and
  ''' discards whatever the old ones held.
  ''' </summary>
  Private Sub InitializeProperties()
        Try

            VoidOrdersToPrint = New ObservableCollection(Of Integer)

            SelectedMiniReport = New ManagerMiniReportInfo

            ' Both drawers and the active drawer start as three separate objects;
            ' ActiveCashDrawerInfo is not tied to either drawer here.
            CashDrawer1Info = New CashDrawerResetInfo
            CashDrawer2Info = New CashDrawerResetInfo
            ActiveCashDrawerInfo = New CashDrawerResetInfo

            ' SaveNotes and SpecialEventButtonClicked both write to EndOfDayInfo directly, so it
            ' has to be created here before either of them runs.
            EndOfDayInfo = New EndOfDayInfo

            CashDropToDelete = New CashDropInfo
            CashDropToAdd = New CashDropInfo

            ' A placeholder selection, so the end-shift bindings have an object to read before any
            ' user has been chosen.
            EmployeeBankingSelectedUserInfo = New EmployeeBankingInfo
            EmployeeBankDepositsList = New ObservableCollection(Of EmployeeBankDepositInfo)
            EmployeeBankEndShiftLogList = New ObservableCollection(Of EndShiftLogInfo)
            EmployeeBankDepositToVoid = New EmployeeBankDepositInfo

            ' Starts both menu collections empty; SelectedMenuItemCounterItemId is not reset here.
            MenuItemCounters = New ObservableCollection(Of MenuItemCounter)
            RegularMenuItemsSorted = New ObservableCollection(Of RegularMenu)


            ManagerReportsList = New ObservableCollection(Of ManagerMiniReportInfo)

            ' No drawer count id is selected at start.
            DrawerCountIDSelected = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

#Region "Private Fields"

  ''' <summary>
  ''' Backing field for ZenraRexLogoVisible; in this file only that property's setter writes to it.
  ''' </summary>
  Private _ZenraRexLogoVisible As Boolean

#End Region

#Region "Public Properties"

  ''' <summary>
  ''' Compares with the default comparer for GridLength, which looks at both the length value and
  ''' its unit type. A change of unit alone therefore counts as a new value and raises a
  ''' notification.
  ''' </summary>
  Public Property DrawerCountIDRowHeight As GridLength
    Get
      Return _DrawerCountIDRowHeight
    End Get
    Set(ByVal value As GridLength)
      If EqualityComparer(Of GridLength).Default.Equals(_DrawerCountIDRowHeight, value) Then
        Return
      End If
      _DrawerCountIDRowHeight = value
      OnPropertyChanged(NameOf(DrawerCountIDRowHeight))
    End Set
  End Property

  ''' <summary>
  ''' Reads the flag from Dataservice on every get and refreshes the related text as a side effect,
  ''' so each binding read also updates that text. This property raises no change notification of
  ''' its own, so views only see a new value when they read it again.
  ''' </summary>
  Public ReadOnly Property DebugLogEnabled As Boolean
    Get
      Dim debugEnabled As Boolean = Dataservice.DebugLogEnabled
      SetDebugLogEnabledText()
      Return debugEnabled
    End Get
  End Property


  ''' <summary>
  ''' An empty or Nothing value is replaced with the theme's app name and AppVersion, joined by one
  ''' space. Example: with app name N and version V, setting "" stores "N V".
  ''' </summary>
  Public Property HeaderText As String
    Get
      Return _headerText
    End Get
    Set(value As String)
      ' Uses an ordinal comparison, so a change of letter case counts as a new value. The check
      ' runs before the default is applied: setting "" again while the default is stored passes
      ' the check, stores the same default and raises the notification again.
      If String.Equals(_headerText, value, StringComparison.Ordinal) Then Return
      _headerText = value
      If Len(_headerText) = 0 Then
        _headerText = _theme.GetAppName & " " & AppVersion
      End If

      OnPropertyChanged(NameOf(HeaderText))
    End Set
  End Property

  ''' <summary>
  ''' The startup button text is updated before the notification, so anything reacting to the change
  ''' already sees the matching text.
  ''' </summary>
  Public Property WindowsStartupEnabled As Boolean
    Get
      Return _windowsStartupEnabled
    End Get
    Set(value As Boolean)
      If _windowsStartupEnabled = value Then Return
      _windowsStartupEnabled = value
      SetWindowsStartupButtonText()
      OnPropertyChanged(NameOf(WindowsStartupEnabled))
    End Set
  End Property

  ''' <summary>
  ''' From here on each visibility flag uses the same guard. An unchanged value returns early, so no
  ''' PropertyChanged is raised and bound views are not refreshed for nothing.
  ''' </summary>
  Public Property EndOfDayConfirmationVisible As Boolean
    Get
      Return _EndOfDayConfirmationVisible
    End Get
    Set(ByVal value As Boolean)
      If _EndOfDayConfirmationVisible = value Then Return
      _EndOfDayConfirmationVisible = value
      OnPropertyChanged(NameOf(EndOfDayConfirmationVisible))
    End Set
  End Property

  ''' <summary>
  ''' Stored on its own; nothing in this file sets DrawerResetHideTotalsVisible together with
  ''' DrawerResetReportVisible.
  ''' </summary>
  Public Property DrawerResetHideTotalsVisible As Boolean
    Get
      Return _DrawerResetHideTotalsVisible
    End Get
    Set(ByVal value As Boolean)
      If _DrawerResetHideTotalsVisible = value Then Return
      _DrawerResetHideTotalsVisible = value
      OnPropertyChanged(NameOf(DrawerResetHideTotalsVisible))
    End Set
  End Property

  Public Property DrawerResetReportVisible As Boolean
    Get
      Return _DrawerResetReportVisible
    End Get
    Set(ByVal value As Boolean)
      If _DrawerResetReportVisible = value Then Return
      _DrawerResetReportVisible = value
      OnPropertyChanged(NameOf(DrawerResetReportVisible))
    End Set
  End Property

  ''' <summary>
  ''' Kept apart from EndOfDayConfirmationVisible; neither setter changes the other.
  ''' </summary>
  Public Property EndOfDayReportVisible As Boolean
    Get
      Return _EndOfDayReportVisible
    End Get
    Set(ByVal value As Boolean)
      If _EndOfDayReportVisible = value Then Return
      _EndOfDayReportVisible = value
      OnPropertyChanged(NameOf(EndOfDayReportVisible))
    End Set
  End Property

  Public Property DrawerCountCashInDrawerVisible As Boolean
    Get
      Return _DrawerCountCashInDrawerVisible
    End Get
    Set(ByVal value As Boolean)
      If _DrawerCountCashInDrawerVisible = value Then Return
      _DrawerCountCashInDrawerVisible = value
      OnPropertyChanged(NameOf(DrawerCountCashInDrawerVisible))
    End Set
  End Property

  ''' <summary>
  ''' Setting this flag leaves PrivateBrandedLogoVisible unchanged; the two logo flags are set
  ''' independently.
  ''' </summary>
  Public Property ZenraRexLogoVisible As Boolean
    Get
      Return _ZenraRexLogoVisible
    End Get
    Set(ByVal value As Boolean)
      If _ZenraRexLogoVisible = value Then Return
      _ZenraRexLogoVisible = value
      OnPropertyChanged(NameOf(ZenraRexLogoVisible))
    End Set
  End Property

  Public Property PrivateBrandedLogoVisible As Boolean
    Get
      Return _PrivateBrandedLogoVisible
    End Get
    Set(ByVal value As Boolean)
      If _PrivateBrandedLogoVisible = value Then Return
      _PrivateBrandedLogoVisible = value
      OnPropertyChanged(NameOf(PrivateBrandedLogoVisible))
    End Set
  End Property

  ''' <summary>
  ''' The main menu button flags, from CashDrawers through ShutDown, are plain stored values;
  ''' nothing in this file derives one from another.
  ''' </summary>
  Public Property CashDrawersButtonVisible As Boolean
    Get
      Return _CashDrawersButtonVisible
    End Get
    Set(ByVal value As Boolean)
      If _CashDrawersButtonVisible = value Then Return
      _CashDrawersButtonVisible = value
      OnPropertyChanged(NameOf(CashDrawersButtonVisible))
    End Set
  End Property

  Public Property EndOfDayButtonVisible As Boolean
    Get
      Return _EndOfDayButtonVisible
    End Get
    Set(ByVal value As Boolean)
      If _EndOfDayButtonVisible = value Then Return
      _EndOfDayButtonVisible = value
      OnPropertyChanged(NameOf(EndOfDayButtonVisible))
    End Set
  End Property

  Public Property ReportsButtonVisible As Boolean
    Get
      Return _ReportsButtonVisible
    End Get
    Set(ByVal value As Boolean)
      If _ReportsButtonVisible = value Then Return
      _ReportsButtonVisible = value
      OnPropertyChanged(NameOf(ReportsButtonVisible))
    End Set
  End Property

  Public Property CashDropsButtonVisible As Boolean
    Get
      Return _CashDropsButtonVisible
    End Get
    Set(ByVal value As Boolean)
      If _CashDropsButtonVisible = value Then Return
      _CashDropsButtonVisible = value
      OnPropertyChanged(NameOf(CashDropsButtonVisible))
    End Set
  End Property

  ''' <summary>
  ''' Follows the same pattern; the employee banking handlers above never read this flag.
  ''' </summary>
  Public Property EmployeeBankingButtonVisible As Boolean
    Get
      Return _EmployeeBankingButtonVisible
    End Get
    Set(ByVal value As Boolean)
      If _EmployeeBankingButtonVisible = value Then Return
      _EmployeeBankingButtonVisible = value
      OnPropertyChanged(NameOf(EmployeeBankingButtonVisible))
    End Set
  End Property

  Public Property SystemButtonVisible As Boolean
    Get
      Return _SystemButtonVisible
    End Get
    Set(ByVal value As Boolean)
      If _SystemButtonVisible = value Then Return
      _SystemButtonVisible = value
      OnPropertyChanged(NameOf(SystemButtonVisible))
    End Set
  End Property

  Public Property ShutDownButtonVisible As Boolean
    Get
      Return _ShutDownButtonVisible
    End Get
    Set(ByVal value As Boolean)
      If _ShutDownButtonVisible = value Then Return
      _ShutDownButtonVisible = value
      OnPropertyChanged(NameOf(ShutDownButtonVisible))
    End Set
  End Property

  ''' <summary>
  ''' Controls whether the startup option is shown, while WindowsStartupEnabled holds its on or off
  ''' state; the two are set independently.
  ''' </summary>
  Public Property WindowsStartupVisible As Boolean
    Get
      Return _WindowsStartupVisible
    End Get
    Set(ByVal value As Boolean)
      If _WindowsStartupVisible = value Then Return
      _WindowsStartupVisible = value
      OnPropertyChanged(NameOf(WindowsStartupVisible))
    End Set
  End Property

  ''' <summary>
  ''' Visibility of the cash drawer settings; CashDrawersButtonVisible does not change it.
  ''' </summary>
  Public Property CashDrawerSettingsVisible As Boolean
    Get
      Return _CashDrawerSettingsVisible
    End Get
    Set(ByVal value As Boolean)
      If _CashDrawerSettingsVisible = value Then Return
      _CashDrawerSettingsVisible = value
      OnPropertyChanged(NameOf(CashDrawerSettingsVisible))
    End Set
  End Property

  ''' <summary>
  ''' Same guarded setter; nothing in this file reads this flag after it is set.
  ''' </summary>
  Public Property EventPricingVisible As Boolean
    Get
      Return _EventPricingVisible
    End Get
    Set(ByVal value As Boolean)
      If _EventPricingVisible = value Then Return
      _EventPricingVisible = value
      OnPropertyChanged(NameOf(EventPricingVisible))
    End Set
  End Property

#End Region

End Class
