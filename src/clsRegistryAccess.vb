Class clsRegistryAccess
    ''' <summary>
    ''' Each field starts as the matching shared root key from Microsoft.Win32.Registry, so every
    ''' getter returns that root until its setter replaces it, and separate instances begin by
    ''' pointing at the same root objects.
    ''' </summary>
    Private mRegClassesRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
    Private mRegCurrentConfig As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentConfig
    Private mRegCurrentUser As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
    Private mRegDynData As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.DynData
    Private mRegLocalMachine As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
    Private mRegPerformanceData As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.PerformanceData
    Private mRegUsers As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.Users

    ''' <summary>
    ''' Each property reads and writes only its own field; the setter stores whatever key it is
    ''' given with no check, so a Nothing or non-root key comes back unchanged from later reads.
    ''' </summary>
    Friend Property regClassesRoot() As Microsoft.Win32.RegistryKey
        Get
            Return mRegClassesRoot
        End Get
        Set(ByVal value As Microsoft.Win32.RegistryKey)
            ' Assigning a new key only replaces the reference; the previous key is not closed or
            ' disposed here.
            mRegClassesRoot = value
        End Set
    End Property
    Friend Property regCurrentConfig() As Microsoft.Win32.RegistryKey
        Get
            Return mRegCurrentConfig
        End Get
        Set(ByVal value As Microsoft.Win32.RegistryKey)
            mRegCurrentConfig = value
        End Set
    End Property
    Friend Property regCurrentUser() As Microsoft.Win32.RegistryKey
        Get
            Return mRegCurrentUser
        End Get
        Set(ByVal value As Microsoft.Win32.RegistryKey)
            mRegCurrentUser = value
        End Set
    End Property
    Friend Property regDynData() As Microsoft.Win32.RegistryKey
        Get
            Return mRegDynData
        End Get
        Set(ByVal value As Microsoft.Win32.RegistryKey)
            mRegDynData = value
        End Set
    End Property
    Friend Property regLocalMachine() As Microsoft.Win32.RegistryKey
        Get
            Return mRegLocalMachine
        End Get
        Set(ByVal value As Microsoft.Win32.RegistryKey)
            mRegLocalMachine = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the five Friend properties above, this one and regUsers are Public, so code outside
    ''' the assembly can also read or swap these two roots.
    ''' </summary>
    Public Property regPerformanceData() As Microsoft.Win32.RegistryKey
        Get
            Return mRegPerformanceData
        End Get
        Set(ByVal value As Microsoft.Win32.RegistryKey)
            mRegPerformanceData = value
        End Set
    End Property
    Public Property regUsers() As Microsoft.Win32.RegistryKey
        Get
            Return mRegUsers
        End Get
        Set(ByVal value As Microsoft.Win32.RegistryKey)
            mRegUsers = value
        End Set
    End Property

End Class
