''' <summary>
''' Takes all its behaviour from BaseViewModel and adds only an empty constructor.
''' </summary>
Public Class RoomChargeViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel
    ''' <summary>
    ''' Runs only the base class's parameterless constructor, which Visual Basic calls implicitly.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
