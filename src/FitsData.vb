#Region "Class FitsData"
''' <summary>
''' One record of one table: its fields by name, each kept as text. A field never set, or NULL in
''' the database, reads as "".
''' </summary>
Friend Class FitsData
    Private mTable As String
    Private mCnt As FitsConnection
    Private mFields As New Dictionary(Of String, String)

    Sub New(pTable As String)
        mTable = pTable
    End Sub
    Sub New(pTable As String, pCnt As FitsConnection)
        mTable = pTable
        mCnt = pCnt
    End Sub
    ''' <summary>
    ''' Takes every column of the current row of pRS by its column name.
    ''' </summary>
    Sub New(pTable As String, pRS As FitsRS)
        mTable = pTable
        For Each vColumn As DataColumn In pRS.Row.Table.Columns
            Item(vColumn.ColumnName) = Convert.ToString(pRS(vColumn.ColumnName))
        Next
    End Sub
    Public Property Item(pField As String) As String
        Set(Value As String)
            mFields(pField) = Value
        End Set
        Get
            Dim vRet As String = Nothing
            mFields.TryGetValue(pField, vRet)
            Return If(vRet, "")
        End Get
    End Property
End Class
#End Region
#Region "Class FitsConnection"
''' <summary>
''' The database connection that records are tied to and record sets are read through. The caller
''' makes and opens the ADO.NET connection, so no database provider is named here.
''' </summary>
Friend Class FitsConnection
    Public ReadOnly Connection As DbConnection

    Sub New(pConnection As DbConnection)
        Connection = pConnection
    End Sub
End Class
#End Region
#Region "Class FitsRS"
''' <summary>
''' The rows of one query, with a current row that starts at the first.
''' </summary>
Friend Class FitsRS
    Private mTable As New DataTable
    Private mIndex As Integer

    Sub New(pSQL As String, pCnt As FitsConnection)
        Using vCmd As DbCommand = pCnt.Connection.CreateCommand()
            vCmd.CommandText = pSQL
            Using vReader As DbDataReader = vCmd.ExecuteReader()
                mTable.Load(vReader)
            End Using
        End Using
    End Sub
    Public ReadOnly Property EOF() As Boolean
        Get
            Return mIndex >= mTable.Rows.Count
        End Get
    End Property
    Public Sub MoveNext()
        mIndex += 1
    End Sub
    Public ReadOnly Property Row() As DataRow
        Get
            Return mTable.Rows(mIndex)
        End Get
    End Property
    Default Public ReadOnly Property Item(pField As String) As Object
        Get
            Return Row(pField)
        End Get
    End Property
End Class
#End Region
#Region "Module FitsFunctions"
Friend Module FitsFunctions
    ''' <summary>
    ''' The date format of the records' date getters.
    ''' </summary>
    Public gCalendar As String = "yyyy/MM/dd"

    ''' <summary>
    ''' A field's value as a number; blank or not a number gives 0.
    ''' </summary>
    Public Function ValFS(pValue As Object) As Decimal
        Dim vRet As Decimal
        Decimal.TryParse(Convert.ToString(pValue), vRet)
        Return vRet
    End Function

    ''' <summary>
    ''' VB6's conversion to Date.
    ''' </summary>
    Public Function CVDate(pValue As Object) As Date
        Return CDate(pValue)
    End Function
End Module
#End Region
