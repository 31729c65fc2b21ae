''' <summary>
''' Another name of DalneTra.KnownPropertyChangedArgs, the one holder of the change notices.
''' </summary>
Public NotInheritable Class DeliveriesChangedConsts
    Inherits Global.DalneTra.KnownPropertyChangedArgs
End Class
