Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Reads mirolia.sql from the test assembly's folder and finds the row whose id is 1 and whose user
''' is admin. It then checks that the row's 40-hex-digit hash matches what the login comparison
''' computes for that same text.
''' </summary>
Public Class InicioTests
    <Fact>
    Public Sub ElAdministradorDeMiroliaSqlEntraConAdmin()
        ' dxwInicio compares usuarios.SHA1Passwd with SHA1("GarsaNor." & password).
        Dim sql = File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(InicioTests).Assembly.Location), "mirolia.sql"))
        Dim fila = Regex.Match(sql, "\(1, 'admin', '([0-9a-f]{40})'")
        Assert.True(fila.Success)
        Assert.Equal(tsl5.crypt.SHA1("GarsaNor.admin"), fila.Groups(1).Value)
    End Sub
End Class
