namespace CommonLicensing.Lib
{
    public static class Settings
    {
        public static string API_KEY => "YOUR-API-KEY";
        public static string CompanyName => "Melvevan";
        /// <summary>
        /// The licensing server; the program's appSettings "LicensingURL" points it elsewhere.
        /// </summary>
        public static string LicensingBaseURL => System.Configuration.ConfigurationManager.AppSettings["LicensingURL"] ?? "http://localhost:58526/";
        public static string LICENSE_SERVER_URL => LicensingBaseURL;
        public static int Port => 80;
    }
}
