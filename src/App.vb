''' <summary>
''' Exposes shared read-only facts about the running program: its startup folder, assembly name,
''' version and title, the last write time of its executable, and whether another process with the
''' same name is running.
''' </summary>
Friend Class App

    Public Shared ReadOnly Property Path() As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public Shared ReadOnly Property EXEName() As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    Public Shared ReadOnly Property Version() As String
        Get
            Return My.Application.Info.Version.ToString
        End Get
    End Property

    Public Shared ReadOnly Property Title() As String
        Get
            Return My.Application.Info.Title
        End Get
    End Property

    Public Shared ReadOnly Property UpdateDate() As String
        Get
            Dim inputFile As String
            Dim info As IO.FileInfo

            ' Builds the path by appending ".exe" to the assembly name in the startup folder, so
            ' the result only points at the executable when the file is named after the assembly.
            inputFile = App.Path & "\" & App.EXEName & ".exe"
            info = New IO.FileInfo(inputFile)
            ' Formats the file time with a 24-hour clock, year first.
            Return Format(info.LastWriteTime, "yyyy-MM-dd HH:mm:ss")
        End Get
    End Property

    Public Shared ReadOnly Property PrevInstance() As Boolean
        Get
            Dim processname As String = App.EXEName
            ' The current process is included in the result, so a count above one means another
            ' process has the same name.
            If Process.GetProcessesByName(processname).Length > 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

End Class
