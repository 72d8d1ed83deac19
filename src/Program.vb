''' <summary>
''' Entry point that runs one update check, then returns.
''' </summary>
Module Program
    Sub Main()
        CheckForUpdate()
    End Sub
End Module
