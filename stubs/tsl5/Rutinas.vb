' Working replacement for the maker's tsl5.crypt and tsl5.Rutinas: hashing and the routines that
' read the menus' action tags.
Namespace tsl5
    Public Class crypt
        ''' <summary>SHA-1 of the UTF-8 bytes of texto, as 40 lower-case hex digits.</summary>
        Public Shared Function SHA1(texto As String) As String
            Using sha = System.Security.Cryptography.SHA1.Create()
                Return String.Concat(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(texto)).Select(Function(b) b.ToString("x2")))
            End Using
        End Function
    End Class

    Public Class Rutinas
        ''' <summary>Value of clave in a tag of CLAVE=valor pairs joined by ";" (keys case-insensitive); "" when absent.</summary>
        Public Shared Function Ttagi(tag As Object, clave As String) As String
            For Each par In If(tag, "").ToString.Split(";"c)
                Dim i = par.IndexOf("="c)
                If i > 0 AndAlso String.Equals(par.Substring(0, i).Trim, clave, StringComparison.OrdinalIgnoreCase) Then Return par.Substring(i + 1).Trim
            Next
            Return ""
        End Function

        ''' <summary>The type of that full name among the loaded assemblies, Nothing when none has it.</summary>
        Public Shared Function FindType(nombre As String) As Type
            For Each ensamblado In AppDomain.CurrentDomain.GetAssemblies()
                Dim tipo = ensamblado.GetType(nombre, False, True)
                If tipo IsNot Nothing Then Return tipo
            Next
            Return Nothing
        End Function
    End Class
End Namespace
