' Declares a serializable, obsolete backup job type that adds nothing to BaseBackupJob.
Namespace Obmeno.Core

    <Obsolete()>
    <Serializable()>
    Public Class XenServerBackupJob
        Inherits BaseBackupJob

    End Class
End Namespace
