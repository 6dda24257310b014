''' <summary>
''' WPF application class; this part declares no members or handlers.
''' </summary>
Class Application
End Class
