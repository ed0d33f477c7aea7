Imports Obmeno.Core
Imports Obmeno.Core.JobProcessors
Imports Obmeno.Core.Settings
Imports Obmeno.API.Services

Namespace Obmeno.API
''' <summary>
''' What the routes of this server share: its id, the jobs it runs now (the one store of running
''' processors, JobProcessingManager) and the product code that its licence is held under.
''' </summary>
Public Module Helpers

    ''' <summary>
    ''' A new id each time the server starts.
    ''' </summary>
    Public ReadOnly ServerGUID As String = Guid.NewGuid().ToString()

    ''' <summary>
    ''' A copy of the list of the processors running now (those that have taken their job), so it
    ''' can be read while jobs start and complete.
    ''' </summary>
    Public ReadOnly Property RunningJobs As List(Of BaseJobProcessor)
        Get
            SyncLock JobProcessingManager.Instance.Processors
                Return JobProcessingManager.Instance.Processors.Values.Where(Function(p) p.Job IsNot Nothing).ToList()
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' The product code that the desktop program keeps in the shared settings.
    ''' </summary>
    Public ReadOnly Property ProductCode As String
        Get
            Return ObmenoCoreSettings.Instance.ProductCode
        End Get
    End Property

    ''' <summary>
    ''' Writes where the server listens and where it keeps its jobs to the console.
    ''' </summary>
    Public Sub ShowConfiguration(sHostUrl As String)
        Console.WriteLine("Obmeno API Server " & Melvevan.Libraries.VelviTia.ErrorHandling.cDebugInfo.GetVersionInfo().ProductVersion)
        Console.WriteLine("Listening on : " & sHostUrl)
        Console.WriteLine("Jobs folder  : " & JobManager.JobPath)
        Console.WriteLine("Server Id    : " & ServerGUID)
    End Sub

End Module
End Namespace
