' Stand-in for FTDI's D2XX driver (FTD2XX.DLL) and the USB chip that drives the rail's stepper
' motor. The device cannot be had here: this module answers as one FTDI device that is always
' present and takes every byte written to it. Each write is appended, as one line of hex bytes,
' to the log file D2XX_Motor.log in the temp folder, so what the program sent can be checked.
Imports System.IO
Imports System.Runtime.CompilerServices

Public Module D2XX_TYPES
    Public Const FT_OK As Integer = 0
End Module

Public Module D2XX_Unit_NET

    Public FT_Status As Integer
    Public FT_Handle As Integer

    ''' <summary>
    ''' Where every write lands, one line per call.
    ''' </summary>
    Public ReadOnly FicheroLogMotor As String = Path.GetTempPath() & "D2XX_Motor.log"

    ''' <summary>
    ''' Set by a test to unplug the motor: writes then take no bytes.
    ''' </summary>
    Public Desconectado As Boolean = False

    Public Function FT_GetNumberOfDevices(ByRef numDispositivos As Integer, ByVal buffer As String, ByVal flags As Integer) As Integer
        numDispositivos = 1
        Return FT_OK
    End Function

    Public Function FT_OpenByIndex(ByVal indice As Integer, ByRef handle As Integer) As Integer
        handle = indice + 1
        Return FT_OK
    End Function

    Public Function FT_SetBitMode(ByVal handle As Integer, ByVal mascara As Byte, ByVal modo As Byte) As Integer
        Return FT_OK
    End Function

    Public Function FT_SetBaudRate(ByVal handle As Integer, ByVal baudios As Integer) As Integer
        Return FT_OK
    End Function

    Public Function FT_Close(ByVal handle As Integer) As Integer
        Return FT_OK
    End Function

    ''' <summary>
    ''' Takes the first byte by reference and the count, as the driver does, and writes them all.
    ''' </summary>
    Public Function FT_Write_Bytes(ByVal handle As Integer, ByRef buffer As Byte, ByVal numBytes As Integer, ByRef bytesEscritos As Integer) As Integer
        bytesEscritos = 0
        If Desconectado Then Return FT_OK
        Dim linea As New System.Text.StringBuilder
        For i As Integer = 0 To numBytes - 1
            If i > 0 Then linea.Append(" ")
            linea.Append(Unsafe.Add(buffer, i).ToString("X2"))
        Next
        SyncLock FicheroLogMotor
            File.AppendAllText(FicheroLogMotor, linea.ToString() & Environment.NewLine)
        End SyncLock
        bytesEscritos = numBytes
        Return FT_OK
    End Function

    Public Sub Set_USB_Device_Timeouts(ByVal lectura As Integer, ByVal escritura As Integer)
    End Sub

    Public Sub Sleep(ByVal milisegundos As Integer)
        System.Threading.Thread.Sleep(milisegundos)
    End Sub

End Module
