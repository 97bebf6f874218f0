<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Builds saves, opens them through the form's own start and answers its modal dialogs from a
''' timer, as a user would.
''' </summary>
Module Ayuda
    Public Const Tam As Integer = 256 * 1024

    ''' <summary>
    ''' Writes text with the save's character table: A..Z are 1..26 and a..z are 27..52.
    ''' </summary>
    Public Sub Texto(ByVal b() As Byte, ByVal offset As Integer, ByVal s As String)
        For i As Integer = 0 To s.Length - 1
            b(offset + i) = If(Char.IsUpper(s(i)), AscW(s(i)) - 64, AscW(s(i)) - 70)
        Next
    End Sub

    ''' <summary>
    ''' The save offset of map tile (x, y): acres of 16 by 16 tiles, stored acre by acre.
    ''' </summary>
    Public Function Casilla(ByVal x As Integer, ByVal y As Integer) As Integer
        Return 50004 + (((y \ 16) * 4 + x \ 16) * 256 + (y Mod 16) * 16 + x Mod 16) * 2
    End Function

    ''' <summary>
    ''' A save of the town "Town" with player 0 "Ana" (face 10, hair style 3, colour 5, tan 2),
    ''' neighbours Anabelle and Pinky in slots 0 and 1, the other slots empty and every tile empty.
    ''' </summary>
    Public Function NuevaPartida(Optional ByVal tamaño As Integer = Tam) As Byte()
        Dim b(tamaño - 1) As Byte
        Texto(b, 4, "Town")
        Texto(b, 12 + 8834, "Ana")
        b(12 + 8764) = &H3A
        b(12 + 8765) = &H25
        For n As Integer = 0 To 7
            b(37012 + 1792 * n + 115) = &HFF
        Next
        b(37012 + 115) = 3
        b(37012 + 1792 + 115) = 5
        For i As Integer = 50004 To 58194 Step 2
            b(i) = &HF1
            b(i + 1) = &HFF
        Next
        Return b
    End Function

    Public Function RutaNueva(ByVal extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & extension)
    End Function

    Public Function Escribir(ByVal b() As Byte, Optional ByVal extension As String = ".sav") As String
        Dim ruta As String = RutaNueva(extension)
        File.WriteAllBytes(ruta, b)
        Return ruta
    End Function

    ''' <summary>
    ''' Runs accion on the next dialog that opens, from a timer started before the action that
    ''' opens it.
    ''' </summary>
    Public Sub Responder(ByVal accion As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If Not TypeOf f Is PantallaPrincipal AndAlso f.Visible Then
                                       t.Stop()
                                       accion(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Answers the next file dialog with ruta.
    ''' </summary>
    Public Sub ElegirArchivo(ByVal ruta As String)
        Responder(Sub(f)
                      f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = ruta
                      f.AcceptButton.PerformClick()
                  End Sub)
    End Sub

    ''' <summary>
    ''' Answers the next message box with the button whose text is boton, and keeps its caption and
    ''' text (Mono's message box draws the text itself and holds it in msgbox_text).
    ''' </summary>
    Public Function ResponderMensaje(ByVal boton As String) As Func(Of String)
        Dim dicho As String = Nothing
        Responder(Sub(f)
                      dicho = f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                      f.Controls.OfType(Of Button)().First(Function(c) c.Text = boton).PerformClick()
                  End Sub)
        Return Function() dicho
    End Function

    ''' <summary>
    ''' Opens the save at ruta through the form's own start, answering its open dialog.
    ''' </summary>
    Public Function Abrir(ByVal ruta As String) As PantallaPrincipal
        ElegirArchivo(ruta)
        Dim form As New PantallaPrincipal()
        form.Show()
        Return form
    End Function

    Public Function Ctl(Of T As Control)(ByVal form As Form, ByVal nombre As String) As T
        Return CType(form.Controls(nombre), T)
    End Function

    Public Sub Pulsar(ByVal form As Form, ByVal nombre As String)
        Ctl(Of Button)(form, nombre).PerformClick()
    End Sub

    ''' <summary>
    ''' Clicks map tile (x, y) with the given mouse button.
    ''' </summary>
    Public Sub Clic(ByVal form As Form, ByVal x As Integer, ByVal y As Integer, ByVal boton As MouseButtons)
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.Controls("mapa"), New Object() {New MouseEventArgs(boton, 1, x * 7 + 3, y * 7 + 3, 0)})
    End Sub

    ''' <summary>
    ''' Presses SAVE CHANGES and reads back the file it wrote. The program ends there with
    ''' Application.Exit; the quit message it posts is taken off the queue so that the next test's
    ''' dialogs still run.
    ''' </summary>
    Public Function Guardar(ByVal form As Form, ByVal ruta As String) As Byte()
        Pulsar(form, "SaveSAV")
        Application.DoEvents()
        Return File.ReadAllBytes(ruta)
    End Function

    Public Function Palabra(ByVal b() As Byte, ByVal offset As Integer) As Integer
        Return b(offset) + b(offset + 1) * 256
    End Function
End Module
