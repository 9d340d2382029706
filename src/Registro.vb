' Keeps the program's settings in public fields and saves them as string values under a subkey of
' the current user's registry hive. Other code sets the fields and calls GuardarConfiguracion to
' write them all, or calls LeerConfiguracion to fill them back in. LeerConfiguracion falls back to
' ValoresDefecto when the subkey or its PasosMotor value is missing. Both paths show any error in
' a message box, using a localized text from frmPrincipal.RM, and do not rethrow it. Each default
' appears twice, once in ValoresDefecto and once as a GetValue fallback, so changing a default
' means editing both places.
Imports Microsoft.Win32


Public Class Registro

    ''' <summary>
    ''' Path relative to HKEY_CURRENT_USER, shared by save and load. If it is changed, existing
    ''' saved settings are no longer found, and the load falls back to defaults.
    ''' </summary>
    Public KeyPath As String = "Software\MacrofotografiaCanon"
    ''' <summary>
    ''' Holds whichever key was opened last. The save opens it writable and closes it; the load
    ''' opens it read-only.
    ''' </summary>
    Public key As RegistryKey
    ''' <summary>
    ''' Each field below is saved under a registry value of the same name, except mLicencia, which
    ''' is stored as Licencia.
    ''' </summary>
    Public PasosMotor As Integer
    Public PasosHusillo As Double
    Public DientesRueda As Integer
    Public TiempoEstabilizacion As Integer
    Public Grados As Integer
    Public Fotogramas As Integer
    Public Giro As Boolean
    Public AvanceRapido As Boolean
    Public AvanceRapidoValor As Integer
    Public EngineType As Integer
    Public Fotografia As Boolean
    Public Segundos As Integer
    Public PathFotos As String
    Public NumFoto As Integer
    Public LiveViewModo As Integer
    Public Bloqueo As Boolean
    Public InvertirImagenes As Boolean
    Public TamSalida As String
    Public Apilamiento As Boolean
    Public ProgramaApilamiento As Integer
    Public HeliconActivo As Boolean
    Public HeliconDir As String
    Public HeliconMetodo As Integer
    Public HeliconRadio As Integer
    Public HeliconSuavizado As Integer
    Public CombineZPActivo As Boolean
    Public CombineZPDir As String
    Public CombineZPMetodo As String
    Public ZereneActivo As Boolean
    Public ZereneDir As String
    Public ZereneMetodo As String
    Public SubApilado As Integer
    Public SubApiladoSolapamiento As Integer
    Public SubApiladoRadio1 As Integer
    Public SubApiladoSuavizado1 As Integer
    Public SubApiladoContraste1 As Integer
    Public SubApiladoRadio2 As Integer
    Public SubApiladoSuavizado2 As Integer
    Public SubApiladoContraste2 As Integer
    Public ApiladoMetodoHelicon As String
    Public SubApiladoMetodoHelicon As String
    Public ApiladoMetodoCombineZP As String
    Public SubApiladoMetodoCombineZP As String
    Public ApiladoMetodoZerene As String
    Public SubApiladoMetodoZerene As String
    Public Usuario As String
    Public Email As String
    Public NumSerie As String
    ''' <summary>
    ''' Stored and read under the value name "Licencia", not under the field name.
    ''' </summary>
    Public mLicencia As String
    Public Caducidad As String
    Public VentanaX As Integer
    Public VentanaY As Integer
    Public ModoDebug As Boolean

    ''' <summary>
    ''' Writes every field as a REG_SZ string. Numbers and Double use ToString in the current
    ''' culture, and Booleans become "True" or "False". Values already present are overwritten, and
    ''' values with other names are left alone.
    ''' </summary>
    Public Sub GuardarConfiguracion()
        Try
            ' CreateSubKey opens the subkey writable, creating the path if it does not exist yet.
            key = Registry.CurrentUser.CreateSubKey(KeyPath)

            key.SetValue("PasosMotor", PasosMotor.ToString, RegistryValueKind.String)
            key.SetValue("PasosHusillo", PasosHusillo.ToString, RegistryValueKind.String)
            key.SetValue("DientesRueda", DientesRueda.ToString, RegistryValueKind.String)
            key.SetValue("EngineType", EngineType.ToString, RegistryValueKind.String)
            key.SetValue("TiempoEstabilizacion", TiempoEstabilizacion.ToString, RegistryValueKind.String)
            key.SetValue("Grados", Grados.ToString, RegistryValueKind.String)
            key.SetValue("Fotogramas", Fotogramas.ToString, RegistryValueKind.String)
            key.SetValue("Giro", Giro.ToString, RegistryValueKind.String)
            key.SetValue("AvanceRapido", AvanceRapido.ToString, RegistryValueKind.String)
            key.SetValue("AvanceRapidoValor", AvanceRapidoValor.ToString, RegistryValueKind.String)

            key.SetValue("Fotografia", Fotografia.ToString, RegistryValueKind.String)
            key.SetValue("Segundos", Segundos.ToString, RegistryValueKind.String)
            ' String fields must not be Nothing here: calling ToString on Nothing throws. The
            ' Catch then reports it, and the values after this line are not written, while those
            ' before it stay saved.
            key.SetValue("PathFotos", PathFotos.ToString, RegistryValueKind.String)
            key.SetValue("NumFoto", NumFoto.ToString, RegistryValueKind.String)
            key.SetValue("LiveViewModo", LiveViewModo.ToString, RegistryValueKind.String)
            key.SetValue("Bloqueo", Bloqueo.ToString, RegistryValueKind.String)

            key.SetValue("InvertirImagenes", InvertirImagenes.ToString, RegistryValueKind.String)

            key.SetValue("TamSalida", TamSalida.ToString, RegistryValueKind.String)
            key.SetValue("Apilamiento", Apilamiento.ToString, RegistryValueKind.String)
            key.SetValue("ProgramaApilamiento", ProgramaApilamiento.ToString, RegistryValueKind.String)
            key.SetValue("HeliconActivo", HeliconActivo.ToString, RegistryValueKind.String)
            key.SetValue("HeliconDir", HeliconDir.ToString, RegistryValueKind.String)
            key.SetValue("HeliconMetodo", HeliconMetodo.ToString, RegistryValueKind.String)
            key.SetValue("HeliconRadio", HeliconRadio.ToString, RegistryValueKind.String)
            key.SetValue("HeliconSuavizado", HeliconSuavizado.ToString, RegistryValueKind.String)
            key.SetValue("CombineZPActivo", CombineZPActivo.ToString, RegistryValueKind.String)
            key.SetValue("CombineZPDir", CombineZPDir.ToString, RegistryValueKind.String)
            key.SetValue("CombineZPMetodo", CombineZPMetodo.ToString, RegistryValueKind.String)
            key.SetValue("ZereneActivo", ZereneActivo.ToString, RegistryValueKind.String)
            key.SetValue("ZereneDir", ZereneDir.ToString, RegistryValueKind.String)
            key.SetValue("ZereneMetodo", ZereneMetodo.ToString, RegistryValueKind.String)
            key.SetValue("SubApilado", SubApilado.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoSolapamiento", SubApiladoSolapamiento.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoRadio1", SubApiladoRadio1.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoSuavizado1", SubApiladoSuavizado1.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoContraste1", SubApiladoContraste1.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoRadio2", SubApiladoRadio2.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoSuavizado2", SubApiladoSuavizado2.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoContraste2", SubApiladoContraste2.ToString, RegistryValueKind.String)

            key.SetValue("ApiladoMetodoHelicon", ApiladoMetodoHelicon.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoMetodoHelicon", SubApiladoMetodoHelicon.ToString, RegistryValueKind.String)
            key.SetValue("ApiladoMetodoCombineZP", ApiladoMetodoCombineZP.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoMetodoCombineZP", SubApiladoMetodoCombineZP.ToString, RegistryValueKind.String)
            key.SetValue("ApiladoMetodoZerene", ApiladoMetodoZerene.ToString, RegistryValueKind.String)
            key.SetValue("SubApiladoMetodoZerene", SubApiladoMetodoZerene.ToString, RegistryValueKind.String)

            ' These strings are passed without ToString. A Nothing value makes SetValue throw,
            ' with the same partial-write outcome as above.
            key.SetValue("Usuario", Usuario, RegistryValueKind.String)
            key.SetValue("Email", Email, RegistryValueKind.String)
            key.SetValue("NumSerie", NumSerie, RegistryValueKind.String)
            key.SetValue("Licencia", mLicencia, RegistryValueKind.String)
            key.SetValue("Caducidad", Caducidad, RegistryValueKind.String)

            key.SetValue("VentanaX", VentanaX.ToString, RegistryValueKind.String)
            key.SetValue("VentanaY", VentanaY.ToString, RegistryValueKind.String)

            key.SetValue("ModoDebug", ModoDebug.ToString, RegistryValueKind.String)
        Catch ex As Exception
            MsgBox(frmPrincipal.RM.GetString("String60") & vbNewLine & ex.Message)
        Finally
            ' Closing the key releases the handle. The check is needed because CreateSubKey can
            ' throw before key is assigned.
            If key IsNot Nothing Then key.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the subkey read-only and copies each stored value into its field. Any single missing
    ''' value takes the second GetValue argument as its fallback.
    ''' </summary>
    Public Sub LeerConfiguracion()
        Try
            key = Registry.CurrentUser.OpenSubKey(KeyPath, False)

            ' A missing subkey or a missing PasosMotor value is taken to mean no full save has
            ' happened yet, so every field gets its default.
            If key Is Nothing Then
                ValoresDefecto()
            ElseIf key.GetValue("PasosMotor") Is Nothing Then
                ValoresDefecto()
            Else
                ' GetValue returns an Object. Assigning it relies on Visual Basic's late-bound
                ' conversion, so "3" becomes 3. A stored string that cannot convert throws
                ' InvalidCastException, which goes to the Catch.
                PasosMotor = key.GetValue("PasosMotor", "3")
                PasosHusillo = key.GetValue("PasosHusillo", "1.0")
                DientesRueda = key.GetValue("DientesRueda", "1")
                ' Any stored value other than 1, 2 or 3 becomes 4; for example "7" or "0" gives 4.
                ' IIf evaluates all its arguments, so the value is read and converted up to three
                ' times.
                EngineType = IIf(CInt(key.GetValue("EngineType", "1")) = 1, 1, IIf(CInt(key.GetValue("EngineType", "1")) = 2, 2, IIf(CInt(key.GetValue("EngineType", "1")) = 3, 3, 4)))
                TiempoEstabilizacion = key.GetValue("TiempoEstabilizacion", "1000")
                Grados = key.GetValue("Grados", "0")
                Fotogramas = key.GetValue("Fotogramas", "24")
                ' Booleans are saved as "True" or "False". String-to-Boolean conversion ignores
                ' case, so the lowercase fallbacks also convert.
                Giro = key.GetValue("Giro", "false")
                AvanceRapido = key.GetValue("AvanceRapido", "false")
                AvanceRapidoValor = key.GetValue("AvanceRapidoValor", "0")

                Fotografia = key.GetValue("Fotografia", "true")
                Segundos = key.GetValue("Segundos", "4")
                ' The fallback is the folder the program was started from.
                PathFotos = key.GetValue("PathFotos", Application.StartupPath)
                NumFoto = key.GetValue("NumFoto", "1")
                ' Only 1 stays 1, and every other number becomes 2. So this path never gives the 0
                ' that ValoresDefecto assigns.
                LiveViewModo = IIf(CInt(key.GetValue("LiveViewModo", "1")) = 1, 1, 2)
                Bloqueo = key.GetValue("Bloqueo", "false")
                InvertirImagenes = key.GetValue("InvertirImagenes", "false")
                ' The fallback is a localized resource string, so it depends on the language of
                ' the resources loaded.
                TamSalida = key.GetValue("TamSalida", frmPrincipal.RM.GetString("String184"))
                Apilamiento = key.GetValue("Apilamiento", "true")
                ProgramaApilamiento = key.GetValue("ProgramaApilamiento", "1")
                HeliconActivo = key.GetValue("HeliconActivo", "false")
                HeliconDir = key.GetValue("HeliconDir", "C:\Program Files (x86)\Helicon Software\Helicon Focus")
                HeliconMetodo = key.GetValue("HeliconMetodo", "1")
                HeliconRadio = key.GetValue("HeliconRadio", "8")
                HeliconSuavizado = key.GetValue("HeliconSuavizado", "4")

                CombineZPActivo = key.GetValue("CombineZPActivo", "false")
                CombineZPDir = key.GetValue("CombineZPDir", "C:\Program Files (x86)\Alan Hadley\CombineZP")
                CombineZPMetodo = key.GetValue("CombineZPMetodo", "Do Stack")
                ZereneActivo = key.GetValue("ZereneActivo", "false")
                ZereneDir = key.GetValue("ZereneDir", "C:\Program Files\ZereneStacker")
                ZereneMetodo = key.GetValue("ZereneMetodo", "Align & Stack All (PMax)")

                SubApilado = key.GetValue("SubApilado", "16")
                SubApiladoSolapamiento = key.GetValue("SubApiladoSolapamiento", "4")
                SubApiladoRadio1 = key.GetValue("SubApiladoRadio1", "8")
                SubApiladoSuavizado1 = key.GetValue("SubApiladoSuavizado1", "4")
                SubApiladoContraste1 = key.GetValue("SubApiladoContraste1", "30")
                SubApiladoRadio2 = key.GetValue("SubApiladoRadio2", "8")
                SubApiladoSuavizado2 = key.GetValue("SubApiladoSuavizado2", "4")
                SubApiladoContraste2 = key.GetValue("SubApiladoContraste2", "30")

                ApiladoMetodoHelicon = key.GetValue("ApiladoMetodoHelicon", "Helicon Focus - Method A")
                SubApiladoMetodoHelicon = key.GetValue("SubApiladoMetodoHelicon", "Helicon Focus - Method A")
                ApiladoMetodoCombineZP = key.GetValue("ApiladoMetodoCombineZP", "CombineZP - Do Stack")
                SubApiladoMetodoCombineZP = key.GetValue("SubApiladoMetodoCombineZP", "CombineZP - Do Stack")
                ApiladoMetodoZerene = key.GetValue("ApiladoMetodoZerene", "Zerene Stacker - Align & Stack All (PMax)")
                SubApiladoMetodoZerene = key.GetValue("SubApiladoMetodoZerene", "Zerene Stacker - Align & Stack All (PMax)")

                ' User and licence data default to empty strings, and no conversion is needed
                ' because these fields are strings.
                Usuario = key.GetValue("Usuario", "")
                Email = key.GetValue("Email", "")
                NumSerie = key.GetValue("NumSerie", "")
                mLicencia = key.GetValue("Licencia", "")
                Caducidad = key.GetValue("Caducidad", "")

                ' A position of 0,0 is used when no window position was saved.
                VentanaX = key.GetValue("VentanaX", "0")
                VentanaY = key.GetValue("VentanaY", "0")

                ModoDebug = key.GetValue("ModoDebug", "false")
            End If
        Catch ex As Exception
            ' Fields assigned before the failing value keep their new values, and the rest keep
            ' whatever they held before.
            MsgBox(frmPrincipal.RM.GetString("String61") & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Assigns every field its starting value without touching the registry. The defaults are
    ''' persisted only when GuardarConfiguracion is called afterwards. The values match the GetValue
    ''' fallbacks in LeerConfiguracion, except LiveViewModo.
    ''' </summary>
    Private Sub ValoresDefecto()
        PasosMotor = 3
        PasosHusillo = 1.0
        DientesRueda = 1
        EngineType = 1
        TiempoEstabilizacion = 1000
        Grados = 0
        Fotogramas = 24
        Giro = False
        AvanceRapido = False
        AvanceRapidoValor = 0
        Fotografia = True
        Segundos = 4
        PathFotos = Application.StartupPath
        NumFoto = 1
        ' Set to 0 here, while the load path only produces 1 or 2.
        LiveViewModo = 0
        Bloqueo = False
        InvertirImagenes = False
        ' Taken from the localized resources, the same as the TamSalida fallback on load.
        TamSalida = frmPrincipal.RM.GetString("String184")
        Apilamiento = True
        ProgramaApilamiento = 1
        HeliconActivo = False
        HeliconDir = "C:\Program Files (x86)\Helicon Software\Helicon Focus"
        HeliconMetodo = 1
        HeliconRadio = 8
        HeliconSuavizado = 4

        CombineZPActivo = False
        CombineZPDir = "C:\Program Files (x86)\Alan Hadley\CombineZP"
        CombineZPMetodo = "Do Stack"
        ZereneActivo = False
        ZereneDir = "C:\Program Files\ZereneStacker"
        ZereneMetodo = "Align & Stack All (PMax)"

        SubApilado = 16
        SubApiladoSolapamiento = 4
        SubApiladoRadio1 = 8
        SubApiladoSuavizado1 = 4
        SubApiladoContraste1 = 30
        SubApiladoRadio2 = 8
        SubApiladoSuavizado2 = 4
        SubApiladoContraste2 = 30

        ApiladoMetodoHelicon = "Helicon Focus - Method A"
        SubApiladoMetodoHelicon = "Helicon Focus - Method A"
        ApiladoMetodoCombineZP = "CombineZP - Do Stack"
        SubApiladoMetodoCombineZP = "CombineZP - Do Stack"
        ApiladoMetodoZerene = "Zerene Stacker - Align & Stack All (PMax)"
        SubApiladoMetodoZerene = "Zerene Stacker - Align & Stack All (PMax)"

        Usuario = ""
        Email = ""
        NumSerie = ""
        mLicencia = ""
        Caducidad = ""

        VentanaX = 0
        VentanaY = 0

        ModoDebug = False
    End Sub

End Class
