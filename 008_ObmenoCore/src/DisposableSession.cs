/*
 * Wraps a XenAPI session that logs in with the given credentials on construction and logs out on
 * Dispose, so a using block pairs each login with one logout.
 */
namespace Obmeno.Core
{
    internal class DisposableSession : XenAPI.Session, System.IDisposable
    {
        private bool disposedValue;

        public DisposableSession(string host, int port, string username, string password):base(host,port)
        {
            this.login_with_password(username, password);
        }

        /// <summary>
        /// disposedValue makes repeated Dispose calls log out only once; with disposing false,
        /// nothing is logged out.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    this.logout();
                }

                disposedValue = true;
            }
        }

        public void Dispose()
        {
            // Do not change this code. Put cleanup code in 'Dispose(bool disposing)' method
            Dispose(disposing: true);
            System.GC.SuppressFinalize(this);
        }
    }
}
