''' <summary>
''' The caller's part: lists every row of the three tables through the record classes, then App's
''' values. The database is the setting TKCARD_DB (default: MariaDB on localhost).
''' </summary>
Module Program
    Function Main() As Integer
        Try
            ListTables()
        Catch ex As CommException
            Console.WriteLine(ex.Message)
            Return 1
        End Try
        Print("App", New App, "Path,EXEName,Version,Title,UpdateDate,PrevInstance")
        Return 0
    End Function

    ''' <summary>
    ''' Reads the three tables; a database that can't be reached or read raises a CommException.
    ''' </summary>
    Private Sub ListTables()
        Try
            Using vConnection As New MySqlConnection(If(Environment.GetEnvironmentVariable("TKCARD_DB"),
                    "Server=localhost;Database=tkcard;User ID=tkcard;Password=tkcard"))
                vConnection.Open()
                Dim vCnt As New FitsConnection(vConnection)
                For Each vRS As FitsRS In Rows("TKCardH", vCnt)
                    Print("TKCardH", New TKCardH(vRS), "TKType,TKCust,TKBatch,TKNoB,TKNoE,TKCount,TKPrice,TKAmt,TKDateS,TKValidDate")
                Next
                For Each vRS As FitsRS In Rows("TKCardI", vCnt)
                    Print("TKCardI", New TKCardI(vRS), "TKDateS,TKType,TKCust,TKBatch,TKValidDate,TKNo,TKPrice,TKUseAmt,DelMark,TKBalanceAmt")
                Next
                For Each vRS As FitsRS In Rows("TKCardUse", vCnt)
                    Print("TKCardUse", New TKCardUse(vRS), "TKDateU,TKBatch,TKNo,TKUseAmt,TKBalance,StoreID")
                Next
            End Using
        Catch ex As DbException
            Throw New CommException(ex.Message)
        End Try
    End Sub

    Private Iterator Function Rows(pTable As String, pCnt As FitsConnection) As IEnumerable(Of FitsRS)
        Dim vRS As New FitsRS("SELECT * FROM " & pTable, pCnt)
        Do While Not vRS.EOF
            Yield vRS
            vRS.MoveNext()
        Loop
    End Function

    ''' <summary>
    ''' One line: the name, then each of the given properties of pObject as name=value.
    ''' </summary>
    Private Sub Print(pName As String, pObject As Object, pProperties As String)
        Dim vLine As String = pName & ":"
        For Each vProperty As String In pProperties.Split(","c)
            vLine &= " " & vProperty & "=" & CStr(CallByName(pObject, vProperty, CallType.Get))
        Next
        Console.WriteLine(vLine)
    End Sub
End Module
