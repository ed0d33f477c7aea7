' Maps license tiers to product-code strings and asks LicensingManager which tier holds a valid
' license. GetLicensedMode and AllowableProductCodes both walk the enum and use the per-mode
' ProductCode lookup, while IsLicensed and the parameterless ProductCode build on GetLicensedMode.
Option Explicit On
Option Infer On
Option Strict On

Imports Melvevan.Libraries.VelviTia.Licensing

Namespace Obmeno
Public Class LegacyLicensingHelper

    Public Enum LicenseMode
        None = -1
        Free = 0
        Basic = 1
        ''' <summary>
        ''' HomeEdition shares Basic's value 1, so both names give the same product code.
        ''' </summary>
        HomeEdition = Basic
        Professional = 2
        Elite = 3
    End Enum

    Public Shared ReadOnly Property GetLicensedMode() As LicenseMode
        Get
            Dim lmodes As LicenseMode = LicenseMode.None
            ' Enum.GetValues sorts by unsigned magnitude, so None (-1) comes last and Basic before
            ' Professional and Elite; the first tier reported valid is returned.
            For Each lm As LicenseMode In [Enum].GetValues(GetType(LicenseMode))
                If LicensingManager.GetLicenseInformation(LegacyLicensingHelper.ProductCode(lm)).IsValid Then
                    lmodes = lm
                    Exit For
                End If
            Next
            Return lmodes
        End Get
    End Property
    Public Shared ReadOnly Property IsLicensed() As Boolean
        Get
            Return Not (LegacyLicensingHelper.GetLicensedMode = LegacyLicensingHelper.LicenseMode.None)
        End Get
    End Property
    Public Shared ReadOnly Property ProductCode() As String
        Get
            Return ProductCode(LegacyLicensingHelper.GetLicensedMode())
        End Get
    End Property

    Public Shared ReadOnly Property AllowableProductCodes() As List(Of String)
        Get
            Dim sPC As New List(Of String)
            For Each lm As LicenseMode In [Enum].GetValues(GetType(LicenseMode))
                Dim sLPC As String = LegacyLicensingHelper.ProductCode(lm)
                ' Free and None have no code and are skipped, while Basic's code is added twice
                ' because HomeEdition repeats its value.
                If Not String.IsNullOrEmpty(sLPC) Then
                    sPC.Add(sLPC)
                End If
            Next
            Return sPC
        End Get
    End Property

    Public Shared ReadOnly Property ProductCode(ByVal eMode As LicenseMode) As String
        Get
            Select Case eMode
                Case LicenseMode.Basic
                    Return "Obmeno-Basic"
                Case LicenseMode.Professional
                    Return "Obmeno"
                Case LicenseMode.Elite
                    Return "Obmeno-Elite"
            End Select
            ' Free and None reach this line.
            Return Nothing
        End Get
    End Property
End Class

End Namespace
