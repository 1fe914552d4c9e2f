''' <summary>
''' Holds nineteen values covering rates, service settings, shop details and opening and closing
''' hours and minutes, as a plain property bag. Each property reads and writes only its own private
''' field, with no checks, conversions or links between fields. Any combination of values, including
''' out-of-range ones, is kept exactly as assigned.
''' </summary>
Public Class Cls_Vat

#Region "Define Varible"
    ''' <summary>
    ''' Numeric fields start at 0 and String fields start as Nothing. Callers that read a shop text
    ''' property before any setter has run must allow for Nothing.
    ''' </summary>
    Private _VatPer As Integer
    Private _VatType As Short
    Private _ServiceCharge_YN As Short
    Private _ServicePer As Integer
    Private _ServiceType As Integer
    Private _ShopName As String
    Private _ShopAdd1 As String
    Private _ShopAdd2 As String
    Private _ShopCity As String
    Private _ShopProvince As Integer
    Private _ShopZipCode As String
    Private _ShopTelephone As String
    Private _ShopFax As String
    Private _ShopRegisterID As String
    Private _ShopTaxID As String
    Private _OpenHr As Integer
    Private _OpenMn As Integer
    Private _CloseHr As Integer
    Private _CloseMn As Integer
#End Region

#Region "Varible Properties"
    ''' <summary>
    ''' The rate is stored as a whole-number Integer. A fractional value converted into it with CInt
    ''' rounds half to even, so 7.5 stores 8 and 6.5 stores 6.
    ''' </summary>
    Public Property VatPer() As Integer
        Get
            Return _VatPer
        End Get
        Set(ByVal value As Integer)
            _VatPer = value
        End Set
    End Property
    Public Property VatType() As Short
        Get
            Return _VatType
        End Get
        Set(ByVal value As Short)
            _VatType = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing here ties this value to ServicePer or ServiceType. Each one is stored independently,
    ''' so keeping them consistent is up to the callers.
    ''' </summary>
    Public Property ServiceCharge_YN() As Short
        Get
            Return _ServiceCharge_YN
        End Get
        Set(ByVal value As Short)
            _ServiceCharge_YN = value
        End Set
    End Property
    Public Property ServicePer() As Integer
        Get
            Return _ServicePer
        End Get
        Set(ByVal value As Integer)
            _ServicePer = value
        End Set
    End Property
    Public Property ServiceType() As Integer
        Get
            Return _ServiceType
        End Get
        Set(ByVal value As Integer)
            _ServiceType = value
        End Set
    End Property
    Public Property ShopName() As String
        Get
            Return _ShopName
        End Get
        Set(ByVal value As String)
            _ShopName = value
        End Set
    End Property
    Public Property ShopAdd1() As String
        Get
            Return _ShopAdd1
        End Get
        Set(ByVal value As String)
            _ShopAdd1 = value
        End Set
    End Property
    Public Property ShopAdd2() As String
        Get
            Return _ShopAdd2
        End Get
        Set(ByVal value As String)
            _ShopAdd2 = value
        End Set
    End Property
    Public Property ShopCity() As String
        Get
            Return _ShopCity
        End Get
        Set(ByVal value As String)
            _ShopCity = value
        End Set
    End Property
    ''' <summary>
    ''' The value is an Integer, not a name.
    ''' </summary>
    Public Property ShopProvince() As Integer
        Get
            Return _ShopProvince
        End Get
        Set(ByVal value As Integer)
            _ShopProvince = value
        End Set
    End Property
    Public Property ShopZipcode() As String
        Get
            Return _ShopZipCode
        End Get
        Set(ByVal value As String)
            _ShopZipCode = value
        End Set
    End Property
    Public Property ShopTelePhone() As String
        Get
            Return _ShopTelephone
        End Get
        Set(ByVal value As String)
            _ShopTelephone = value
        End Set
    End Property
    Public Property ShopFax() As String
        Get
            Return _ShopFax
        End Get
        Set(ByVal value As String)
            _ShopFax = value
        End Set
    End Property
    ''' <summary>
    ''' The registration and tax identifiers are held as String, so leading zeros and punctuation
    ''' are kept exactly as given rather than being lost to numeric conversion.
    ''' </summary>
    Public Property ShopRegisterID() As String
        Get
            Return _ShopRegisterID
        End Get
        Set(ByVal value As String)
            _ShopRegisterID = value
        End Set
    End Property
    Public Property ShopTaxID() As String
        Get
            Return _ShopTaxID
        End Get
        Set(ByVal value As String)
            _ShopTaxID = value
        End Set
    End Property
    ''' <summary>
    ''' The open and close times are held as four separate Integers with no range check, so values
    ''' such as 25 or 61 are stored unchanged. OpenHr 9 and OpenMn 30 stay two numbers, and nothing
    ''' here combines them into 9:30.
    ''' </summary>
    Public Property OpenHr() As Integer
        Get
            Return _OpenHr
        End Get
        Set(ByVal value As Integer)
            _OpenHr = value
        End Set
    End Property
    Public Property OpenMn() As Integer
        Get
            Return _OpenMn
        End Get
        Set(ByVal value As Integer)
            _OpenMn = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing compares the closing time with the opening time. A close earlier than the open, such
    ''' as 2:00 against 18:00, is stored as is, and callers decide what it means.
    ''' </summary>
    Public Property CloseHr() As Integer
        Get
            Return _CloseHr
        End Get
        Set(ByVal value As Integer)
            _CloseHr = value
        End Set
    End Property
    Public Property CloseMn() As Integer
        Get
            Return _CloseMn
        End Get
        Set(ByVal value As Integer)
            _CloseMn = value
        End Set
    End Property
#End Region

End Class
