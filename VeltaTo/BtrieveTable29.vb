' Exposes each column of the current record directly on BtrieveTable29 by forwarding to the
' matching property of the pvFields object. Values assigned here are what StructtoDB packs on the
' next insert or update. Every successful read through DBtoStruct overwrites them. Setters go
' through FieldsClass, so assigning a different value raises its PropertyChanged event, and
' assigning an equal value does nothing. The first four properties match the segments of key 0 in
' KeysStruct, and the next three match the segments of key 1.
Partial Public Class BtrieveTable29

#Region " Properties "

#Region " Properties  US Key 0 "

    ''' <summary>
    ''' The column is a two-byte packed field, so only whole numbers from -999 to 999 survive a
    ''' write and a read. StructtoDB formats with F0, which rounds any fraction first; for example,
    ''' 12.6 is stored as 13.
    ''' </summary>
    Public Property ReceiptNo() As Decimal
        Get
            Return pvFields.ReceiptNo
        End Get
        Set(ByVal value As Decimal)
            pvFields.ReceiptNo = value
        End Set
    End Property

    ''' <summary>
    ''' Four packed bytes hold seven digits, so whole numbers from -9999999 to 9999999 round-trip.
    ''' </summary>
    Public Property ReceiptDate() As Decimal
        Get
            Return pvFields.ReceiptDate
        End Get
        Set(ByVal value As Decimal)
            pvFields.ReceiptDate = value
        End Set
    End Property

    ''' <summary>
    ''' The column is one character wide. StructtoDB pads an empty value to a single space, and
    ''' reads return that space unless TrimStrings is set.
    ''' </summary>
    Public Property fldwzart() As String
        Get
            Return pvFields.fldwzart
        End Get
        Set(ByVal value As String)
            pvFields.fldwzart = value
        End Set
    End Property

    ''' <summary>
    ''' Six bytes hold eleven digits, the widest whole-number column in the record.
    ''' </summary>
    Public Property VoucherNo() As Decimal
        Get
            Return pvFields.VoucherNo
        End Get
        Set(ByVal value As Decimal)
            pvFields.VoucherNo = value
        End Set
    End Property

#End Region

#Region " Properties  US Key 1 "

    ''' <summary>
    ''' Uses the same two-byte, three-digit layout as ReceiptNo.
    ''' </summary>
    Public Property ReceiptRef() As Decimal
        Get
            Return pvFields.ReceiptRef
        End Get
        Set(ByVal value As Decimal)
            pvFields.ReceiptRef = value
        End Set
    End Property

    Public Property LineNo() As Decimal
        Get
            Return pvFields.LineNo
        End Get
        Set(ByVal value As Decimal)
            pvFields.LineNo = value
        End Set
    End Property

    Public Property LineDate() As Decimal
        Get
            Return pvFields.LineDate
        End Get
        Set(ByVal value As Decimal)
            pvFields.LineDate = value
        End Set
    End Property

#End Region

#Region " Properties  DU Key     "

    ''' <summary>
    ''' Stored 25 characters wide; a read without TrimStrings returns the value padded to that
    ''' width.
    ''' </summary>
    Public Property fldwzliname() As String
        Get
            Return pvFields.fldwzliname
        End Get
        Set(ByVal value As String)
            pvFields.fldwzliname = value
        End Set
    End Property

    Public Property InvoiceNo() As Decimal
        Get
            Return pvFields.InvoiceNo
        End Get
        Set(ByVal value As Decimal)
            pvFields.InvoiceNo = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return pvFields.Text
        End Get
        Set(ByVal value As String)
            pvFields.Text = value
        End Set
    End Property

    Public Property fldwzzart() As String
        Get
            Return pvFields.fldwzzart
        End Get
        Set(ByVal value As String)
            pvFields.fldwzzart = value
        End Set
    End Property

    Public Property DueDate() As Decimal
        Get
            Return pvFields.DueDate
        End Get
        Set(ByVal value As Decimal)
            pvFields.DueDate = value
        End Set
    End Property

    Public Property PaymentDate() As Decimal
        Get
            Return pvFields.PaymentDate
        End Get
        Set(ByVal value As Decimal)
            pvFields.PaymentDate = value
        End Set
    End Property

    ''' <summary>
    ''' Eleven packed digits carry three implied decimals, which leaves at most eight digits before
    ''' the point. StructtoDB rounds to three places through the F3 format; TaxAmount and
    ''' GrossAmount behave the same way.
    ''' </summary>
    Public Property NetAmount() As Decimal
        Get
            Return pvFields.NetAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.NetAmount = value
        End Set
    End Property

    Public Property TaxAmount() As Decimal
        Get
            Return pvFields.TaxAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.TaxAmount = value
        End Set
    End Property

    Public Property GrossAmount() As Decimal
        Get
            Return pvFields.GrossAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.GrossAmount = value
        End Set
    End Property

    ''' <summary>
    ''' The column is a single byte, leaving room for one digit beside the sign nibble, so only
    ''' whole values from -9 to 9 round-trip.
    ''' </summary>
    Public Property PaidAmount() As Decimal
        Get
            Return pvFields.PaidAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.PaidAmount = value
        End Set
    End Property

    Public Property fldwzkassendatum() As Decimal
        Get
            Return pvFields.fldwzkassendatum
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldwzkassendatum = value
        End Set
    End Property

    Public Property fldwzlaumbuvonbetr() As Decimal
        Get
            Return pvFields.fldwzlaumbuvonbetr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldwzlaumbuvonbetr = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to the fldwzlaumbuaufbetr column of FieldsClass under a different name; it holds three
    ''' digits.
    ''' </summary>
    Public Property RunningTo() As Decimal
        Get
            Return pvFields.RunningTo
        End Get
        Set(ByVal value As Decimal)
            pvFields.RunningTo = value
        End Set
    End Property

    Public Property LanRef() As String
        Get
            Return pvFields.LanRef
        End Get
        Set(ByVal value As String)
            pvFields.LanRef = value
        End Set
    End Property

    Public Property WsNo() As Decimal
        Get
            Return pvFields.WsNo
        End Get
        Set(ByVal value As Decimal)
            pvFields.WsNo = value
        End Set
    End Property

    ''' <summary>
    ''' Whole numbers only, in a two-byte column, so the range is -999 to 999.
    ''' </summary>
    Public Property ReversedAmount() As Decimal
        Get
            Return pvFields.ReversedAmount
        End Get
        Set(ByVal value As Decimal)
            pvFields.ReversedAmount = value
        End Set
    End Property

    ''' <summary>
    ''' A one-byte column like PaidAmount, so one digit and a sign.
    ''' </summary>
    Public Property fldwzbereitsgedruckt() As Decimal
        Get
            Return pvFields.fldwzbereitsgedruckt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldwzbereitsgedruckt = value
        End Set
    End Property

    ''' <summary>
    ''' Stored 36 characters wide and padded with spaces on write.
    ''' </summary>
    Public Property RecordGuid() As String
        Get
            Return pvFields.RecordGuid
        End Get
        Set(ByVal value As String)
            pvFields.RecordGuid = value
        End Set
    End Property

#End Region

#End Region

End Class
