/*
 * Keeps one shared link to the Obmeno API: a SignalR hub connection that turns server push
 * messages about jobs and VMs into .NET events, and an HttpClient for REST calls. InitAsync must
 * run first. It builds the hub, registers the push handlers and starts the connection, launching a
 * local API executable if the first attempt fails, then creates the HttpClient. Connection changes
 * flow through the ConnectionState property, which raises ConnectionStateChanged only when the
 * text changes. ResetHubConnectionAsync stops and drops the hub so the next InitAsync rebuilds it,
 * while the HttpClient is kept across resets.
 */
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Microsoft.AspNetCore.SignalR.Client;
using Microsoft.Extensions.DependencyInjection;
using System;
using System.Diagnostics;
using System.IO;
using System.Net.Http;
using System.Text.Json.Serialization;
using System.Threading;
using System.Threading.Tasks;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.VMProcessors;

namespace Obmeno.APIInteraction
{
    internal class ObmenoAPIConnection
    {
        /// <summary>
        /// A single process-wide instance: the runner subscribes to its events and takes HTTPClient
        /// from it, so all callers share one hub and one client.
        /// </summary>
        public static ObmenoAPIConnection Instance { get; } = new ObmenoAPIConnection();

        /// <summary>
        /// Null means not yet built, reset, or dropped by a failed InitAsync; InitAsync and
        /// HubIsReady both test for that.
        /// </summary>
        HubConnection _hubConnection;
        HttpClient _httpClient;
        string _connectionState;
        bool _connected;

        public event EventHandler<JobStatus> JobUpdate;
        public event EventHandler<JobStatus> JobStart;
        public event EventHandler<JobStatus> JobComplete;
        public event EventHandler<JobStatus> JobAbort;
        public event EventHandler<VMStatus> VMUpdate;
        public event EventHandler<VMStatus> VMStart;
        public event EventHandler<VMStatus> VMComplete;
        public event EventHandler<string> ConnectionStateChanged;

        public string ConnectionState
        {
            get => _connectionState;
            private set
            {
                // Equal text raises nothing, so repeated callbacks carrying the same message
                // notify subscribers once.
                if (_connectionState != value)
                {
                    _connectionState = value;
                    ConnectionStateChanged?.Invoke(this, _connectionState);
                }
            }
        }

        /// <summary>
        /// Only tests that the hub object exists, so it stays true while the connection is
        /// reconnecting or closed, until a reset or a failed InitAsync sets it to null.
        /// </summary>
        public bool HubIsReady => _hubConnection != null;

        public HttpClient HTTPClient => _httpClient;

        /// <summary>
        /// Returns true whenever it returns normally, because every path that gets there sets both
        /// flags. Any failure instead resets the hub, logs, sets ConnectionState to the error text
        /// and throws ApplicationException. Calling again after a success only refreshes
        /// ConnectionState.
        /// </summary>
        public async Task<bool> InitAsync(string apiBaseUrl)
        {
            bool signalRConnected = false;
            bool apiClientConnected = false;

            try
            {
                if (_hubConnection == null)
                {
                    // ConnectToHubAsync registers the message handlers before starting the
                    // connection, so messages sent right after connecting reach the events.
                    // JobStatus.VMStatuses has a private setter: filled in place, so that a job's
                    // OverallStatus is read from its machines' results.
                    _hubConnection = new HubConnectionBuilder()
                    .WithUrl(apiBaseUrl + "/processingHub")
                    .AddJsonProtocol(o => o.PayloadSerializerOptions.PreferredObjectCreationHandling = JsonObjectCreationHandling.Populate)
                    .WithAutomaticReconnect()
                    .Build();

                    await ConnectToHubAsync();
                    // ConnectToHubAsync can return after its timed waits without being connected,
                    // so the state is checked here to route that case into the error path.
                    if (_hubConnection.State != HubConnectionState.Connected)
                        throw new Exception("Not Connected");

                    // These are attached only after a successful start, so the failed attempts
                    // above don't reach ConnectionStateChanged through them.
                    _hubConnection.Closed += hubConnection_StateChanged;
                    _hubConnection.Reconnecting += hubConnection_StateChanged;
                    _hubConnection.Reconnected += hubConnection_Reconnected;

                    signalRConnected = true;
                }
                else
                    signalRConnected = true; // already initialised.

                if (_httpClient == null)
                {
                    _httpClient = RESTHelpers.GetHTTPClient(apiBaseUrl);
                    apiClientConnected = true;
                }
                else
                    apiClientConnected = true; // already initialised.

                ConnectionState = _hubConnection.State.ToString();
            }
            catch (Exception ex)
            {
                // The HttpClient is left alone, so a client created earlier survives, and the next
                // call rebuilds only the hub.
                _hubConnection = null; // force re-init
                Logging.LogFatal(ex.ToString());
                ConnectionState = "API Connection Error";
                throw new ApplicationException("You will not be able to run Jobs until the Obmeno API is running as a Service, see Settings for more.");
            }

            return apiClientConnected && signalRConnected;
        }

        async Task ConnectToHubAsync()
        {
            Logging.LogInfo("Connecting to Obmeno API. Please Wait...");

            // Each handler forwards one hub method name to one event; when the event has no
            // subscriber, the message is dropped.
            _hubConnection.On<JobStatus>("Update", (s) =>
            {
                JobUpdate?.Invoke(this, s);
            });

            _hubConnection.On<JobStatus>("Started", (s) =>
            {
                JobStart?.Invoke(this, s);
            });

            _hubConnection.On<JobStatus>("Complete", (s) =>
            {
                JobComplete?.Invoke(this, s);
            });

            _hubConnection.On<JobStatus>("Aborted", (s) =>
            {
                JobAbort?.Invoke(this, s);
            });

            _hubConnection.On<VMStatus>("VMUpdate", (v) =>
            {
                VMUpdate?.Invoke(this, v);
            });

            _hubConnection.On<VMStatus>("VMStarted", (v) =>
            {
                VMStart?.Invoke(this, v);
            });

            _hubConnection.On<VMStatus>("VMComplete", (v) =>
            {
                VMComplete?.Invoke(this, v);
            });

            try
            {
                // try to connect to the running service API
                // Timeout
                var startTask = _hubConnection.StartAsync();
                // WhenAny returns after 20 seconds even if StartAsync is still pending. The start
                // isn't cancelled, so the state check below decides the outcome.
                await Task.WhenAny(startTask, Task.Delay(new TimeSpan(0, 0, 20)));

                if (_hubConnection.State != HubConnectionState.Connected)
                    throw new Exception("Cannot find Obmeno API Service, attmepting to run as a Console App");
            }
            catch (Exception e)
            {
                Logging.LogError(e.Message);

                // Not running as a service, try to run as console application
                string consoleApp = Path.Combine(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "Obmeno.API.exe");
                // Try again
                ProcessStartInfo startInfo = new ProcessStartInfo(consoleApp);
                startInfo.WindowStyle = ProcessWindowStyle.Minimized;
                Process.Start(startInfo);

                await Task.Delay(new TimeSpan(0, 0, 5)); // Give it a moment

                // try to connect to the running service API
                // Timeout
                var startTask = _hubConnection.StartAsync();
                // The second attempt has the same 20 second cap and nothing checks it here;
                // InitAsync inspects the state afterwards.
                await Task.WhenAny(startTask, Task.Delay(new TimeSpan(0, 0, 20)));
            }
        }

        Task hubConnection_Reconnected(string arg)
        {
            // The argument is the new connection id and is ignored; the state name, normally
            // Connected, is shown instead.
            ConnectionState = _hubConnection.State.ToString();
            return Task.CompletedTask;
        }

        Task hubConnection_StateChanged(Exception arg)
        {
            _connected = _hubConnection.State == HubConnectionState.Connected;
            // Closed and Reconnecting both land here. With an error, its message becomes the state
            // text; without one, the state name is used, e.g. Disconnected after a clean close.
            ConnectionState = arg != null ? arg.Message : _hubConnection.State.ToString();
            return Task.CompletedTask;
        }

        public async Task ResetHubConnectionAsync()
        {
            try
            {
                // With no hub, stopTask is null and WhenAny throws ArgumentException, which the
                // empty catch absorbs. Otherwise the stop is capped at 20 seconds and its errors
                // are ignored.
                var stopTask = _hubConnection?.StopAsync();
                await Task.WhenAny(stopTask, Task.Delay(new TimeSpan(0, 0, 20)));
            }
            catch (Exception ) { }
            finally
            {
                // Cleared in every case, so the next InitAsync builds a fresh hub and registers
                // the handlers again.
                _hubConnection = null;
            }
        }
    }
}
