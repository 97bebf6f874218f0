''' <summary>
''' The rules that the jobs rest on: the checksums and the tile codes rewritten at start.
''' </summary>
Public Class Reglas

    <Fact>
    Public Sub CadaBloqueSumaCeroConUnaPalabraMenorQue1000()
        Dim b() As Byte = NuevaPartida()
        Dim resto As Integer = (&HF100 - Suma(b, 0)) And &HFFFF
        b(60000) = CByte(resto And &HFF)
        b(60001) = CByte(resto >> 8)
        Dim ruta As String = Escribir(b)
        Using form As PantallaPrincipal = Abrir(ruta)
            b = Guardar(form, ruta)
        End Using
        Assert.Equal({0, 0}, {Suma(b, 0), Suma(b, 90080)})
    End Sub

    ''' <summary>
    ''' The 16-bit sum of the little-endian words of the 90080-byte block at desde.
    ''' </summary>
    Private Function Suma(ByVal b() As Byte, ByVal desde As Integer) As Integer
        Dim total As Integer = 0
        For i As Integer = desde To desde + 90079 Step 2
            total = (total + Palabra(b, i)) And &HFFFF
        Next
        Return total
    End Function

    <Fact>
    Public Sub AlAbrirSeReescribenAlgunasCasillas()
        Dim b() As Byte = NuevaPartida()
        Dim casillas(,) As Integer = {{30, 0, &HFFF1}, {32, 0, 32}, {37, 0, 37}, {115, 0, 143}, {75, 21, &H1532}, {75, 22, &H164B}}
        For n As Integer = 0 To casillas.GetLength(0) - 1
            b(Casilla(n, 0)) = CByte(casillas(n, 0))
            b(Casilla(n, 0) + 1) = CByte(casillas(n, 1))
        Next
        Dim ruta As String = Escribir(b)
        Using form As PantallaPrincipal = Abrir(ruta)
            b = Guardar(form, ruta)
        End Using
        For n As Integer = 0 To casillas.GetLength(0) - 1
            Assert.Equal(casillas(n, 2), Palabra(b, Casilla(n, 0)))
        Next
    End Sub

End Class
