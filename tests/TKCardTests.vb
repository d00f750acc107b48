''' <summary>
''' The record classes, App and CommException of TKCard against the MariaDB that db/start.sh starts (setting TKCARD_DB).
''' </summary>
Public Class TKCardTests
    Implements IDisposable

    ''' <summary>
    ''' Same setting and default as the example program, so the tests and the program started by
    ''' RunExample read one database.
    ''' </summary>
    Private mDB As String = If(Environment.GetEnvironmentVariable("TKCARD_DB"), "Server=localhost;Database=tkcard;User ID=tkcard;Password=tkcard")
    Private mConnection As MySqlConnection
    Private mCnt As FitsConnection
    ''' <summary>
    ''' The example program is expected beside the test assembly; AppTellsTheRunningProgram also
    ''' compares its last write time with the UpdateDate it prints.
    ''' </summary>
    Private mExample As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TKCardExample.exe")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own open connection and
    ''' emptied tables.
    ''' </summary>
    Sub New()
        mConnection = New MySqlConnection(mDB)
        mConnection.Open()
        mCnt = New FitsConnection(mConnection)
        ' Empties all three tables first, so a test's read-back sees only the rows it stored
        ' itself.
        Using vCmd As New MySqlCommand("DELETE FROM TKCardH; DELETE FROM TKCardI; DELETE FROM TKCardUse", mConnection)
            vCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Runs after each test and closes the connection the constructor opened.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mConnection.Dispose()
    End Sub

    ''' <summary>
    ''' Writes one row of the given columns and values (as parameters) and reads pTable back.
    ''' </summary>
    Private Function Store(pTable As String, pColumns As String, ParamArray pValues() As Object) As FitsRS
        Using vCmd As New MySqlCommand("", mConnection)
            Dim vNames As New List(Of String)
            ' Each value becomes a parameter @p0, @p1, …; three values give "VALUES
            ' (@p0,@p1,@p2)". Only the values are parameters; the table and column names are
            ' joined into the SQL text as given.
            For i As Integer = 0 To pValues.Length - 1
                vNames.Add("@p" & i)
                vCmd.Parameters.AddWithValue("@p" & i, pValues(i))
            Next
            vCmd.CommandText = "INSERT INTO " & pTable & " (" & pColumns & ") VALUES (" & String.Join(",", vNames) & ")"
            vCmd.ExecuteNonQuery()
        End Using
        ' Reads back the whole table, sorted by TKBatch, so the current row starts at the lowest
        ' batch rather than at the row just inserted.
        Return New FitsRS("SELECT * FROM " & pTable & " ORDER BY TKBatch", mCnt)
    End Function

    <Fact>
    Public Sub BatchRecordReadsItsRow()
        ' TKDateS is stored with a time of 10:30, but the getter reads it back as "2026/12/16",
        ' the gCalendar format without the time.
        Dim vH As New TKCardH(Store("TKCardH", "TKType,TKCust,TKBatch,TKNoB,TKNoE,TKCount,TKPrice,TKAmt,TKDateS,TKValidDate",
            "A1", "40", "XX00000001", "0001", "0100", 100, 40.5D, 4050D, #2026-12-16 10:30:00#, #2027-12-31#))
        Assert.Equal({"A1", "40", "XX00000001", "0001", "0100"}, {vH.TKType, vH.TKCust, vH.TKBatch, vH.TKNoB, vH.TKNoE})
        Assert.Equal(100, vH.TKCount)
        Assert.Equal({40.5D, 4050D}, {vH.TKPrice, vH.TKAmt})
        Assert.Equal({"2026/12/16", "2027/12/31"}, {vH.TKDateS, vH.TKValidDate})
    End Sub

    <Fact>
    Public Sub CardRecordReadsItsRowAndBalance()
        Dim vI As New TKCardI(Store("TKCardI", "TKDateS,TKType,TKCust,TKBatch,TKValidDate,TKNo,TKPrice,TKUseAmt,DelMark",
            #2026-01-02#, "A1", "40", "XX00000001", #2027-01-02#, "XX00000001-0001", 100D, 40D, "N"))
        Assert.Equal({"2026/01/02", "A1", "40", "XX00000001", "2027/01/02", "XX00000001-0001", "N"},
            {vI.TKDateS, vI.TKType, vI.TKCust, vI.TKBatch, vI.TKValidDate, vI.TKNo, vI.DelMark})
        ' No TKBalanceAmt column is stored; the expected 60 is TKPrice 100 minus TKUseAmt 40.
        Assert.Equal({100D, 40D, 60D}, {vI.TKPrice, vI.TKUseAmt, vI.TKBalanceAmt})
    End Sub

    <Fact>
    Public Sub UsageEntryReadsItsRow()
        Dim vU As New TKCardUse(Store("TKCardUse", "TKDateU,TKBatch,TKNo,TKUseAmt,TKBalance,StoreID",
            #2026-03-04 18:00:00#, "XX00000001", "XX00000001-0001", 12.5D, 87.5D, "S001"))
        Assert.Equal({"2026/03/04", "XX00000001", "XX00000001-0001", "S001"}, {vU.TKDateU, vU.TKBatch, vU.TKNo, vU.StoreID})
        Assert.Equal({12.5D, 87.5D}, {vU.TKUseAmt, vU.TKBalance})
    End Sub

    <Fact>
    Public Sub NewRecordsReadBackWhatIsSet()
        ' Records built without a row keep what is set; the date text "2026-12-16 08:00" reads
        ' back in the gCalendar form.
        Dim vH As New TKCardH() With {.TKBatch = "XX1", .TKCount = 7, .TKPrice = 1.25D, .TKDateS = "2026-12-16 08:00"}
        Assert.Equal({"XX1", "2026/12/16"}, {vH.TKBatch, vH.TKDateS})
        Assert.Equal(7, vH.TKCount)
        Assert.Equal(1.25D, vH.TKPrice)
        Dim vI As New TKCardI(mCnt) With {.TKPrice = 10D, .TKUseAmt = 12D}
        ' The balance is not held at zero: 10 minus 12 reads as -2.
        Assert.Equal(-2D, vI.TKBalanceAmt)
        Dim vU As New TKCardUse(mCnt) With {.TKUseAmt = 3D, .TKDateU = "2026-02-03"}
        Assert.Equal(3D, vU.TKUseAmt)
        Assert.Equal("2026/02/03", vU.TKDateU)
    End Sub

    <Fact>
    Public Sub BlankOrInvalidValuesReadAsEmptyOrZero()
        Dim vH As New TKCardH() With {.TKDateS = "", .TKValidDate = "not a date"}
        ' Item writes the raw text straight into the field, bypassing the typed setter, so the
        ' getter has to handle text that is not a number.
        vH.Item("TKAmt") = "abc"
        Assert.Equal({"", "", ""}, {vH.TKDateS, vH.TKValidDate, vH.TKType})
        Assert.Equal({0D, 0D}, {vH.TKPrice, vH.TKAmt})
        Assert.Equal(0, vH.TKCount)
    End Sub

    <Fact>
    Public Sub NullColumnsReadAsEmptyAndRowsAreWalkedToEOF()
        ' Only TKBatch is given, so every other column is NULL and must read as "" or 0. B2 goes
        ' in first to show that the ORDER BY still puts B1 first.
        Store("TKCardUse", "TKBatch", "B2")
        Dim vRS As FitsRS = Store("TKCardUse", "TKBatch", "B1")
        Dim vSeen As New List(Of String)
        Do While Not vRS.EOF
            Dim vU As New TKCardUse(vRS)
            Assert.Equal({"", "", ""}, {vU.TKDateU, vU.TKNo, vU.Item("StoreID")})
            Assert.Equal(0D, vU.TKBalance)
            vSeen.Add(vU.TKBatch)
            vRS.MoveNext()
        Loop
        Assert.Equal({"B1", "B2"}, vSeen)
    End Sub

    ''' <summary>
    ''' Runs the example program (under Mono) with the database setting pDB; its exit code and output.
    ''' </summary>
    Private Function RunExample(pDB As String, ByRef pOutput As String) As Integer
        Dim vInfo As New ProcessStartInfo("mono", mExample) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        vInfo.EnvironmentVariables("TKCARD_DB") = pDB
        Using vProcess As Process = Process.Start(vInfo)
            ' Output is read to its end before WaitForExit, so a full output pipe cannot leave
            ' both processes waiting.
            pOutput = vProcess.StandardOutput.ReadToEnd()
            vProcess.WaitForExit()
            Return vProcess.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub AppTellsTheRunningProgram()
        Dim vOutput As String = Nothing
        Assert.Equal(0, RunExample(mDB, vOutput))
        Assert.Contains(" EXEName=TKCardExample ", vOutput)
        Assert.Contains(" UpdateDate=" & IO.File.GetLastWriteTime(mExample).ToString("yyyy-MM-dd HH:mm:ss") & " PrevInstance=False", vOutput)
    End Sub

    <Fact>
    Public Sub UnreachableDatabaseRaisesCommExceptionWithItsReason()
        Dim vDB As String = "Server=localhost;Port=1;User ID=tkcard"
        ' The message from opening the connection directly is the reason the example must print:
        ' Program passes a DbException's message on through CommException and then returns 1.
        Dim vReason As String = Assert.ThrowsAny(Of MySqlException)(Sub() Call New MySqlConnection(vDB).Open()).Message
        Dim vOutput As String = Nothing
        Assert.Equal(1, RunExample(vDB, vOutput))
        Assert.Equal(vReason, vOutput.Trim())
    End Sub
End Class
