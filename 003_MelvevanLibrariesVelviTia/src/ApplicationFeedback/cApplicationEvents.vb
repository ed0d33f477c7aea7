' Carries feedback messages and progress notifications from worker code to listeners through one
' cApplicationEvents hub. Callers attach handlers either in a constructor or later with
' AddCustomHandler. They then call the level-specific Feedback helpers or the Start, Update and
' Complete progress helpers, each of which builds an argument object and raises the matching
' event. ProgressEventArgs is the one payload a listener can change: a handler may set Abort, and
' Progress copies that flag back to the caller through a ByRef parameter once the synchronous
' RaiseEvent has returned. cEventEnabler gives derived classes a stored reference to the hub they
' report through.
Namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
Public Class FeedbackEventArgs
    Inherits EventArgs

    Private m_sMessage As String
    Private m_oUserData As Object
    Private m_sGroup As String
    Private m_eLevel As MessageLevel

    Public Sub New(eLevel As MessageLevel, sMessage As String, oUserData As Object, sGroup As String)
        m_sMessage = sMessage
        m_oUserData = oUserData
        m_sGroup = sGroup
        m_eLevel = eLevel
    End Sub

    Public ReadOnly Property MessageLevel() As MessageLevel
        Get
            Return m_eLevel
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return m_sMessage
        End Get
    End Property

    Public ReadOnly Property Group() As String
        Get
            Return m_sGroup
        End Get
    End Property

    Public ReadOnly Property UserData() As Object
        Get
            Return m_oUserData
        End Get
    End Property

End Class

Public Class ProgressEventArgs
    Inherits EventArgs

    Private m_sMessage As String
    Private m_bAbort As Boolean
    Private m_oUserData As Object
    Private m_dValue As Double
    Private m_bSuccess As Boolean = True
    Private m_eProgressType As ProgressType
    Private m_eProgressLevel As ProgressLevel

    Public Sub New(eType As ProgressType, sMessage As String, dValue As Double, eLevel As ProgressLevel, oUserData As Object, bSuccess As Boolean)
        m_sMessage = sMessage
        ' Abort starts False, so a stop request exists only if some handler sets it during the
        ' raise.
        m_bAbort = False
        m_oUserData = oUserData
        m_dValue = dValue
        m_eProgressType = eType
        m_bSuccess = bSuccess
        m_eProgressLevel = eLevel
    End Sub

    Public ReadOnly Property ProgressType() As ProgressType
        Get
            Return m_eProgressType
        End Get
    End Property

    Public ReadOnly Property ProgressLevel() As ProgressLevel
        Get
            Return m_eProgressLevel
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return m_sMessage
        End Get
    End Property

    Public ReadOnly Property Value() As Double
        Get
            Return m_dValue
        End Get
    End Property

    Public ReadOnly Property Success() As Boolean
        Get
            Return m_bSuccess
        End Get
    End Property

    Public ReadOnly Property UserData() As Object
        Get
            Return m_oUserData
        End Get
    End Property

    ''' <summary>
    ''' This is the only writable member; with several handlers attached, whichever writes last
    ''' decides the value Progress hands back.
    ''' </summary>
    Public Property Abort() As Boolean
        Get
            Return m_bAbort
        End Get
        Set(bAbort As Boolean)
            m_bAbort = bAbort
        End Set
    End Property

End Class
 
''' <summary>
''' Base for classes that report through a hub supplied at construction; the reference is stored as
''' given, with no check for Nothing.
''' </summary>
Public MustInherit Class cEventEnabler
    Protected m_oEventHandler As cApplicationEvents

    Public Sub New(oEventHandler As cApplicationEvents)
        m_oEventHandler = oEventHandler
    End Sub

End Class 

''' <summary>
''' Raising an event with no handler attached does nothing, so a hub built with only a progress
''' handler silently drops feedback calls, and the reverse.
''' </summary>
Public NotInheritable Class cApplicationEvents

    Public Sub New(ByVal fFeedbackHandler As FeedbackEventEventHandler, ByVal fProgressHandler As ProgressEventEventHandler)
        AddHandler Me.FeedbackEvent, fFeedbackHandler
        AddHandler Me.ProgressEvent, fProgressHandler
    End Sub

    Public Sub New(ByVal fProgressHandler As ProgressEventEventHandler)
        AddHandler Me.ProgressEvent, fProgressHandler
    End Sub

    Public Sub New(ByVal fFeedbackHandler As FeedbackEventEventHandler)
        AddHandler Me.FeedbackEvent, fFeedbackHandler
    End Sub

    ''' <summary>
    ''' These add to the handlers already attached rather than replacing them; attaching the same
    ''' delegate twice makes it run twice per event.
    ''' </summary>
    Public Sub AddCustomHandler(ByVal fFeedbackHandler As FeedbackEventEventHandler, ByVal fProgressHandler As ProgressEventEventHandler)
        AddHandler Me.FeedbackEvent, fFeedbackHandler
        AddHandler Me.ProgressEvent, fProgressHandler
    End Sub

    Public Sub AddCustomHandler(ByVal fProgressHandler As ProgressEventEventHandler)
        AddHandler Me.ProgressEvent, fProgressHandler
    End Sub

    Public Sub AddCustomHandler(ByVal fFeedbackHandler As FeedbackEventEventHandler)
        AddHandler Me.FeedbackEvent, fFeedbackHandler
    End Sub

#Region "Feedback"
    Public Event FeedbackEvent(ByVal e As FeedbackEventArgs)

    ''' <summary>
    ''' Omitted user data arrives as Nothing and an omitted group as an empty string, so listeners
    ''' see those values rather than a missing argument.
    ''' </summary>
    Public Sub Feedback(ByVal eLevel As MessageLevel, sMessage As String, Optional oUserData As Object = Nothing, Optional sGroup As String = "")
        Feedback(New FeedbackEventArgs(eLevel, sMessage, oUserData, sGroup))
    End Sub

    Public Sub Feedback(e As FeedbackEventArgs)
        RaiseEvent FeedbackEvent(e)
    End Sub

    Public Sub FatalFeedback(sMessage As String, Optional oUserData As Object = Nothing, Optional sGroup As String = "")
        Feedback(MessageLevel.eml_Fatal, sMessage, oUserData, sGroup)
    End Sub

    Public Sub ErrorFeedback(sMessage As String, Optional oUserData As Object = Nothing, Optional sGroup As String = "")
        Feedback(MessageLevel.eml_Error, sMessage, oUserData, sGroup)
    End Sub

    Public Sub WarningFeedback(sMessage As String, Optional oUserData As Object = Nothing, Optional sGroup As String = "")
        Feedback(MessageLevel.eml_Warning, sMessage, oUserData, sGroup)
    End Sub

    Public Sub InfoFeedback(sMessage As String, Optional oUserData As Object = Nothing, Optional sGroup As String = "")
        Feedback(MessageLevel.eml_Info, sMessage, oUserData, sGroup)
    End Sub

    Public Sub TipFeedback(sMessage As String, Optional oUserData As Object = Nothing, Optional sGroup As String = "")
        Feedback(MessageLevel.eml_Tip, sMessage, oUserData, sGroup)
    End Sub

    Public Sub StatusFeedback(sMessage As String, Optional oUserData As Object = Nothing, Optional sGroup As String = "")
        Feedback(MessageLevel.eml_Status, sMessage, oUserData, sGroup)
    End Sub
#End Region

#Region "Progress"
    Public Event ProgressEvent(ByVal e As ProgressEventArgs)

    ''' <summary>
    ''' Start defaults dValue to 100.0, while Update and Complete default it to 0.0; interpreting
    ''' the number is left to the listeners.
    ''' </summary>
    Public Sub StartProgress(Optional sMessage As String = "", Optional dValue As Double = 100.0, Optional eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional oUserData As Object = Nothing)
        Progress(ProgressType.eml_Start, sMessage, dValue, eLevel, oUserData, True)
    End Sub

    ''' <summary>
    ''' If the caller omits bAbort, any abort request from a listener is lost; pass a variable to
    ''' learn whether a handler asked to stop.
    ''' </summary>
    Public Sub UpdateProgress(Optional sMessage As String = "", Optional dValue As Double = 0.0, Optional eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional oUserData As Object = Nothing, Optional ByRef bAbort As Boolean = False)
        Progress(ProgressType.eml_Progress, sMessage, dValue, eLevel, oUserData, True, bAbort)
    End Sub

    ''' <summary>
    ''' Shorthand overload that sends an empty message, no user data and Success True.
    ''' </summary>
    Public Sub UpdateProgress(dValue As Double, Optional eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional ByRef bAbort As Boolean = False)
        Progress(ProgressType.eml_Progress, "", dValue, eLevel, Nothing, True, bAbort)
    End Sub

    ''' <summary>
    ''' Complete has no bAbort parameter, so an Abort set by a handler during completion is not
    ''' reported back.
    ''' </summary>
    Public Sub CompleteProgress(Optional sMessage As String = "", Optional dValue As Double = 0.0, Optional eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional oUserData As Object = Nothing, Optional bSuccess As Boolean = True)
        Progress(ProgressType.eml_Complete, sMessage, dValue, eLevel, oUserData, bSuccess)
    End Sub

    ''' <summary>
    ''' Builds the arguments, raises the event, then reads Abort back; for example, if a handler
    ''' sets e.Abort = True, the caller's bAbort becomes True.
    ''' </summary>
    Public Sub Progress(eType As ProgressType, sMessage As String, dValue As Double, eLevel As ProgressLevel, oUserData As Object, bSuccess As Boolean, Optional ByRef bAbort As Boolean = False)
        Dim oProgressEventArgs As New ProgressEventArgs(eType, sMessage, dValue, eLevel, oUserData, bSuccess)
        Progress(oProgressEventArgs)
        ' This read must come after the raise; reading earlier would return the initial False.
        bAbort = oProgressEventArgs.Abort
    End Sub

    Public Sub Progress(ByVal e As ProgressEventArgs)
        RaiseEvent ProgressEvent(e)
    End Sub
#End Region

End Class 
End Namespace
