/*
 * Proxy host, port and credentials that LicensingManager.GetClient uses to route requests.
 */
namespace CommonLicensing.Lib.Models
{
    public class ProxyInfo
    {
        public string Host { get; set; }
        public int Port { get; set; }
        public string Domain { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
    }
}
