using System;
using System.IO;

namespace Libs.Tests
{
    /// <summary>
    /// The per-user data folder (licence files, the log) of this test run: a new temporary folder.
    /// </summary>
    static class TestFolder
    {
        public static readonly string Root = Path.Combine(Path.GetTempPath(), "libs-tests-" + Guid.NewGuid().ToString("N"));

        static TestFolder() => AppDomain.CurrentDomain.ProcessExit += (s, e) => { try { Directory.Delete(Root, true); } catch (Exception) { } };

        public static void Use() => Environment.SetEnvironmentVariable("XDG_DATA_HOME", Root);
    }
}
