Namespace NormeViaStandard
    ''' <summary>
    ''' Another name of DalneTra.KnownPropertyChangedArgs, the one holder of the change notices.
    ''' </summary>
    Public NotInheritable Class PropertyNames
        Inherits Global.DalneTra.KnownPropertyChangedArgs
    End Class
End Namespace
