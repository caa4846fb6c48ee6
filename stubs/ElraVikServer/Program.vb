' Entry point of the ElraVik server stand-in (see ElraVikServer.vb), which stands in for the ElraVik
' server that cannot be had here:
'   MONO_IOMAP=all mono stubs/ElraVikServer/bin/Debug/net48/ElraVikServer.exe [--port 8765] [--data FILE]
' The data file defaults to elravik-data.xml beside the exe. Runs until stopped (Ctrl+C).

Module Program

    Function Main(strArgs As String()) As Integer
        Dim intPort As Integer = 8765
        Dim strDataFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "elravik-data.xml")

        For intArg As Integer = 0 To strArgs.Length - 1
            Select Case strArgs(intArg).ToLowerInvariant()
                Case "--port"
                    If intArg + 1 >= strArgs.Length OrElse Not Integer.TryParse(strArgs(intArg + 1), intPort) Then Return Usage()
                    intArg += 1
                Case "--data"
                    If intArg + 1 >= strArgs.Length Then Return Usage()
                    strDataFile = strArgs(intArg + 1)
                    intArg += 1
                Case Else
                    Return Usage()
            End Select
        Next

        Dim objServer As New ElraVikServer(strDataFile, intPort) With {.Verbose = True}
        Try
            objServer.Start()
        Catch ex As Exception
            Console.Error.WriteLine("Could not start: " & ex.Message)
            Return 1
        End Try

        Console.WriteLine("ElraVik server stand-in listening on " & objServer.Url)
        Console.WriteLine("  SOAP endpoint: " & objServer.Url.TrimEnd("/"c) & ElraVikServer.ServicePath)
        Console.WriteLine("  Update page:   " & objServer.Url & "update")
        Console.WriteLine("  Data file:     " & objServer.DataFile)
        Console.WriteLine("  Uploads:       " & objServer.UploadFolder)
        Console.WriteLine("Users (name / password):")
        For Each strUser As String In objServer.UserList()
            Console.WriteLine("  " & strUser)
        Next
        Console.WriteLine("Stop with Ctrl+C.")
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

    Private Function Usage() As Integer
        Console.Error.WriteLine("Usage: ElraVikServer.exe [--port 8765] [--data FILE]")
        Return 2
    End Function

End Module
