namespace Obmeno.Core
{
    internal class Globals
    {
        public const string ENC_KEY = "ENCRYPTION_KEY_PLACEHOLDER";


    }
}
