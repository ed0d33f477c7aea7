using System;
using System.Collections.Generic;
using System.IO;

namespace Melvevan.Libraries.VelviTia.Files
{
    /// <summary>
    /// Class used to create temporary files in a simple controlled manner
    /// </summary>
    public class TemporaryFiles
    {
        private string m_sSubFolder;
        private string m_sTempFolder;
        private readonly List<string> m_lstStagingFilesCreated;
        private int m_iCacheSize = 10;
        private readonly Random m_oRnd = new Random(Convert.ToInt32(DateTime.Now.ToOADate()));

        public TemporaryFiles()
        {
            m_lstStagingFilesCreated = new List<string>();
            m_sTempFolder = Path.GetTempPath();
        }

        ~TemporaryFiles()
        {
            //Just wipe out any created files...
            foreach (string sFile in m_lstStagingFilesCreated)
            {
                try
                {
                    File.Delete(sFile);
                }
                catch (Exception)
                { }
            }
        }

        /// <summary>
        /// The number of temporary files before clearing the cache
        /// </summary>
        public int CacheSize
        {
            get { return m_iCacheSize; }
            set { m_iCacheSize = value; }
        }


        public string SubFolder
        {
            get { return m_sSubFolder; }
            set
            {
                m_sSubFolder = value;
                if (string.IsNullOrEmpty(m_sSubFolder))
                {
                    m_sTempFolder = Path.GetTempPath();
                }
                else
                {
                    m_sTempFolder = Path.Combine(Path.GetTempPath(), m_sSubFolder);

                    Directory.CreateDirectory(m_sTempFolder);
                    //remove all files in the folder just so we'll have a clean slate to start with
                    foreach (string sFile in Directory.GetFiles(m_sTempFolder, "*"))
                    {
                        try
                        {
                            File.Delete(sFile);
                        }
                        catch (Exception)
                        { }
                    }
                }
            }
        }

        /// <summary>
        /// Method that cleans up after itself when the list reaches a predefined amount
        /// </summary>
        public void CleanUp()
        {
            if (m_lstStagingFilesCreated.Count > m_iCacheSize)
            {
                foreach (string sFile in m_lstStagingFilesCreated)
                {
                    try
                    {
                        File.Delete(sFile);
                    }
                    catch (Exception)
                    {}
                }
                m_lstStagingFilesCreated.Clear();
            }
        }

        /// <summary>
        /// This method gets a unique name based off of todays date and a random number added together.  This should be unique enough
        /// to ensure that we won't start overwriting previously used temp files.......
        /// </summary>
        /// <returns>A unique temporary file name</returns>
        public string GetTempFileName()
        {
            string sFile = "";
            
            lock (m_lstStagingFilesCreated)
            {
                sFile = Convert.ToString(DateTime.Now.ToOADate()) + Convert.ToString(m_oRnd.Next());
                sFile = Path.Combine(m_sTempFolder, sFile);
                m_lstStagingFilesCreated.Add(sFile);
            }
            
            return sFile;
        }

        /// <summary>
        /// This method gets the temp file name based off the name passed in...
        /// </summary>
        /// <returns>A temporary file name</returns>
        public string GetTempFileName(string sName)
        {
            string sFile = "";

            lock (m_lstStagingFilesCreated)
            {
                sFile = Path.Combine(m_sTempFolder, sName); ;
                m_lstStagingFilesCreated.Add(sFile);
            }

            return sFile;
        }
    }
}
