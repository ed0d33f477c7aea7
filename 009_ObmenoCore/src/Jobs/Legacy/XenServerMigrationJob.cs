/*
 * Concrete legacy migration job; every setting is inherited from BaseMigrationJob.
 */
using System;
using System.Xml.Serialization;
using LiteDB;
namespace Obmeno.Core.Jobs.Legacy
{
    [Serializable]
    public class XenServerMigrationJob : BaseMigrationJob
    {
        public XenServerMigrationJob()
        {
        }
    }
}
