' Exposes five lookup lists of the repository interface as read-only properties, each of which
' synchronously waits on a matching asynchronous Get method. Each property read calls that method
' again.
Imports System.ComponentModel
Imports LormeTia
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports Xamarin.Essentials
Imports System.Net.Http
Imports Xamarin.Forms

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository
    Public ReadOnly Property VisibilityValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.VisibilityValueList
        Get
            ' Task.Run starts the async call on a thread-pool thread, so its awaits do not need
            ' the caller's synchronization context while .Result blocks the caller; a failure
            ' surfaces as an AggregateException.
            Return Task.Run(Async Function() Await GetVisibilityValueList()).Result
        End Get
    End Property
    Public ReadOnly Property AvailabilityValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.AvailabilityValueList
        Get
            Return Task.Run(Async Function() Await GetAvailabilityValueList()).Result
        End Get
    End Property
    Public ReadOnly Property RevenueCentersValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.RevenueCentersValueList
        Get
            Return Task.Run(Async Function() Await GetRevenueCentersValueList()).Result
        End Get
    End Property
    Public ReadOnly Property MenuTypeValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.MenuTypeValueList
        Get
            Return Task.Run(Async Function() Await GetMenuTypeValueList()).Result
        End Get
    End Property
    Public ReadOnly Property AgeVerificationValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.AgeVerificationValueList
        Get
            ' As with the other lists, a read from the UI thread holds that thread until the fetch
            ' completes.
            Return Task.Run(Async Function() Await GetAgeVerificationValueList()).Result
        End Get
    End Property

End Class
