/*
 * Concrete legacy backup job marked obsolete; all its settings come from BaseBackupJob.
 */
using System;
using System.Xml.Serialization;
namespace Obmeno.Core.Jobs.Legacy
{
    [Serializable, Obsolete]
    public class XenServerBackupJob : BaseBackupJob
    {
        public XenServerBackupJob()
        {
        }
    }
}
