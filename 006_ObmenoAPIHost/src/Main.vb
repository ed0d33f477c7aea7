Imports Topshelf
Imports Microsoft.Owin.Hosting

Module Main
    ''' <summary>
    ''' Holds the dictionary returned by JobProcessingManager.Instance.Processors when the module
    ''' initializes, so the hub and anything else reading that property work on the same set of
    ''' running processors, keyed by job UniqueID.
    ''' </summary>
    Public ExecutingJobs As Generic.Dictionary(Of String, Obmeno.Core.JobProcessors.BaseJobProcessor) = Obmeno.API.Services.JobProcessingManager.Instance.Processors

    Function Main(args As String()) As Integer
        ' Runs before HostFactory.Run so messages logged while the service starts already reach
        ' the console.
        InitLogger()
        ' HostFactory.Run blocks until the service stops; its TopshelfExitCode is converted to an
        ' integer and becomes the process exit code.
        Dim hostCode As TopshelfExitCode = HostFactory.Run(Sub(x)
                                                                x.Service(Of HostService)(Sub(s)
                                                                                              ' Topshelf builds a single HostService and calls
                                                                                              ' Start when the service starts and Stop when it
                                                                                              ' stops.
                                                                                              s.ConstructUsing(Function() New HostService)
                                                                                              s.WhenStarted(Sub(service) service.Start())
                                                                                              s.WhenStopped(Sub(service) service.Stop())
                                                                                          End Sub)
                                                                x.SetServiceName("ObmenoAPIServer")
                                                                x.SetDisplayName("Obmeno API Server")
                                                                x.SetDescription("Obmeno API Server Instance")
                                                                ' When installed as a Windows service, it is
                                                                ' registered to start automatically.
                                                                x.StartAutomatically()
                                                            End Sub)
        Return CInt(hostCode)
    End Function

    Public Sub InitLogger()
        ' Writes only the message to the console and ignores the level.
        Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.ExtraLoggerMethod = Sub(Level, Message) Console.WriteLine(Message)
    End Sub
End Module
