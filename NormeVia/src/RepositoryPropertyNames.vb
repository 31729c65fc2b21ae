Namespace Global.DalneTra
    ''' <summary>
    ''' Another name of DalneTra.KnownPropertyChangedArgs, the one holder of the change notices.
    ''' </summary>
    Public NotInheritable Class RepositoryPropertyNames
        Inherits Global.DalneTra.KnownPropertyChangedArgs
    End Class
End Namespace
