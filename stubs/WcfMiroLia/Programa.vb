' Working replacement for the program's file service: hosts ServiciosMiroLia at the address of App.config.
Module Programa

    Sub Main()
        Dim direccion As String = If(ConfigurationManager.AppSettings("Direccion"), "http://localhost:8733/ServiciosMiroLia")
        ' The same binding the program's client builds in Comun.ObtieneWCFServicioMirolia.
        Dim binding As New BasicHttpBinding()
        binding.Security.Mode = BasicHttpSecurityMode.None
        binding.MaxReceivedMessageSize = 2097152
        ' Exact: listen on the host of the address only (localhost), not on every interface.
        binding.HostNameComparisonMode = HostNameComparisonMode.Exact
        Dim host As New ServiceHost(GetType(ServiciosMiroLia), New Uri(direccion))
        host.AddServiceEndpoint(GetType(IServiciosMiroLia), binding, "")
        host.Open()
        Console.WriteLine("Servicio de ficheros en " & direccion & " (raíz " & ServiciosMiroLia.Raiz & ")")
        Console.WriteLine("Pulse Intro para terminar.")
        ' With no terminal (stdin closed or /dev/null) ReadLine returns Nothing at once: then run until killed.
        If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        host.Close()
    End Sub

End Module
