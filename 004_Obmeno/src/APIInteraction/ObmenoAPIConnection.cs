/*
 * Connects the client to the processing API through a single shared SignalR hub and an HTTP
 * client, and re-raises hub messages as ordinary .NET events for job and VM status. InitAsync
 * builds the hub once, and ConnectToHubAsync registers the message handlers and starts it. If the
 * first start fails, ConnectToHubAsync launches a local API executable and tries once more. After
 * that, InitAsync creates the HttpClient. A readable connection state string is kept up to date
 * from the hub's Closed, Reconnecting and Reconnected callbacks and is announced through
 * ConnectionStateChanged. ResetHubConnectionAsync stops and discards the hub so that the next
 * InitAsync builds a new one.
 */
using Microsoft.AspNetCore.SignalR.Client;
using System.Diagnostics;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.VMProcessors;

namespace Obmeno.APIInteraction
{
    // . This class defines the API access needed by the client.

    // SignalR Example: https://stackoverflow.com/questions/44830796/blazor-signalr-client-connection-to-net-core-web-api

    internal class ObmenoAPIConnection
    {
        #region File Service specific Events

        // . SignalR Messages
        public event EventHandler<JobStatus>? JobUpdate;
        public event EventHandler<JobStatus>? JobStart;
        public event EventHandler<JobStatus>? JobComplete;
        public event EventHandler<JobStatus>? JobAbort;

        /// <summary>
        /// The VM events follow the same pattern as the job events and are fed by the hub messages
        /// "VMUpdate", "VMStarted" and "VMComplete".
        /// </summary>
        public event EventHandler<VMStatus>? VMUpdate;
        public event EventHandler<VMStatus>? VMStart;
        public event EventHandler<VMStatus>? VMComplete;

        #endregion

        private HubConnection? _hubConnection;
        private HttpClient? _httpClient;

        private string? _connectionState;
        private bool _connected = false;

        /// <summary>
        /// All callers share this one instance, and with it one hub connection and one HttpClient.
        /// </summary>
        public static ObmenoAPIConnection Instance { get; } = new ObmenoAPIConnection();

        public event EventHandler<string>? ConnectionStateChanged;

        public string? ConnectionState
        {
            get
            {
                return _connectionState;
            }
            private set
            {
                // The event fires only when the text actually changes, so setting the same state
                // twice raises nothing.
                if (_connectionState != value)
                {
                    _connectionState = value;
                    ConnectionStateChanged?.Invoke(this, _connectionState);
                }
            }
        }

        public bool HubIsReady
        {
            get
            {
                // True as soon as a hub object exists, whether or not it is connected; a failed
                // InitAsync or a reset sets it back to null.
                return _hubConnection != null;
            }
        }

        public HttpClient HTTPClient
        {
            get
            {
                return _httpClient;
            }
        }

        public async Task<bool> InitAsync(string apiBaseUrl)
        {
            var signalRConnected = false;
            var apiClientConnected = false;

            try
            {
                // The hub is built only on the first call. Later calls count an existing hub as
                // connected without checking its state.
                if (_hubConnection == null)
                {
                    var hubUri = $"{apiBaseUrl}/processingHub";

                    _hubConnection = new HubConnectionBuilder()
                        .WithUrl(hubUri)
                        .WithAutomaticReconnect()
                        .Build();

                    await ConnectToHubAsync();
                    // ConnectToHubAsync does not throw when its second attempt times out, so this
                    // check sends a hub that is still disconnected into the failure path.
                    if (_hubConnection.State != HubConnectionState.Connected)
                        throw new Exception("Not Connected");

                    // The state callbacks are attached only after a successful connect, so the
                    // initial start is reported only through the assignment further down.
                    _hubConnection.Closed += hubConnection_StateChanged;
                    _hubConnection.Reconnecting += hubConnection_StateChanged;
                    _hubConnection.Reconnected += hubConnection_Reconnected;
                    signalRConnected = true;
                }
                else
                    signalRConnected = true;

                if (_httpClient == null)
                {
                    _httpClient = RESTHelpers.GetHTTPClient(apiBaseUrl, null);
                    apiClientConnected = true;
                }
                else apiClientConnected = true;

                ConnectionState = _hubConnection.State.ToString();
            }
            catch (Exception ex)
            {
                // Clearing the hub makes the next InitAsync build a fresh one. Every failure ends
                // in ApplicationException, so on the paths shown this method either returns true
                // or throws.
                _hubConnection = null;
                Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogFatal(ex.ToString());
                ConnectionState = "API Connection Error";
                throw new ApplicationException("You will not be able to run Jobs until the Obmeno API is running as a Service, see Settings for more.");
            }

            return apiClientConnected && signalRConnected;
        }

        private async Task ConnectToHubAsync()
        {
            Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogInfo("Connecting to Obmeno API. Please Wait...");

            // Handlers are registered before the first StartAsync. Each hub method name maps to
            // exactly one event, with its payload read as JobStatus.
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
                // StartAsync is raced against a 20-second delay. If the delay wins, the state is
                // checked straight away, even though the start may still be running.
                var startTask = _hubConnection.StartAsync();

                await Task.WhenAny(startTask, Task.Delay(new TimeSpan(0, 0, 20)));

                if (_hubConnection.State != HubConnectionState.Connected)
                    throw new Exception("Cannot find Obmeno API Service, attmepting to run as a Console App");
            }
            catch (Exception ex)
            {
                Melvevan.Libraries.VelviTia.ApplicationFeedback.Logging.LogError(ex.Message);

                // Try and run as a Console Application if we 
                // can't connect to the Service Instance...
                var consoleApp = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Obmeno.API.exe");

                ProcessStartInfo startInfo = new ProcessStartInfo(consoleApp);
                startInfo.WindowStyle = ProcessWindowStyle.Minimized;
                Process.Start(startInfo);

                // The 5-second pause gives the launched process time to begin listening. The
                // result of this retry is not checked here; InitAsync checks the state afterwards.
                await Task.Delay(new TimeSpan(0, 0, 5));

                var startTask = _hubConnection.StartAsync();

                await Task.WhenAny(startTask, Task.Delay(new TimeSpan(0, 0, 20)));
            }
        }

        private Task hubConnection_Reconnected(string arg)
        {
            ConnectionState = _hubConnection.State.ToString();

            return Task.CompletedTask;
        }

        /// <summary>
        /// Handles both Closed and Reconnecting. The exception message is shown when there is one;
        /// otherwise the state name is shown, for example "Reconnecting".
        /// </summary>
        private Task hubConnection_StateChanged(Exception? arg)
        {
            _connected = _hubConnection.State == HubConnectionState.Connected;
            ConnectionState = arg != null ? arg.Message : _hubConnection.State.ToString();

            return Task.CompletedTask;
        }

        public async Task ResetHubConnectionAsync()
        {
            try
            {
                // Any exception while stopping, including one caused by having no hub, is
                // swallowed, and the field is cleared in every case.
                var stopTask = _hubConnection?.StopAsync();

                await Task.WhenAny(stopTask, Task.Delay(new TimeSpan(0, 0, 20)));
            }
            catch (Exception)
            { }
            finally { _hubConnection = null; }
        }
    }
}
