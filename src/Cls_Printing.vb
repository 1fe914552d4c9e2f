''' <summary>
''' Holds seven Short settings that callers read and write through plain get/set properties. There
''' is no validation, no logic linking the values and no required call order. Every value stays 0
''' until a caller assigns it.
''' </summary>
Public Class Cls_Printing

    ''' <summary>
    ''' Each backing field starts at 0 when the object is created, so an option that no setter has
    ''' touched reads back as 0.
    ''' </summary>
    Private _PrintToKitchen As Short
    Private _PrintBillDetail As Short
    Private _ShortenBillWhenCheckbill As Short
    Private _PrintSummaryProductGroupInBill As Short
    Private _RecordInOrderBook As Short
    Private _InsertStaffWhenSubmitOrder As Short
    Private _PrintBillDetailBeforeCheckBill As Short

#Region "Varible Properties"
    Public Property PrintToKitchen() As Short
        Get
            Return _PrintToKitchen
        End Get
        Set(ByVal value As Short)
            _PrintToKitchen = value
        End Set
    End Property
    Public Property PrintBillDetail() As Short
        Get
            Return _PrintBillDetail
        End Get
        Set(ByVal value As Short)
            _PrintBillDetail = value
        End Set
    End Property
    Public Property ShortenBillWhenCheckBill() As Short
        Get
            Return _ShortenBillWhenCheckbill
        End Get
        Set(ByVal value As Short)
            _ShortenBillWhenCheckbill = value
        End Set
    End Property
    Public Property PrintSummaryProductGroupBill() As Short
        Get
            Return _PrintSummaryProductGroupInBill
        End Get
        Set(ByVal value As Short)
            _PrintSummaryProductGroupInBill = value
        End Set
    End Property
    Public Property RecordInOrderBook() As Short
        Get
            Return _RecordInOrderBook
        End Get
        Set(ByVal value As Short)
            _RecordInOrderBook = value
        End Set
    End Property
    ''' <summary>
    ''' This property is declared without a type, so it is Object. The setter converts whatever it
    ''' receives into the Short field, so a value that cannot convert to Short, such as non-numeric
    ''' text or 40000, throws at assignment. The getter returns the stored Short boxed as Object.
    ''' </summary>
    Public Property InsertStaffWhenSubmitOrder()
        Get
            Return _InsertStaffWhenSubmitOrder
        End Get
        Set(ByVal value)
            _InsertStaffWhenSubmitOrder = value
        End Set
    End Property
    Public Property PrintBillDetailBeforeCheckBill() As Short
        Get
            Return _PrintBillDetailBeforeCheckBill
        End Get
        Set(ByVal value As Short)
            _PrintBillDetailBeforeCheckBill = value
        End Set
    End Property
#End Region


End Class
