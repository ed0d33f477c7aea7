' Defines two progress levels, epl_Main (value 0) and epl_SubTask (value 1).
Namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
    Public Enum ProgressLevel
        epl_Main
        epl_SubTask
    End Enum
End Namespace
