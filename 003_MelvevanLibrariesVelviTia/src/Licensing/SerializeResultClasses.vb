Namespace Melvevan.Libraries.VelviTia.Licensing

    ''' <summary>
    ''' Wraps the outcome of an operation: Success and Message describe it, and Value holds the
    ''' payload of type T, which stays at its default when nothing is set.
    ''' </summary>
    Public Class GenericResult(Of T)
        Public Property Success As Boolean
        Public Property Message As String
        Public Property Value As T
    End Class

    Public Class VersionCounts
        Public Property Version As String
        Public Property Count As Integer

    End Class

    Public Class LicenseInfo

        Public Property LicenseId As Integer
        Public Property FullName As String
        Public Property Company As String
        Public Property Email As String
        Public Property SerialNumber As String
        Public Property ProductCode As String
        Public Property UserKey As String
        Public Property MachineAuthorizationCode As String
        Public Property IssuedCount As Integer?
        Public Property GraceCount As Integer?
        Public Property UsedCount As Integer?
        Public ReadOnly Property AvailableCount As Integer
            Get
                ' Missing counts are taken as zero, so Issued 5, Grace 2, Used 3 gives 4, while
                ' only Used 3 set gives -3, since the result is not clamped.
                Return (IssuedCount.GetValueOrDefault(0) + GraceCount.GetValueOrDefault(0)) - UsedCount.GetValueOrDefault(0)
            End Get
        End Property
        Public Property ExpiryDate As Date?
        Public Property Blocked As Boolean
        Public Property LastUsed As Date?
        Public Property LastVersion As String
        Public Property PaymentTransactionId As String
        Public Property NumberOfDays As Integer?

        ''' <summary>
        ''' Default indexed property that is True when expiry falls before now plus iDays, so with
        ''' expiry 10 days away item(30) is True and item(5) is False; no expiry date gives False.
        ''' </summary>
        Default Public ReadOnly Property ExpiresInDays(iDays As Integer) As Boolean
            Get
                Return If(ExpiryDate Is Nothing, False, Date.Now.AddDays(iDays) > ExpiryDate.Value)
            End Get
        End Property

        Public ReadOnly Property DaysToExpiry As Integer?
            Get
                ' Convert.ToInt32 rounds the fractional day count to the nearest integer, so 2.6
                ' days left gives 3; it goes negative once expired and is Nothing without an
                ' expiry date.
                Return If(ExpiryDate IsNot Nothing, New Integer?(Convert.ToInt32(ExpiryDate.Value.Subtract(Date.Now).TotalDays)), CType(Nothing, Integer?))
            End Get
        End Property

        Public Property IsValid As Boolean
        Public Property StatusMessage As String

    End Class

    Public Class ProxyInfo
        Public Property Host As String
        Public Property Port As Integer
        Public Property Domain As String
        Public Property UserName As String
        Public Property Password As String
    End Class


End Namespace
