' Stand-in for the main program's part of the registry: the main program records the date of
' its last update as LastUpdate under its key in HKEY_LOCAL_MACHINE (under Mono, Mono's own registry).
' Usage: mono MainProgram.exe dd/MM/yyyy [--clear-download]   (--clear-download deletes DateDownload)
Imports Microsoft.Win32

Module MainProgram

    Sub Main(ByVal args As String())
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\ECUS4NET")
            key.SetValue("LastUpdate", args(0))
            If args.Contains("--clear-download") Then key.DeleteValue("DateDownload", False)
        End Using
    End Sub

End Module
