' Exposes one record's fields as properties that read and write straight through to the pvFields
' object, along with settings for the data location, owner, key buffer, string trimming and an
' extended field array, plus read-only status results. The field properties hold no state of their
' own, so replacing Fields changes what each of them returns. KBtoVar decodes a raw packed-decimal
' key buffer into the FapWsnr value of key 0 and stores it in pvKeys, where Keys exposes it.
Partial Public Class BtrieveTable10
    '-----------------------------------------------------------------------------------------------------------------------------------
    '- PRIVATE VARIABLES
    '-----------------------------------------------------------------------------------------------------------------------------------
    '-- DATA


    '-----------------------------------------------------------------------------------------------------------------------------------
    '- PROPERTY ACCESS
    '-----------------------------------------------------------------------------------------------------------------------------------


    '- STANDARD FIELDS --------------------------------------------------------------------------------------------------------
    '    unsigned 	KAF Lizenz Report Kommentar  	1 	fldfapreportkommentardr  	DECIMAL(1, 0)  
    Public Property fldfapreportkommentardr() As Decimal
        Set(value As Decimal)
            ' Writes into the shared pvFields object with no range check, so the DECIMAL(1, 0)
            ' width noted above is not enforced by this setter.
            Me.pvFields.fldfapreportkommentardr = value
        End Set
        Get
            Return Me.pvFields.fldfapreportkommentardr
        End Get
    End Property

    '    unsigned 	Clearing House CCIP 	<i>** Partner Specifics **</i>  	7 	fldfapccip  	CHAR(7)  
    Public Property fldfapccip() As String
        Set(value As String)
            Me.pvFields.fldfapccip = value
        End Set
        Get
            Return Me.pvFields.fldfapccip
        End Get
    End Property

    '    unsigned 	KAF Online PEP Per Terminaltyp 	<i>** Partner Specifics **</i>  	1 	fldfappepperterminaltyp  	DECIMAL(1, 0)  
    Public Property fldfappepperterminaltyp() As Decimal
        Set(value As Decimal)
            Me.pvFields.fldfappepperterminaltyp = value
        End Set
        Get
            Return Me.pvFields.fldfappepperterminaltyp
        End Get
    End Property

    '    unsigned 	Chip HKS <i>** Partner Specifics **</i> 	 	1 	<b>fldfapchiphks</b> 	DECIMAL(1, 0) 	
    Public Property fldfapchiphks() As Decimal
        Set(value As Decimal)
            Me.pvFields.fldfapchiphks = value
        End Set
        Get
            Return Me.pvFields.fldfapchiphks
        End Get
    End Property

    '    unsigned 	Spartenspezifische Kennzeichnung (EMV-Gutscheinlizenz) <i>** Partner Specifics **</i> 	 	2 	<b>fldfapspart</b> 	DECIMAL(2, 0) 	
    Public Property fldfapspart() As Decimal
        Set(value As Decimal)
            Me.pvFields.fldfapspart = value
        End Set
        Get
            Return Me.pvFields.fldfapspart
        End Get
    End Property

    '    unsigned 	Ausdrucken von Gutscheinen gestatten <i>** Partner Specifics **</i> 	 	1 	<b>fldfapgutschein</b> 	DECIMAL(1, 0) 	
    Public Property fldfapgutschein() As Decimal
        Set(value As Decimal)
            Me.pvFields.fldfapgutschein = value
        End Set
        Get
            Return Me.pvFields.fldfapgutschein
        End Get
    End Property

    '    unsigned 	Chipbestellkartenart <i>** Partner Specifics **</i> 	
    '     Folgende Schlüssel sind möglich: 
    '       Kartenart: Buchungskarte <b>0</b> 
    '       Kartenart: Auto-/Kraftstoffkarte <b>1</b> 
    '       Kartenart: Service-Logistik-Karte <b>2</b> 	1 	<b>fldfapchipordercardart</b> 	DECIMAL(1, 0) 	
    Public Property fldfapchipordercardart() As Decimal
        Set(value As Decimal)
            Me.pvFields.fldfapchipordercardart = value
        End Set
        Get
            Return Me.pvFields.fldfapchipordercardart
        End Get
    End Property

    '    unsigned 	Filler

    Public Property fldfiller() As String
        Set(value As String)
            ' Filler is passed through like the other strings, with no padding or length check.
            Me.pvFields.fldfiller = value
        End Set
        Get
            Return Me.pvFields.fldfiller
        End Get
    End Property

    Public Property DataPath() As String
        Set(value As String)
            Me.pvDataPath = value
        End Set
        Get
            Return Me.pvDataPath
        End Get
    End Property

    Public Property Owner() As String
        Set(value As String)
            Me.pvOwnerName = value
        End Set
        Get
            Return Me.pvOwnerName
        End Get
    End Property

    Public Property Directory() As String
        Set(value As String)
            Me.pvDirectory = value
        End Set
        Get
            Return Me.pvDirectory
        End Get
    End Property

    ''' <summary>
    ''' KBtoVar writes its decoded key into pvKeys, so this property is where that result is read
    ''' back.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Set(value As KeysStruct)
            Me.pvKeys = value
        End Set
        Get
            Return Me.pvKeys
        End Get
    End Property

    ''' <summary>
    ''' The flag is only stored here, and the string accessors in this file return values exactly as
    ''' held in pvFields.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Set(value As Boolean)
            Me.pvTrimStrings = value
        End Set
        Get
            Return Me.pvTrimStrings
        End Get
    End Property

    Public Property Fields() As FieldsClass
        Set(value As FieldsClass)
            ' Swapping this object redirects every field property in this file, since none of them
            ' caches a value.
            Me.pvFields = value
        End Set
        Get
            Return Me.pvFields
        End Get
    End Property

    Public Property Fields_ext() As FieldsClass()
        Set(value As FieldsClass())
            ' Kept apart from pvFields, so the single-record field properties never read or change
            ' this array.
            Me.pvFieldsExtr = value
        End Set
        Get
            Return Me.pvFieldsExtr
        End Get
    End Property

    ''' <summary>
    ''' There is no setter, so only code inside the class can change the reported status.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return Me.pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return Me.pvStatInfo
        End Get
    End Property

    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, pKey As Short)
        ' Only key number 0 is decoded, and any other key number leaves pvKeys unchanged.
        If pKey = 0 Then
            Dim byteValue, position As Integer
            Dim digits As New System.Text.StringBuilder(2)
            ' The high nibble of the value Cmmn_ReadByte returns for offset 1 becomes the last
            ' digit, and because the masked value is a multiple of 16, dividing by 16 is exact and
            ' CInt gives a clean 0 to 15.
            Dim digit As Integer = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And 240) / 16)
            digits.Insert(0, digit)
            ' Runs once and reads offset 0, inserting each digit at the front, so the string ends
            ' up as the high nibble of offset 0, then its low nibble, then the high nibble read
            ' above.
            For position = 2 To 2
                byteValue = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - position)
                digit = byteValue And 15
                digits.Insert(0, digit)
                digit = CInt((byteValue And 240) / 16)
                digits.Insert(0, digit)
            Next
            ' For example, bytes 0x12 at offset 0 and 0x3D at offset 1 give the string "123", so
            ' FapWsnr is 123 before the sign check, and a string such as "045" parses to 45.
            pvKeys.idx00_key0.FapWsnr = Decimal.Parse(digits.ToString())
            ' The low nibble of the offset-1 value carries the sign, and only 13 means negative,
            ' so 0x3D turns 123 into -123 while 12 or 15 leave it positive.
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And 15
            If digit = 13 Then
                pvKeys.idx00_key0.FapWsnr = Decimal.Negate(pvKeys.idx00_key0.FapWsnr)
            End If
        End If
    End Sub

End Class
