namespace Melvevan.Libraries.VelviTia.Files
{
    public static class FileNameExtensions
    {
        /// <summary>
        /// The name with the characters a file name may not hold replaced (FileHelpers.CleanFileName).
        /// </summary>
        public static string CleanFileName(this string name) => FileHelpers.CleanFileName(name);
    }
}
