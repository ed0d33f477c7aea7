Imports System.Web.Http.ExceptionHandling
Imports Melvevan.Libraries.VelviTia.ErrorHandling
Imports System.Web.Http.Results

Namespace Obmeno.API
''' <summary>
''' Web API exception handler that logs each unhandled exception and answers with a bare 500
''' response.
''' </summary>
Public Class APIExceptionHandler

    Inherits ExceptionHandler

    Public Overrides Sub Handle(context As ExceptionHandlerContext)
        Logger.WriteLine(context.Exception)
        ' The response carries no exception details.
        Dim oResult As New InternalServerErrorResult(context.Request)
        context.Result = oResult
    End Sub

End Class
End Namespace
