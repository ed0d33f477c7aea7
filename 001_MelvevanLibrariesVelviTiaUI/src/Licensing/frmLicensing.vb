Namespace Licensing
''' <summary>
''' Allows the standard Licensing Prompt to be shown
''' </summary>
''' <remarks></remarks>
Public Class frmLicensing

    ''' <summary>
    ''' This constructor does not refresh the control itself. The Shown handler does it once the
    ''' form is displayed.
    ''' </summary>
    Public Sub New(ByVal sProductCode As String, ByVal sFungusLicServer As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ucFungusLic.ProductCode = sProductCode
        ucFungusLic.FungusLicServer = sFungusLicServer
    End Sub
    ''' <summary>
    ''' Creates the standard licensing dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal sProductCode As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ucFungusLic.ProductCode = sProductCode
        ucFungusLic.RefreshUIState()
    End Sub

    ''' <summary>
    ''' Closing with OK lets ShowDialog callers tell success apart from the Cancel button, which
    ''' returns Cancel.
    ''' </summary>
    Private Sub ucFungusLic_AuthorizationSuccessful() Handles ucFungusLic.AuthorizationSuccessful
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Gets or sets weather or not this license is for a Counted Product
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsCountedProduct() As Boolean
        Get
            Return ucFungusLic.IsCountedProduct
        End Get
        Set(ByVal value As Boolean)
            ucFungusLic.IsCountedProduct = value
        End Set
    End Property

    ''' <summary>
    ''' This refreshes again on display, so properties such as IsCountedProduct set after
    ''' construction are reflected.
    ''' </summary>
    Private Sub frmLicensing_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ucFungusLic.RefreshUIState()
    End Sub
End Class
End Namespace
