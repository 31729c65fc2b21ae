''' <summary>
''' Another name of DalneTra.KnownPropertyChangedArgs, the one holder of the change notices.
''' </summary>
Public NotInheritable Class TranslatedTextProperty
    Inherits Global.DalneTra.KnownPropertyChangedArgs
End Class
