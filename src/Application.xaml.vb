Class Application
    ''' <summary>
    ''' Each read builds a new AssemblyInfo over the executing assembly; nothing is cached.
    ''' </summary>
    Friend ReadOnly Property Info As ApplicationServices.AssemblyInfo
        <DebuggerHidden()> Get
            Return New ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

    ' Application-level events, such as Startup, Exit, and DispatcherUnhandledException
    ' can be handled in this file.
End Class
