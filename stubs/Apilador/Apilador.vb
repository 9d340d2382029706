' Sustituto de los programas de apilado de enfoque que Macrofotografia lanza con Shell y espera:
' Helicon Focus (HeliconFocus.exe), CombineZP (CombineZP.exe) y Zerene Stacker (arrancado por la
' línea de %APPDATA%\ZereneStacker\zerenstk.launchcmd). Esos programas son de Windows y aquí no
' se pueden tener. Este programa de consola acepta las tres líneas de órdenes que escriben
' frmPrincipal.Captura.vb (btEnviar_Click), frmResumen.Apilar.vb (btApilar_Click) y frmSubApilado.vb
' (SubApilado) y hace de verdad el trabajo: une los JPEG de la carpeta dada (por orden de nombre)
' en un solo JPEG, tomando cada píxel del fotograma más nítido en ese punto (mayor energía del
' laplaciano en una ventana pequeña), y lo guarda donde dice la línea de órdenes:
'   Helicon:   "<dir>\HeliconFocus.exe" "<carpeta>" -silent -mp:N -rp:N -sp:N -save:"<salida>" -j:12
'   CombineZP: "<dir>\CombineZP.exe" "<carpeta>" "<macro>" "<salida>" -c -q
'   Zerene:    <launchcmd hasta com.zerenesystems.stacker.gui.MainFrame> -noSplashScreen
'              -exitOnBatchScriptCompletion -runMinimized -batchScript "<temp>ZereneStacker.xml" "<carpeta>"
'              (la salida es OutputImagesDesignatedFolder + separador + OutputImageNaming.Template + ".jpg")
' El papel se reconoce por la clase de Zerene en los argumentos, si no por el nombre del
' ejecutable (HeliconFocus o CombineZP) y, para Apilador.exe, por la forma (-save: es Helicon).
' Las rutas llegan con "\" (bajo Mono con MONO_IOMAP=all); por eso las imágenes se leen y
' escriben siempre por flujos gestionados (File.OpenRead / File.Create), nunca con rutas pasadas
' a System.Drawing.
' Códigos de salida: 0 bien; 1 fallo al apilar (carpeta vacía o ilegible, imagen dañada...);
' 2 línea de órdenes no válida. En los dos últimos casos no se escribe ninguna salida.
Option Strict On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml

Module Apilador

    Private Const ClaseZerene As String = "com.zerenesystems.stacker.gui.MainFrame"
    Private Const RadioPorDefecto As Integer = 4
    Private Const CalidadJpeg As Long = 95

    Private Enum Programa
        Helicon
        CombineZP
        Zerene
    End Enum

    ' Lo que pide la línea de órdenes: quién hace de quién, qué carpeta, dónde guardar y el radio
    ' de la ventana de nitidez.
    Private Class Orden
        Public Programa As Programa
        Public Carpeta As String
        Public Salida As String
        Public Radio As Integer = RadioPorDefecto
    End Class

    ' Error de la línea de órdenes (sale con código 2).
    Private Class ErrorLinea
        Inherits Exception
        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
        End Sub
    End Class

    Function Main(args As String()) As Integer
        Dim ord As Orden
        Try
            ord = InterpretarLinea(args)
        Catch ex As ErrorLinea
            Console.Error.WriteLine("Apilador: línea de órdenes no válida: " & ex.Message)
            Console.Error.WriteLine("  argumentos: " & String.Join(" | ", args))
            Return 2
        End Try

        Try
            Dim fotogramas = ListarFotogramas(ord.Carpeta)
            If fotogramas.Count = 0 Then
                Console.Error.WriteLine("Apilador: no hay fotogramas JPEG en la carpeta " & ord.Carpeta)
                Return 1
            End If
            Apilar(fotogramas, ord.Salida, ord.Radio)
            Console.WriteLine("Apilador (" & ord.Programa.ToString() & "): " & fotogramas.Count.ToString() &
                              " fotogramas de " & ord.Carpeta & " -> " & ord.Salida)
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("Apilador: no se pudo apilar: " & ex.Message)
            Return 1
        End Try
    End Function

    '------------------------------------------------------------------------------------
    '- Línea de órdenes
    '------------------------------------------------------------------------------------

    Private Function InterpretarLinea(args As String()) As Orden
        If args.Length = 0 Then Throw New ErrorLinea("no hay argumentos")
        Dim limpios = args.Select(AddressOf QuitarComillas).ToArray()

        ' Con la clase de Zerene es Zerene (lo de antes son opciones del lanzador; en el Zerene
        ' real, las de Java). Si no, manda el nombre del ejecutable, y para Apilador.exe la forma.
        Dim posClase = Array.IndexOf(limpios, ClaseZerene)
        If posClase >= 0 Then Return InterpretarZerene(limpios.Skip(posClase + 1).ToArray())
        Dim nombreExe = Path.GetFileNameWithoutExtension(Assembly.GetEntryAssembly().Location)
        If String.Equals(nombreExe, "HeliconFocus", StringComparison.OrdinalIgnoreCase) Then Return InterpretarHelicon(limpios)
        If String.Equals(nombreExe, "CombineZP", StringComparison.OrdinalIgnoreCase) Then Return InterpretarCombineZP(limpios)
        If limpios.Any(Function(a) a.StartsWith("-save:", StringComparison.OrdinalIgnoreCase)) Then Return InterpretarHelicon(limpios)
        Return InterpretarCombineZP(limpios)
    End Function

    ' "<carpeta>" -silent -mp:N -rp:N -sp:N -save:"<salida>" -j:12
    Private Function InterpretarHelicon(args As String()) As Orden
        Dim ord As New Orden With {.Programa = Programa.Helicon}
        For Each a In args
            Dim minus = a.ToLowerInvariant()
            If minus = "-silent" Then
                ' Sin ventana: este programa nunca la tiene.
            ElseIf minus.StartsWith("-mp:") Then
                LeerEntero(a, 4, 0, 2) ' método A, B o C: aquí hay uno solo
            ElseIf minus.StartsWith("-rp:") Then
                ord.Radio = Math.Min(LeerEntero(a, 4, 1, 1000), 50)
            ElseIf minus.StartsWith("-sp:") Then
                LeerEntero(a, 4, 0, 1000) ' suavizado: no se usa
            ElseIf minus.StartsWith("-j:") Then
                LeerEntero(a, 3, 1, 100) ' se guarda siempre con calidad CalidadJpeg
            ElseIf minus.StartsWith("-save:") Then
                If ord.Salida IsNot Nothing Then Throw New ErrorLinea("-save: repetido")
                ord.Salida = QuitarComillas(a.Substring(6))
                If ord.Salida = "" Then Throw New ErrorLinea("-save: sin fichero")
            ElseIf a.StartsWith("-") Then
                Throw New ErrorLinea("opción de Helicon desconocida: " & a)
            Else
                If ord.Carpeta IsNot Nothing Then Throw New ErrorLinea("sobra el argumento " & a)
                ord.Carpeta = a
            End If
        Next
        If String.IsNullOrEmpty(ord.Carpeta) Then Throw New ErrorLinea("falta la carpeta de fotogramas")
        If ord.Salida Is Nothing Then Throw New ErrorLinea("falta -save:")
        Return ord
    End Function

    ' "<carpeta>" "<macro>" "<salida>" -c -q
    Private Function InterpretarCombineZP(args As String()) As Orden
        Dim posicionales As New List(Of String)
        For Each a In args
            Dim minus = a.ToLowerInvariant()
            If minus = "-c" OrElse minus = "-q" Then
                ' -c: cerrar al terminar; -q: sin preguntas. Este programa hace ambas cosas siempre.
            ElseIf a.StartsWith("-") Then
                Throw New ErrorLinea("opción de CombineZP desconocida: " & a)
            Else
                posicionales.Add(a)
            End If
        Next
        If posicionales.Count <> 3 Then
            Throw New ErrorLinea("CombineZP espera carpeta, macro y salida; hay " & posicionales.Count.ToString() & " argumentos")
        End If
        If posicionales.Any(Function(p) p.Trim() = "") Then Throw New ErrorLinea("carpeta, macro o salida vacía")
        Return New Orden With {.Programa = Programa.CombineZP, .Carpeta = posicionales(0), .Salida = posicionales(2)}
    End Function

    ' [clase] -noSplashScreen -exitOnBatchScriptCompletion -runMinimized -batchScript "<xml>" "<carpeta>"
    Private Function InterpretarZerene(args As String()) As Orden
        Dim ord As New Orden With {.Programa = Programa.Zerene}
        Dim guion As String = Nothing
        Dim i = 0
        While i < args.Length
            Dim a = args(i)
            Dim minus = a.ToLowerInvariant()
            If minus = "-nosplashscreen" OrElse minus = "-exitonbatchscriptcompletion" OrElse minus = "-runminimized" Then
                ' Sin ventana y saliendo al terminar: este programa hace eso siempre.
            ElseIf minus = "-batchscript" Then
                If i + 1 >= args.Length Then Throw New ErrorLinea("-batchScript sin fichero")
                i += 1
                guion = args(i)
            ElseIf a.StartsWith("-") Then
                Throw New ErrorLinea("opción de Zerene desconocida: " & a)
            Else
                If ord.Carpeta IsNot Nothing Then Throw New ErrorLinea("sobra el argumento " & a)
                ord.Carpeta = a
            End If
            i += 1
        End While
        If String.IsNullOrEmpty(guion) Then Throw New ErrorLinea("falta -batchScript")
        If String.IsNullOrEmpty(ord.Carpeta) Then Throw New ErrorLinea("falta la carpeta de fotogramas")
        LeerGuionZerene(guion, ord)
        Return ord
    End Function

    ' Lee el guion XML que escribe el programa: la salida es la carpeta designada más la plantilla
    ' de nombre más ".jpg". En DMap (TaskIndicatorCode 2) el radio de estimación da la ventana.
    Private Sub LeerGuionZerene(guion As String, ord As Orden)
        Dim doc As New XmlDocument With {.XmlResolver = Nothing}
        Try
            Using flujo = File.OpenRead(guion)
                doc.Load(flujo)
            End Using
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is XmlException
            Throw New ErrorLinea("guion " & guion & " ilegible: " & ex.Message)
        End Try
        Dim tarea = doc.SelectSingleNode("/ZereneStackerBatchScript/BatchQueue/Batches/Batch/Tasks/Task")
        If tarea Is Nothing Then Throw New ErrorLinea("el guion no tiene ninguna tarea (Task)")
        Dim carpetaSalida = ValorXml(tarea, "OutputImagesDesignatedFolder")
        Dim plantilla = ValorXml(tarea, "Preferences/OutputImageNaming.Template")
        Dim codigo = ValorXml(tarea, "TaskIndicatorCode")
        If String.IsNullOrEmpty(carpetaSalida) Then Throw New ErrorLinea("el guion no tiene OutputImagesDesignatedFolder")
        If String.IsNullOrEmpty(plantilla) Then Throw New ErrorLinea("el guion no tiene OutputImageNaming.Template")
        If codigo <> "1" AndAlso codigo <> "2" Then Throw New ErrorLinea("TaskIndicatorCode no válido: '" & codigo & "' (1 PMax, 2 DMap)")
        If codigo = "2" Then
            Dim radio As Integer
            If Integer.TryParse(ValorXml(tarea, "Preferences/DepthMapControl.EstimationRadius"), NumberStyles.Integer, CultureInfo.InvariantCulture, radio) AndAlso radio >= 1 Then
                ord.Radio = Math.Min(radio, 50)
            End If
        End If
        ord.Salida = Path.Combine(carpetaSalida, plantilla & ".jpg")
    End Sub

    Private Function ValorXml(nodo As XmlNode, ruta As String) As String
        Dim hallado = nodo.SelectSingleNode(ruta)
        If hallado Is Nothing OrElse hallado.Attributes("value") Is Nothing Then Return Nothing
        Return hallado.Attributes("value").Value
    End Function

    ' Valor entero de una opción "-xx:N" entre minimo y maximo.
    Private Function LeerEntero(opcion As String, inicio As Integer, minimo As Integer, maximo As Integer) As Integer
        Dim valor As Integer
        If Not Integer.TryParse(opcion.Substring(inicio), NumberStyles.Integer, CultureInfo.InvariantCulture, valor) OrElse
           valor < minimo OrElse valor > maximo Then
            Throw New ErrorLinea("valor no válido en " & opcion & " (de " & minimo.ToString() & " a " & maximo.ToString() & ")")
        End If
        Return valor
    End Function

    ' Por si el lanzador deja comillas alrededor de un argumento.
    Private Function QuitarComillas(a As String) As String
        If a.Length >= 2 AndAlso a.StartsWith("""") AndAlso a.EndsWith("""") Then Return a.Substring(1, a.Length - 2)
        Return a
    End Function

    '------------------------------------------------------------------------------------
    '- Apilado
    '------------------------------------------------------------------------------------

    ' Los JPEG de la carpeta, por orden de nombre.
    Private Function ListarFotogramas(carpeta As String) As List(Of String)
        Return Directory.GetFiles(carpeta).
            Where(Function(f)
                      Dim ext = Path.GetExtension(f).ToLowerInvariant()
                      Return ext = ".jpg" OrElse ext = ".jpeg"
                  End Function).
            OrderBy(Function(f) Path.GetFileName(f), StringComparer.OrdinalIgnoreCase).
            ToList()
    End Function

    ' Toma cada píxel del fotograma con más nitidez en él. Solo se guardan en memoria el resultado,
    ' la mejor nitidez de cada píxel y el fotograma en curso, así que sirve para series largas.
    Private Sub Apilar(fotogramas As List(Of String), salida As String, radio As Integer)
        Dim ancho, alto As Integer
        Dim resultado As Byte() = Nothing
        Dim mejor As Single() = Nothing
        For Each foto In fotogramas
            Dim pixeles As Byte()
            Try
                pixeles = LeerFotograma(foto, ancho, alto)
            Catch ex As Exception
                Throw New IOException("no se pudo leer el fotograma " & foto & ": " & ex.Message, ex)
            End Try
            If resultado Is Nothing Then
                resultado = pixeles
                mejor = MedirNitidez(pixeles, ancho, alto, radio)
                Continue For
            End If
            Dim nitidez = MedirNitidez(pixeles, ancho, alto, radio)
            For i = 0 To nitidez.Length - 1
                If nitidez(i) > mejor(i) Then
                    mejor(i) = nitidez(i)
                    resultado(3 * i) = pixeles(3 * i)
                    resultado(3 * i + 1) = pixeles(3 * i + 1)
                    resultado(3 * i + 2) = pixeles(3 * i + 2)
                End If
            Next
        Next
        GuardarJpeg(resultado, ancho, alto, salida)
    End Sub

    ' Lee un JPEG por flujo y devuelve sus píxeles BGR seguidos (3 bytes por píxel, sin relleno).
    ' El primero fija el tamaño; uno de otro tamaño se escala al del primero.
    Private Function LeerFotograma(ruta As String, ByRef ancho As Integer, ByRef alto As Integer) As Byte()
        Using flujo = File.OpenRead(ruta)
            Using imagen = Image.FromStream(flujo)
                If ancho = 0 Then
                    ancho = imagen.Width
                    alto = imagen.Height
                End If
                Using lienzo As New Bitmap(ancho, alto, PixelFormat.Format24bppRgb)
                    Using g = Graphics.FromImage(lienzo)
                        g.CompositingMode = CompositingMode.SourceCopy
                        If imagen.Width = ancho AndAlso imagen.Height = alto Then
                            g.InterpolationMode = InterpolationMode.NearestNeighbor
                            g.PixelOffsetMode = PixelOffsetMode.Half
                        Else
                            g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        End If
                        g.DrawImage(imagen, New Rectangle(0, 0, ancho, alto))
                    End Using
                    Return CopiarPixeles(lienzo, ancho, alto)
                End Using
            End Using
        End Using
    End Function

    Private Function CopiarPixeles(bmp As Bitmap, ancho As Integer, alto As Integer) As Byte()
        Dim pixeles(ancho * alto * 3 - 1) As Byte
        Dim datos = bmp.LockBits(New Rectangle(0, 0, ancho, alto), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
        Try
            For y = 0 To alto - 1
                Marshal.Copy(IntPtr.Add(datos.Scan0, y * datos.Stride), pixeles, y * ancho * 3, ancho * 3)
            Next
        Finally
            bmp.UnlockBits(datos)
        End Try
        Return pixeles
    End Function

    ' Nitidez de cada píxel: suma del cuadrado del laplaciano de la luminancia en una ventana
    ' cuadrada de lado 2*radio+1 (sumas corridas por filas y luego por columnas).
    Private Function MedirNitidez(pixeles As Byte(), ancho As Integer, alto As Integer, radio As Integer) As Single()
        Dim n = ancho * alto
        Dim luz(n - 1) As Single
        For i = 0 To n - 1
            luz(i) = 0.114F * pixeles(3 * i) + 0.587F * pixeles(3 * i + 1) + 0.299F * pixeles(3 * i + 2)
        Next

        Dim energia(n - 1) As Single
        For y = 0 To alto - 1
            Dim arriba = Math.Max(y - 1, 0) * ancho, abajo = Math.Min(y + 1, alto - 1) * ancho, fila = y * ancho
            For x = 0 To ancho - 1
                Dim izq = Math.Max(x - 1, 0), der = Math.Min(x + 1, ancho - 1)
                Dim lap = 4.0F * luz(fila + x) - luz(fila + izq) - luz(fila + der) - luz(arriba + x) - luz(abajo + x)
                energia(fila + x) = lap * lap
            Next
        Next

        ' Suma horizontal en la ventana [x - radio, x + radio].
        Dim horizontal(n - 1) As Single
        For y = 0 To alto - 1
            Dim fila = y * ancho
            Dim acumulado As Double = 0
            For k = 0 To Math.Min(radio, ancho - 1)
                acumulado += energia(fila + k)
            Next
            For x = 0 To ancho - 1
                horizontal(fila + x) = CSng(acumulado)
                If x + radio + 1 < ancho Then acumulado += energia(fila + x + radio + 1)
                If x - radio >= 0 Then acumulado -= energia(fila + x - radio)
            Next
        Next

        ' Suma vertical en la ventana [y - radio, y + radio], una columna acumulada por x.
        Dim nitidez = energia ' se reaprovecha la memoria
        Dim columnas(ancho - 1) As Double
        For k = 0 To Math.Min(radio, alto - 1)
            For x = 0 To ancho - 1
                columnas(x) += horizontal(k * ancho + x)
            Next
        Next
        For y = 0 To alto - 1
            Dim fila = y * ancho
            For x = 0 To ancho - 1
                nitidez(fila + x) = CSng(columnas(x))
            Next
            If y + radio + 1 < alto Then
                Dim entra = (y + radio + 1) * ancho
                For x = 0 To ancho - 1
                    columnas(x) += horizontal(entra + x)
                Next
            End If
            If y - radio >= 0 Then
                Dim sale = (y - radio) * ancho
                For x = 0 To ancho - 1
                    columnas(x) -= horizontal(sale + x)
                Next
            End If
        Next
        Return nitidez
    End Function

    ' Codifica en memoria y solo entonces crea el fichero, para no dejar una salida a medias.
    Private Sub GuardarJpeg(pixeles As Byte(), ancho As Integer, alto As Integer, salida As String)
        Using bmp As New Bitmap(ancho, alto, PixelFormat.Format24bppRgb)
            Dim datos = bmp.LockBits(New Rectangle(0, 0, ancho, alto), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
            Try
                For y = 0 To alto - 1
                    Marshal.Copy(pixeles, y * ancho * 3, IntPtr.Add(datos.Scan0, y * datos.Stride), ancho * 3)
                Next
            Finally
                bmp.UnlockBits(datos)
            End Try
            Dim codificador = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
            Using parametros As New EncoderParameters(1)
                parametros.Param(0) = New EncoderParameter(Encoder.Quality, CalidadJpeg)
                Using memoria As New MemoryStream()
                    bmp.Save(memoria, codificador, parametros)
                    Using fichero = File.Create(salida)
                        memoria.WriteTo(fichero)
                    End Using
                End Using
            End Using
        End Using
    End Sub

End Module
