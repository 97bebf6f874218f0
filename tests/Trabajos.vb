''' <summary>
''' One test for each job of the form, run through its controls and handlers.
''' </summary>
Public Class Trabajos

    <Fact>
    Public Sub AbrirMuestraPuebloJugadoresYVecinosYGuarda512KB()
        ' NuevaPartida(2 * Tam) builds a 524288-byte save, so the last assertion shows that saving
        ' keeps the file at its opened length rather than Tam.
        Dim ruta As String = Escribir(NuevaPartida(2 * Tam))
        Using form As PantallaPrincipal = Abrir(ruta)
            Assert.EndsWith(" - Town", form.Text)
            Dim jugadores As ComboBox = Ctl(Of ComboBox)(form, "ComboPlayer")
            Assert.Equal({"Ana", "<empty>"}, {jugadores.Items(0), jugadores.Items(1)})
            Dim vecinos As ComboBox = Ctl(Of ComboBox)(form, "ComboNeighbor")
            ' Slots 0 and 1 carry 3 and 5 at byte 115 of their 1792-byte records and slot 2
            ' carries &HFF, which this test expects to show as two names and "<empty>".
            Assert.Equal({"Anabelle", "Pinky", "<empty>"}, {vecinos.Items(0), vecinos.Items(1), vecinos.Items(2)})
            Assert.Equal(2 * Tam, Guardar(form, ruta).Length)
        End Using
    End Sub

    <Fact>
    Public Sub ClicEnMapaPoneQuitaYEligePatrones()
        Dim b() As Byte = NuevaPartida()
        ' &HA7 + 2 * 8 + 5 is &HBC; the right click below is expected to select player 2 and
        ' pattern 5 from this tile.
        b(Casilla(5, 5)) = &HA7 + 2 * 8 + 5
        b(Casilla(5, 5) + 1) = 0
        Dim ruta As String = Escribir(b)
        Using form As PantallaPrincipal = Abrir(ruta)
            Dim jugadores As ComboBox = Ctl(Of ComboBox)(form, "ComboPlayer")
            Dim patrones As ComboBox = Ctl(Of ComboBox)(form, "ComboPatterns")
            ' With player 1 and pattern 3 selected, the left click on (1,2) must store &HA7 + 1 *
            ' 8 + 3 = &HB2, checked after saving.
            jugadores.SelectedIndex = 1
            patrones.SelectedIndex = 3
            ' Clic turns tile (1,2) into pixel (10,17), the middle of its 7-pixel cell.
            Clic(form, 1, 2, MouseButtons.Left)
            ' A second left click on the same tile removes it again, leaving &HFFF1, the empty
            ' code NuevaPartida writes.
            Clic(form, 3, 4, MouseButtons.Left)
            Clic(form, 3, 4, MouseButtons.Left)
            Clic(form, 5, 5, MouseButtons.Right)
            Assert.Equal({2, 5}, {jugadores.SelectedIndex, patrones.SelectedIndex})
            b = Guardar(form, ruta)
        End Using
        Assert.Equal(&HB2, Palabra(b, Casilla(1, 2)))
        Assert.Equal(&HFFF1, Palabra(b, Casilla(3, 4)))
    End Sub

    <Fact>
    Public Sub CambiarAparienciaSeGuardaEnLasDosCopias()
        Dim ruta As String = Escribir(NuevaPartida())
        Dim b() As Byte
        Using form As PantallaPrincipal = Abrir(ruta)
            Ctl(Of ComboBox)(form, "FaceComboBox").SelectedIndex = 4
            Ctl(Of ComboBox)(form, "HairStyleComboBox").SelectedIndex = 9
            Ctl(Of ComboBox)(form, "HairColorComboBox").SelectedIndex = 7
            Ctl(Of ComboBox)(form, "TanComboBox").SelectedIndex = 1
            b = Guardar(form, ruta)
        End Using
        ' The two 90080-byte blocks start at 0 and 90080, the same ones the checksum test sums,
        ' and both must hold the new appearance bytes.
        For Each copia As Integer In {0, 90080}
            Assert.Equal({&H94, &H17}, {b(copia + 12 + 8764), b(copia + 12 + 8765)})
        Next
    End Sub

    <Fact>
    Public Sub ImportarPatronMuestraSuNombreYRechazaOtroTamaño()
        ' 552 bytes, with the first 512 filled from a repeating run of seven values and the name
        ' written at 534 with Texto's letter table.
        Dim patron(551) As Byte
        For i As Integer = 0 To 511
            patron(i) = CByte(&H12 + (i Mod 7) * &H11)
        Next
        Texto(patron, 534, "Flor")
        Dim ruta As String = Escribir(NuevaPartida())
        Dim b() As Byte
        Using form As PantallaPrincipal = Abrir(ruta)
            Dim patrones As ComboBox = Ctl(Of ComboBox)(form, "ComboPatterns")
            patrones.SelectedIndex = 2
            ' ElegirArchivo must come before Pulsar, since its timer has to be running when the
            ' modal open dialog appears.
            ElegirArchivo(Escribir(patron, ".acww"))
            Pulsar(form, "loadpattern")
            Assert.Equal("Flor", patrones.Items(2))
            patrones.SelectedIndex = 3
            ' A file one byte short of 552 must be refused.
            ElegirArchivo(Escribir(New Byte(550) {}, ".acww"))
            ' The message box has an empty caption, so the kept text begins with ": ".
            Dim dicho As Func(Of String) = ResponderMensaje("OK")
            Pulsar(form, "loadpattern")
            Assert.Equal(": Incorrect file.", dicho())
            Assert.Equal("", patrones.Items(3))
            b = Guardar(form, ruta)
        End Using
        ' The imported slot 2 lands at 12 + 552 * 2 unchanged, while the refused slot 3 stays all
        ' zero.
        Assert.Equal(patron, b.Skip(12 + 552 * 2).Take(552))
        Assert.All(b.Skip(12 + 552 * 3).Take(552), Sub(x) Assert.Equal(0, x))
    End Sub

    <Fact>
    Public Sub ExportarPatronEscribeSus552Bytes()
        Dim b() As Byte = NuevaPartida()
        For i As Integer = 0 To 551
            ' Player 1's pattern 6 is read from 12 + 8844 + 552 * 6; the counting bytes make any
            ' shifted or partial copy fail the final comparison.
            b(12 + 8844 + 552 * 6 + i) = CByte(i Mod 256)
        Next
        Dim destino As String = RutaNueva(".acww")
        Using form As PantallaPrincipal = Abrir(Escribir(b))
            Ctl(Of ComboBox)(form, "ComboPlayer").SelectedIndex = 1
            Ctl(Of ComboBox)(form, "ComboPatterns").SelectedIndex = 6
            ElegirArchivo(destino)
            Pulsar(form, "savepattern")
        End Using
        Assert.Equal(b.Skip(12 + 8844 + 552 * 6).Take(552), File.ReadAllBytes(destino))
    End Sub

    <Fact>
    Public Sub GuardarMapaEscribeCasillasYAcres()
        Dim b() As Byte = NuevaPartida()
        ' Of these four codes, the written map keeps &HB0 and &H5012 and turns &H1012 and &H4F12
        ' into &HFFF1.
        b(Casilla(0, 0)) = &HB0 : b(Casilla(0, 0) + 1) = 0
        b(Casilla(1, 0)) = &H12 : b(Casilla(1, 0) + 1) = &H10
        b(Casilla(2, 0)) = &H12 : b(Casilla(2, 0) + 1) = &H4F
        b(Casilla(3, 0)) = &H12 : b(Casilla(3, 0) + 1) = &H50
        ' The 36 bytes just before the tile area at 50004 go to the end of the map file, after its
        ' 64 * 64 * 2 = 8192 tile bytes, giving 8228.
        For i As Integer = 0 To 35
            b(49968 + i) = CByte(i + 1)
        Next
        Dim destino As String = RutaNueva(".acwwmap")
        Using form As PantallaPrincipal = Abrir(Escribir(b))
            ElegirArchivo(destino)
            Pulsar(form, "SaveFlowerMap")
        End Using
        Dim mapa() As Byte = File.ReadAllBytes(destino)
        Assert.Equal(8228, mapa.Length)
        Assert.Equal({&HB0, &HFFF1, &HFFF1, &H5012, &HFFF1}, {Palabra(mapa, 0), Palabra(mapa, 2), Palabra(mapa, 4), Palabra(mapa, 6), Palabra(mapa, 8)})
        Assert.Equal(b.Skip(49968).Take(36), mapa.Skip(8192))
    End Sub

    <Fact>
    Public Sub AmigosListaLosConocidosDelVecino()
        Dim b() As Byte = NuevaPartida()
        ' 35388 + 1792 + 208 = 37388 lies 208 bytes into the second 1792-byte neighbour record,
        ' the slot chosen below.
        Dim registro As Integer = 35388 + 1792 + 104 * 2
        Texto(b, registro + 12, "Bob")
        Texto(b, registro + 2, "Elm")
        Texto(b, registro + 74, "Oak")
        b(registro + 84) = 7
        Using form As PantallaPrincipal = Abrir(Escribir(b))
            Ctl(Of ComboBox)(form, "ComboNeighbor").SelectedIndex = 1
            Dim dicho As Func(Of String) = ResponderMensaje("OK")
            Pulsar(form, "InfoNeighbor")
            ' The message is built from the name at +12, the two texts at +2 and +74 and the
            ' number at +84.
            Assert.Equal("Friends: knows: Bob from Elm/Oak (friendship: 7)" & vbNewLine, dicho())
        End Using
    End Sub

    <Fact>
    Public Sub CargarMapaDevuelveCasillasYAcresYRechazaOtroTamaño()
        Dim a() As Byte = NuevaPartida()
        a(Casilla(0, 0)) = &HB0 : a(Casilla(0, 0) + 1) = 0
        a(Casilla(63, 63)) = &H1 : a(Casilla(63, 63) + 1) = &H50
        a(49968 + 7) = 10
        Dim mapa As String = RutaNueva(".acwwmap")
        Using form As PantallaPrincipal = Abrir(Escribir(a))
            ElegirArchivo(mapa)
            Pulsar(form, "SaveFlowerMap")
        End Using
        Dim ruta As String = Escribir(NuevaPartida())
        Dim b() As Byte
        Using form As PantallaPrincipal = Abrir(ruta)
            ElegirArchivo(mapa)
            Pulsar(form, "LoadFlowerMap")
            ' 8227 bytes, one short of a map file, so this load is refused and must leave the
            ' earlier one in place.
            ElegirArchivo(Escribir(New Byte(8226) {}, ".acwwmap"))
            Dim dicho As Func(Of String) = ResponderMensaje("OK")
            Pulsar(form, "LoadFlowerMap")
            Assert.Equal(": Incorrect file.", dicho())
            Dim imagen As New Bitmap(448, 448)
            form.Controls("mapa").DrawToBitmap(imagen, New Rectangle(0, 0, 448, 448))
            ' The map is drawn at 7 pixels per tile, so pixel (10,3) falls in tile (1,0), which
            ' the loaded map left at &HFFF1.
            Assert.Equal(Color.FromArgb(&H98, &H98, &H98).ToArgb(), imagen.GetPixel(10, 3).ToArgb())
            b = Guardar(form, ruta)
        End Using
        ' The acre bytes and all tiles match save a, so only the good file changed the map.
        Assert.Equal(a.Skip(49968).Take(36 + 8192), b.Skip(49968).Take(36 + 8192))
    End Sub

    <Fact>
    Public Sub BorrarVecinoQuitaSuCasaYVaciaSuHueco()
        Dim b() As Byte = NuevaPartida()
        b(Casilla(10, 20)) = &H1 : b(Casilla(10, 20) + 1) = &H50
        b(Casilla(30, 40)) = &H2 : b(Casilla(30, 40) + 1) = &H50
        ' Every fifth byte of neighbour record 1 is set so that clearing it shows, and byte 100 of
        ' record 0 checks that its neighbour's record is left alone.
        For i As Integer = 0 To 1791 Step 5
            b(35388 + 1792 + i) = 9
        Next
        b(35388 + 100) = 9
        Dim ruta As String = Escribir(b)
        Using form As PantallaPrincipal = Abrir(ruta)
            Dim vecinos As ComboBox = Ctl(Of ComboBox)(form, "ComboNeighbor")
            ' The first press acts on slot 0; answering "No" must keep Anabelle.
            Dim dicho As Func(Of String) = ResponderMensaje("No")
            Pulsar(form, "DeleteNeighbor")
            Assert.StartsWith("DELETE: ", dicho())
            Assert.Equal("Anabelle", vecinos.Items(0))
            vecinos.SelectedIndex = 1
            ResponderMensaje("Yes")
            Pulsar(form, "DeleteNeighbor")
            Assert.Equal("<empty>", vecinos.Items(1))
            Assert.False(Ctl(Of Button)(form, "DeleteNeighbor").Enabled)
            Assert.False(Ctl(Of Button)(form, "InfoNeighbor").Enabled)
            b = Guardar(form, ruta)
        End Using
        ' Only the second house, at (30,40), is cleared to the empty code.
        Assert.Equal({&H5001, &HFFF1}, {Palabra(b, Casilla(10, 20)), Palabra(b, Casilla(30, 40))})
        Assert.Equal(9, b(35388 + 100))
        For i As Integer = 0 To 1791
            ' Byte 1739 is 37012 - 35388 + 115, the slot byte NuevaPartida sets to &HFF for empty
            ' slots; apart from it and bytes 1768 and 1769, the deleted record must be all zero.
            Assert.Equal(If(i = 1739 Or i = 1768 Or i = 1769, 255, 0), b(35388 + 1792 + i))
        Next
    End Sub

End Class
