''' <summary>
''' The created object is returned untyped, so callers must cast it.
''' </summary>
Public Interface AxAppDomainStarter

    '''<summary>Creates a SynchronizationChecker object. It will be put on principal appdomain</summary>
    Function CreateSyncObject() As Object

End Interface
