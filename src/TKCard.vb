' Maps three kinds of record onto FitsData rows, one class per table. Each class passes its own
' fixed table name to the base constructor, so a row can be created empty, bound to a
' FitsConnection, or loaded from a FitsRS. Every property reads and writes a column of the same
' name through Item, so the string key, not the property name, decides which column is touched.
' String date columns are checked and reformatted with gCalendar on read, and numeric columns are
' passed through ValFS before being returned as Integer or Decimal. TKCardUse stores its balance
' in a column, while TKCardI works its balance out from price and usage each time it is read.
Option Compare Text
Option Explicit On
Imports C1.Win.C1FlexGrid
#Region "Class TKCardH"
''' <summary>
''' Describes a batch of tickets by type, customer amount, batch number, the first and last ticket
''' numbers, count, price, total and dates.
''' </summary>
Friend Class TKCardH
	Inherits FitsData
	
	''' <summary>
	''' The three constructors differ only in what they hand to FitsData: nothing more, an open
	''' connection, or a recordset to fill from. The table name stays the same in all three.
	''' </summary>
	Sub New()
		MyBase.New("TKCardH")
	End Sub
    Sub New(pCnt As FitsConnection)
        MyBase.New("TKCardH", pCnt)
    End Sub
	Sub New(pRS As FitsRS)
		MyBase.New("TKCardH", pRS)
	End Sub
    ''' <summary>
    ''' 四緒5年票種
    ''' </summary>
    Public Property TKType() As String 'nvarchar(2) NULL,
		Set(Value As String)
			Item("TKType") = Value
		End Set
		Get
			Return Item("TKType")
		End Get
	End Property
    ''' <summary>
    ''' 40/100金額/20180921
    ''' </summary>
    Public Property TKCust() As String 'nvarchar(2) NULL,
        Set(Value As String)
            Item("TKCust") = Value
        End Set
        Get
            Return Item("TKCust")
        End Get
    End Property
    ''' <summary>
    ''' 批號,例:XX00000001
    ''' </summary>
    Public Property TKBatch() As String 'nvarchar(12) NULL,
		Set(Value As String)
			Item("TKBatch") = Value
		End Set
		Get
			Return Item("TKBatch")
		End Get
	End Property
	Public Property TKNoB() As String 'nvarchar(12) NULL,
		Set(Value As String)
			Item("TKNoB") = Value
		End Set
		Get
			Return Item("TKNoB")
		End Get
	End Property
	Public Property TKNoE() As String 'nvarchar(12) NULL,
		Set(Value As String)
			Item("TKNoE") = Value
		End Set
		Get
			Return Item("TKNoE")
		End Get
	End Property
	Public Property TKCount() As Integer 'decimal(6,0) NULL,
		Set(Value As Integer)
			' The Integer is written as is. The getter below turns the stored value back through
			' ValFS and Convert.ToInt32, so if that value were fractional, 2.5 would be rounded
			' half to even and come back as 2.
			Item("TKCount") = value
		End Set
		Get
			Return Convert.ToInt32(ValFS(Item("TKCount")))
		End Get
	End Property
    ''' <summary>
    ''' decimal(12,2)
    ''' </summary>
	Public Property TKPrice() As decimal 'decimal(8,2) NULL,
		Set(Value As decimal)
			Item("TKPrice") = value
		End Set
		Get
			Return ValFS(Item("TKPrice"))
		End Get
	End Property
    ''' <summary>
    ''' decimal(12,2)
    ''' </summary>
    Public Property TKAmt() As decimal 'decimal(8,2) NULL,
        Set(Value As decimal)
            Item("TKAmt") = value
        End Set
        Get
            Return ValFS(Item("TKAmt"))
        End Get
    End Property
    ''' <summary>
    ''' datetime
    ''' </summary>
	Public Property TKDateS() As String 'datetime NULL,
		Set(Value As String)
			Item("TKDateS") = value
		End Set
		Get
            ' An empty value returns "" right away. The IsDate check must come before CVDate,
            ' because CVDate throws on text that is not a date; such text also comes back as "". A
            ' valid date is returned as text in the gCalendar format.
            Dim vRet As String = Item("TKDateS")
            If vRet = "" Then Return ""
            If Not IsDate(vRet) Then Return ""
            Return Format(CVDate(vRet), gCalendar)
		End Get
	End Property
    ''' <summary>
    ''' 使用有效日期
    ''' </summary>
    Public Property TKValidDate() As String 'datetime NULL,
        Set(Value As String)
            Item("TKValidDate") = value
        End Set
        Get
            ' This uses the same empty, invalid and formatted rules as TKDateS above. Callers
            ' comparing dates get back formatted text, not a Date.
            Dim vRet As String = Item("TKValidDate")
            If vRet = "" Then Return ""
            If Not IsDate(vRet) Then Return ""
            Return Format(CVDate(vRet), gCalendar)
        End Get
    End Property

End Class
#End Region
#Region "Class TKCardI"
''' <summary>
''' TKCardI棄用
''' </summary>
Friend Class TKCardI
    Inherits FitsData

    ''' <summary>
    ''' TKCardI is built on its own table in the same three ways as TKCardH.
    ''' </summary>
    Sub New()
        MyBase.New("TKCardI")
    End Sub
    Sub New(pCnt As FitsConnection)
        MyBase.New("TKCardI", pCnt)
    End Sub
    Sub New(pRS As FitsRS)
        MyBase.New("TKCardI", pRS)
    End Sub
    Public Property TKDateS() As String 'datetime NULL,
        Set(Value As String)
            Item("TKDateS") = value
        End Set
        Get
            ' This follows the same rules as TKCardH.TKDateS: empty or non-date text gives "", and
            ' anything else is formatted with gCalendar.
            Dim vRet As String = Item("TKDateS")
            If vRet = "" Then Return ""
            If Not IsDate(vRet) Then Return ""
            Return Format(CVDate(vRet), gCalendar)
        End Get
    End Property
    ''' <summary>
    ''' 四緒5年票種
    ''' </summary>
    Public Property TKType() As String 'nvarchar(2) NULL,
        Set(Value As String)
            Item("TKType") = Value
        End Set
        Get
            Return Item("TKType")
        End Get
    End Property
    ''' <summary>
    ''' 40/100金額/20180921
    ''' </summary>
    Public Property TKCust() As String 'nvarchar(2) NULL,
        Set(Value As String)
            Item("TKCust") = Value
        End Set
        Get
            Return Item("TKCust")
        End Get
    End Property
    Public Property TKBatch() As String 'nvarchar(12) NULL,
        Set(Value As String)
            Item("TKBatch") = Value
        End Set
        Get
            Return Item("TKBatch")
        End Get
    End Property
    Public Property TKValidDate() As String 'datetime NULL,
        Set(Value As String)
            Item("TKValidDate") = value
        End Set
        Get
            Dim vRet As String = Item("TKValidDate")
            If vRet = "" Then Return ""
            If Not IsDate(vRet) Then Return ""
            Return Format(CVDate(vRet), gCalendar)
        End Get
    End Property
    Public Property TKNo() As String
        Set(Value As String)
            Item("TKNo") = Value
        End Set
        Get
            Return Item("TKNo")
        End Get
    End Property
    Public Property TKPrice() As decimal
        Set(Value As decimal)
            Item("TKPrice") = value
        End Set
        Get
            Return ValFS(Item("TKPrice"))
        End Get
    End Property
    Public Property TKUseAmt() As decimal
        Set(Value As decimal)
            Item("TKUseAmt") = value
        End Set
        Get
            Return ValFS(Item("TKUseAmt"))
        End Get
    End Property
    Public Property DelMark() As String
        Set(Value As String)
            Item("DelMark") = Value
        End Set
        Get
            Return Item("DelMark")
        End Get
    End Property
    Public ReadOnly Property TKBalanceAmt() As decimal
        Get
            ' The balance is worked out on each read and is not stored. For example, a price of
            ' 100 with a use amount of 35 gives 65. It goes below zero if the use amount is
            ' greater than the price.
            Return TKPrice - TKUseAmt
        End Get
    End Property
End Class
#End Region
#Region "Class TKCardUse"
''' <summary>
''' Each instance holds one use of one ticket: the date, batch, ticket number, amount used, the
''' balance left and the store.
''' </summary>
Friend Class TKCardUse
	Inherits FitsData
	
	Sub New()
		MyBase.New("TKCardUse")
	End Sub
	Sub New(pCnt As FitsConnection)
        MyBase.New("TKCardUse", pCnt)
	End Sub
	Sub New(pRS As FitsRS)
		MyBase.New("TKCardUse", pRS)
	End Sub
	Public Property TKDateU() As String 'datetime NULL,
		Set(Value As String)
			Item("TKDateU") = value
		End Set
		Get
            ' The use date is checked and formatted in the same way as the date properties above,
            ' so invalid stored text reads as "".
            Dim vRet As String = Item("TKDateU")
            If vRet = "" Then Return ""
            If Not IsDate(vRet) Then Return ""
            Return Format(CVDate(vRet), gCalendar)
		End Get
	End Property
    ''' <summary>
    ''' 批號,例:XX00000001
    ''' </summary>
    Public Property TKBatch() As String 'nvarchar(12) NULL,
		Set(Value As String)
			Item("TKBatch") = Value
		End Set
		Get
			Return Item("TKBatch")
		End Get
	End Property
    ''' <summary>
    ''' XX000000001-000000001001
    ''' </summary>
	Public Property TKNo() As String
		Set(Value As String)
			Item("TKNo") = Value
		End Set
		Get
			Return Item("TKNo")
		End Get
	End Property
	Public Property TKUseAmt() As decimal 'decimal(8,2) NULL,
		Set(Value As decimal)
			Item("TKUseAmt") = value
		End Set
		Get
			Return ValFS(Item("TKUseAmt"))
		End Get
	End Property
    ''' <summary>
    ''' Unlike TKCardI.TKBalanceAmt, this balance is whatever value was written to the column.
    ''' Nothing in this class keeps it in step with TKUseAmt.
    ''' </summary>
    Public Property TKBalance() As decimal 'decimal(8,2) NULL,
        Set(Value As decimal)
            Item("TKBalance") = value
        End Set
        Get
            Return ValFS(Item("TKBalance"))
        End Get
    End Property
	Public Property StoreID() As String 'nvarchar(6) NULL,
		Set(Value As String)
			Item("StoreID") = Value
		End Set
		Get
			Return Item("StoreID")
		End Get
	End Property

End Class
#End Region
