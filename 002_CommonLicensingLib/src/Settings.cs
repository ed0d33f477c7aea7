namespace CommonLicensing.Lib
{
    static class Settings
    {
        public static string API_KEY => "YOUR-API-KEY";
        public static string CompanyName => "Melvevan";
        public static string LicensingBaseURL => "http://localhost:58526/";
        public static int Port => 80;
    }
}
