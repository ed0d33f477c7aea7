/*
 * Concrete legacy restore job; all its settings come from BaseRestoreJob.
 */
using System;
using System.Xml.Serialization;
namespace Obmeno.Core.Jobs.Legacy
{
    [Serializable]
    public class XenServerRestoreJob : BaseRestoreJob
    {
        public XenServerRestoreJob()
        {
        }
    }
}
