' Maps the Obmeno license tiers to product codes and wraps the cLicensing library to query,
' activate, deactivate and report usage for whichever tier is licensed. GetLicensedMode picks the
' current tier. ProductCode turns that tier into the code each cLicensing instance is built with,
' so the other members act on the same tier. Successful activation or deactivation saves
' My.Settings.
Imports Melvevan.Libraries.VelviTia.Licensing
Imports Melvevan.Libraries.VelviTia.ErrorHandling

Namespace Obmeno
Public Class LicensingHelper
    Enum LicenseMode
        None = -1
        Free = 0
        Basic = 1
        Professional = 2
        Elite = 3
    End Enum

    Public Shared ReadOnly Property GetLicensedMode() As LicenseMode
        Get
            Dim lmMode As LicenseMode
            Dim blmMode As LicenseMode

            blmMode = LicenseMode.None

            ' Enum.GetValues orders values by unsigned magnitude, so None (-1) comes last and the
            ' tiers are tried from Free upward, with the first full product winning. For example,
            ' if both Basic and Elite pass, Basic is returned; if none pass, None stays.
            For Each lmMode In [Enum].GetValues(GetType(LicenseMode))
                If cLicensing.IsFullProduct(ProductCode(lmMode)) Then
                    blmMode = lmMode
                    Exit For
                End If
            Next

            Return blmMode
        End Get
    End Property

    Public Shared ReadOnly Property IsLicensed() As Boolean
        Get
            Return (Not GetLicensedMode = LicenseMode.None)
        End Get
    End Property

    Public Shared ReadOnly Property IsLicensed(ByVal eMode As LicenseMode) As Boolean
        Get
            Return cLicensing.IsFullProduct(ProductCode(eMode))
        End Get
    End Property

    Private Shared ReadOnly Property ProductCode(ByVal eMode As LicenseMode) As String
        Get
            ' Professional maps to the bare product code; Free and None match no case, so the
            ' property returns Nothing for them.
            Select Case eMode
                Case LicenseMode.Basic
                    Return "Obmeno-Basic"
                Case LicenseMode.Professional
                    Return "Obmeno"
                Case LicenseMode.Elite
                    Return "Obmeno-Elite"
            End Select
        End Get
    End Property


    Public Shared ReadOnly Property LicenseInfo() As cLicenseInformation
        Get
            Dim eMode As LicenseMode
            Dim sProductCode As String

            eMode = GetLicensedMode
            sProductCode = ProductCode(eMode)
            Dim o As New cLicensing(sProductCode)

            Return o.GetLicenseInfo
        End Get
    End Property

    Public Shared Sub UpdateProductUsage(ByVal sVersion As String)
        Try
            Dim eMode As LicenseMode
            Dim sProductCode As String

            eMode = GetLicensedMode
            sProductCode = ProductCode(eMode)
            Dim oLicensing As New cLicensing(sProductCode)
            Dim oLicInfo As cLicenseInformation

            oLicInfo = oLicensing.GetLicenseInfo

            ' Usage is reported only when the current license has a serial number; any exception
            ' in these steps is only logged, so the caller carries on.
            If oLicInfo.SerialNumber <> "" Then
                oLicensing.UpdateUsageAsync(sVersion, Now.ToUniversalTime, sProductCode, oLicInfo.SerialNumber)
            End If

        Catch ex As Exception
            DebugHelper.LogMessage(ex.Message)
        End Try
    End Sub


    Public Shared Function ActivateLicense(ByVal sSerialNumber As String,
                                             ByVal eMode As LicenseMode,
                                             ByVal bUseProxy As Boolean,
                                             ByRef sMsg As String) As Boolean
        Dim sProductCode As String
        Dim bResult As Boolean

        sProductCode = ProductCode(eMode)
        Dim oLicensing As New cLicensing(sProductCode)
        bResult = oLicensing.ActivateLicense(sSerialNumber, True, bUseProxy, sMsg)

        ' Settings are saved only after a successful activation; sMsg holds whatever message
        ' cLicensing set either way.
        If bResult = True Then
            My.Settings.Save()
        End If

        Return bResult

    End Function

    Public Shared Function DectivateLicense(ByVal bUseProxy As Boolean, ByRef sMsg As String) As Boolean
        Dim eMode As LicenseMode
        Dim sProductCode As String
        Dim bResult As Boolean

        eMode = GetLicensedMode

        ' With no licensed tier nothing is done and the default False is returned.
        If eMode <> LicenseMode.None Then
            sProductCode = ProductCode(eMode)
            Dim oLicensing As New cLicensing(sProductCode)
            Dim oLicInfo As cLicenseInformation
            Dim sSerialNumber As String

            oLicInfo = oLicensing.GetLicenseInfo

            sSerialNumber = oLicInfo.SerialNumber
            If sSerialNumber = "" Then
                sSerialNumber = InputBox("We could not automatically determine the Serial Number to deactivate. Please enter it below : ", "Deactivation")
            End If

            ' An empty answer, as when the prompt is cancelled, is treated as success without any
            ' deactivation call.
            If sSerialNumber <> "" Then
                bResult = oLicensing.DeactivateLicense(sSerialNumber, bUseProxy, sMsg)

                If bResult = True Then
                    My.Settings.Save()
                Else
                    ' When the deactivation call fails, the local license file is removed and True
                    ' is returned anyway, so the caller sees success while sMsg keeps the failure
                    ' message.
                    Dim sLicFileName As String = oLicensing.GetFullLicenseFileName
                    If IO.File.Exists(sLicFileName) Then
                        IO.File.Delete(sLicFileName)
                    End If

                    bResult = True
                End If

            Else
                bResult = True
            End If
        End If

        Return bResult
    End Function
End Class
End Namespace
