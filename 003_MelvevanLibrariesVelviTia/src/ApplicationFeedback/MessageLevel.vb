Namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
    ''' <summary>
    ''' How serious a feedback message is (cApplicationEvents.Feedback).
    ''' </summary>
    Public Enum MessageLevel
        eml_Fatal
        eml_Error
        eml_Warning
        eml_Info
        eml_Tip
        eml_Status
    End Enum

    ''' <summary>
    ''' The stage of a progress notification (cApplicationEvents.Progress).
    ''' </summary>
    Public Enum ProgressType
        eml_Start
        eml_Progress
        eml_Complete
    End Enum
End Namespace
