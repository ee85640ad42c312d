' Stand-in for the MicroStation program (ustation), for machines without MicroStation. The build
' bundles it into the native program bin/Debug/net48/ustation, seen as a process named "ustation".
' A design file given on its command line becomes the active design file of the session that the
' MicroStationDGN stand-in shares; started without one, it closes the session's active file. It
' then waits until it is ended.
Module ustation
    Sub Main(ByVal args() As String)
        Dim oMicroStation As New MicroStationDGN.ApplicationClass

        If args.Length > 0 Then
            oMicroStation.OpenDesignFile(args(0))
        ElseIf oMicroStation.HasActiveDesignFile Then
            oMicroStation.ActiveDesignFile.Close()
        End If
        Console.WriteLine("ustation stand-in running, active design file: " & If(oMicroStation.HasActiveDesignFile, oMicroStation.ActiveDesignFile.FullName, "none"))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
