' Stand-in for Canon's EOS Digital SDK (EDSDK.dll) and for the camera on USB, neither of which can
' be had here. It plays one camera: a session opens and closes, each shooting property keeps a
' current value and a list of allowed values (raising the property events a camera raises), a
' shot draws a JPEG picture and asks for its transfer, and live view hands out JPEG frames while
' property 1280 sends them to the computer. Only the members the program calls are here.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Plays one camera behind EDSDK-style calls, where every reference is an IntPtr key (counting up
''' from 4097) into a shared object table guarded by one lock. EdsGetCameraList, then
''' EdsGetChildAtIndex, yields the camera, which is created once and reused until the table loses
''' it. Handlers must be set before EdsOpenSession to hear the opening property events. A shot
''' stores a JPEG item and hands its reference to the object handler, which downloads it into a
''' memory or file stream. Live view fills a stream only while property 1280 has bit 2 set.
''' </summary>
Public Class EDSDKErrors
    Public Const EDS_ERR_OK As Integer = 0
    Public Const EDS_ERR_DEVICE_NOT_FOUND As Integer = &H80
End Class

Public Class EDSDKTypes

    Public Enum EdsError
        EDS_ERR_OK = 0
        EDS_ERR_PROPERTIES_UNAVAILABLE = &H50
        EDS_ERR_INVALID_HANDLE = &H61
        EDS_ERR_DEVICE_BUSY = &H81
        EDS_ERR_OBJECT_NOTREADY = &HA102
    End Enum

    Public Class PropID
        Public Const kEdsPropID_SaveTo As Integer = &HB
        Public Const kEdsPropID_ImageQuality As Integer = &H100
        Public Const kEdsPropID_WhiteBalance As Integer = &H106
        Public Const kEdsPropID_ColorTemperature As Integer = &H107
        Public Const kEdsPropID_AEMode As Integer = &H400
        Public Const kEdsPropID_Av As Integer = &H405
        Public Const kEdsPropID_Tv As Integer = &H406
    End Class

    Public Class EdsConstants
        Public Const kEdsPropID_BatteryLevel As Integer = &H8
        Public Const kEdsPropertyEvent_All As Integer = &H100
        Public Const kEdsPropertyEvent_PropertyChanged As Integer = &H101
        Public Const kEdsPropertyEvent_PropertyDescChanged As Integer = &H102
        Public Const kEdsObjectEvent_All As Integer = &H200
        Public Const kEdsObjectEvent_DirItemRequestTransfer As Integer = &H208
        Public Const kEdsStateEvent_All As Integer = &H300
        Public Const kEdsFileCreateDisposition_CreateAlways As Integer = 1
        Public Const kEdsAccess_ReadWrite As Integer = 2
    End Class

    Public Enum EdsDataType
        kEdsDataType_Unknown = 0
        kEdsDataType_String = 2
        kEdsDataType_Int32 = 8
        kEdsDataType_UInt32 = 9
        kEdsDataType_Int32_Array = 43
        kEdsDataType_UInt32_Array = 44
    End Enum

    Public Enum EdsCameraCommand
        kEdsCameraCommand_TakePicture = 0
        kEdsCameraCommand_PressShutterButton = 4
    End Enum

    Public Enum EdsShutterButton
        kEdsCameraCommand_ShutterButton_OFF = 0
        kEdsCameraCommand_ShutterButton_Completely = 3
    End Enum

    Public Enum EdsCameraStatusCommand
        kEdsCameraStatusCommand_UILock = 0
        kEdsCameraStatusCommand_UIUnLock = 1
    End Enum

    Public Enum EdsSaveTo
        kEdsSaveTo_Camera = 1
        kEdsSaveTo_Host = 2
        kEdsSaveTo_Both = 3
    End Enum

    Public Structure EdsCapacity
        Public numberOfFreeClusters As Integer
        Public bytesPerSector As Integer
        Public reset As Boolean
    End Structure

    Public Structure EdsPropertyDesc
        Public form As Integer
        Public access As Integer
        Public numElements As Integer
        Public propDesc() As Integer
    End Structure

    Public Structure EdsDeviceInfo
        Public szDeviceDescription As String
        Public DeviceSubType As Integer
    End Structure

    Public Structure EdsDirectoryItemInfo
        Public Size As Long
        Public szFileName As String
    End Structure

    Public Delegate Function EdsPropertyEventHandler(ByVal inEvent As Integer, ByVal inPropertyID As Integer, ByVal inParam As Integer, ByVal inContext As IntPtr) As Integer
    Public Delegate Function EdsObjectEventHandler(ByVal inEvent As Integer, ByVal inRef As IntPtr, ByVal inContext As IntPtr) As Integer
    Public Delegate Function EdsStateEventHandler(ByVal inEvent As Integer, ByVal inParameter As Integer, ByVal inContext As IntPtr) As Integer

End Class

Public Class EDSDK

    ''' <summary>
    ''' Set by a test to unplug the camera: the camera list is then empty.
    ''' </summary>
    Public Shared SinCamara As Boolean = False
    ''' <summary>
    ''' Set by a test: the next that many calls that write to the camera answer busy.
    ''' </summary>
    Public Shared Ocupada As Integer = 0
    ''' <summary>
    ''' Set by a test: the camera reports itself as an older model (device subtype 0).
    ''' </summary>
    Public Shared Antigua As Boolean = False

    Private Class Camara
        Public Valores As New Dictionary(Of Integer, Integer)
        Public Permitidos As New Dictionary(Of Integer, Integer())
        Public ManejadorPropiedad As EDSDKTypes.EdsPropertyEventHandler
        Public ManejadorObjeto As EDSDKTypes.EdsObjectEventHandler
        Public ManejadorEstado As EDSDKTypes.EdsStateEventHandler
        Public NumDisparo As Integer
        Public NumFotograma As Integer
        Public BotonPulsado As Boolean
    End Class

    Private Class Flujo
        Public Datos As Byte() = New Byte() {}
        Public Memoria As IntPtr = IntPtr.Zero
        Public Fichero As String
    End Class

    Private Class ImagenEvf
        Public Flujo As IntPtr
    End Class

    Private Class Elemento
        Public Nombre As String
        Public Datos As Byte()
    End Class

    Private Class ListaCamaras
    End Class

    Private Shared ReadOnly cerrojo As New Object
    Private Shared ReadOnly objetos As New Dictionary(Of IntPtr, Object)
    Private Shared siguiente As Integer = 4096
    Private Shared camaraActual As IntPtr = IntPtr.Zero

    Private Shared Function Alta(ByVal objeto As Object) As IntPtr
        siguiente += 1
        Dim ref As New IntPtr(siguiente)
        objetos(ref) = objeto
        Return ref
    End Function

    Private Shared Function Buscar(Of T As Class)(ByVal ref As IntPtr) As T
        Dim objeto As Object = Nothing
        SyncLock cerrojo
            objetos.TryGetValue(ref, objeto)
        End SyncLock
        Return TryCast(objeto, T)
    End Function

    Private Shared Function NuevaCamara() As Camara
        Dim c As New Camara
        c.Permitidos(&H400) = New Integer() {0, 1, 2, 3}                         ' P, Tv, Av, M
        c.Permitidos(&H402) = New Integer() {&H48, &H50, &H58, &H60, &H68}       ' ISO 100..1600
        c.Permitidos(&H403) = New Integer() {1, 3, 4, 5}                         ' medición
        c.Permitidos(&H405) = New Integer() {&H20, &H28, &H30, &H38, &H40, &H48} ' f/2.8..f/16
        c.Permitidos(&H406) = New Integer() {&H38, &H48, &H58, &H68, &H78}       ' 1"..1/250
        c.Permitidos(&H407) = New Integer() {&HF8, &HFD, 0, 3, 8}                ' -1..+1
        c.Permitidos(&H100) = New Integer() {&H13FF0F, &H12FF0F, &H113FF0F}      ' calidad JPEG
        c.Permitidos(&H106) = New Integer() {0, 1, 2, 3, 4, 5}                   ' balance de blancos
        c.Permitidos(&H107) = New Integer() {3200, 4000, 5200, 6500}             ' temperatura
        For Each p As KeyValuePair(Of Integer, Integer()) In c.Permitidos
            c.Valores(p.Key) = p.Value(0)
        Next
        c.Valores(&H403) = 3
        c.Valores(&H405) = &H38
        c.Valores(&H406) = &H68
        c.Valores(&H107) = 5200
        c.Valores(&H8) = 80              ' batería en %
        c.Valores(&HB) = 2               ' guardar en el ordenador
        c.Valores(&H500) = 0             ' salida del visor
        Return c
    End Function

    ''' <summary>
    ''' Prepares nothing and always succeeds, and every other call here works without it; the real
    ''' EDSDK sets up the library in this call and expects it before the others.
    ''' </summary>
    Public Shared Function EdsInitializeSDK() As Integer
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsTerminateSDK() As Integer
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsGetCameraList(ByRef outCameraListRef As IntPtr) As Integer
        SyncLock cerrojo
            outCameraListRef = Alta(New ListaCamaras)
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' inRef is ignored: any reference gets one child, or none while SinCamara is set, whereas the
    ''' real EDSDK counts the children of the list or item given.
    ''' </summary>
    Public Shared Function EdsGetChildCount(ByVal inRef As IntPtr, ByRef outCount As Integer) As Integer
        outCount = If(SinCamara, 0, 1)
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsGetChildAtIndex(ByVal inRef As IntPtr, ByVal inIndex As Integer, ByRef outRef As IntPtr) As Integer
        SyncLock cerrojo
            If SinCamara Or inIndex <> 0 Then Return EDSDKErrors.EDS_ERR_DEVICE_NOT_FOUND
            If Buscar(Of Camara)(camaraActual) Is Nothing Then camaraActual = Alta(NuevaCamara())
            outRef = camaraActual
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' Ignores the camera reference and gives fixed values, where the real EDSDK reads the
    ''' description and subtype from the connected camera.
    ''' </summary>
    Public Shared Function EdsGetDeviceInfo(ByVal inCameraRef As IntPtr, ByRef outDeviceInfo As EDSDKTypes.EdsDeviceInfo) As Integer
        outDeviceInfo.szDeviceDescription = "Canon EOS (simulada)"
        outDeviceInfo.DeviceSubType = If(Antigua, 0, 1)
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' Frees streams, images and items. The camera keeps its settings, as a real one does.
    ''' </summary>
    Public Shared Function EdsRelease(ByVal inRef As IntPtr) As Integer
        SyncLock cerrojo
            Dim objeto As Object = Nothing
            If Not objetos.TryGetValue(inRef, objeto) OrElse TypeOf objeto Is Camara Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            Dim f As Flujo = TryCast(objeto, Flujo)
            If f IsNot Nothing AndAlso f.Memoria <> IntPtr.Zero Then Marshal.FreeHGlobal(f.Memoria)
            objetos.Remove(inRef)
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' On opening, the camera tells the allowed and the current value of each property.
    ''' </summary>
    Public Shared Function EdsOpenSession(ByVal inCameraRef As IntPtr) As Integer
        Dim c As Camara
        Dim ids As Integer()
        SyncLock cerrojo
            c = Buscar(Of Camara)(inCameraRef)
            If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            ids = c.Permitidos.Keys.ToArray()
        End SyncLock
        For Each id As Integer In ids
            AvisarPropiedad(c, EDSDKTypes.EdsConstants.kEdsPropertyEvent_PropertyDescChanged, id)
            AvisarPropiedad(c, EDSDKTypes.EdsConstants.kEdsPropertyEvent_PropertyChanged, id)
        Next
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsCloseSession(ByVal inCameraRef As IntPtr) As Integer
        Return If(Buscar(Of Camara)(inCameraRef) Is Nothing, EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE, EDSDKErrors.EDS_ERR_OK)
    End Function

    Private Shared Function EstaOcupada() As Boolean
        SyncLock cerrojo
            If Ocupada <= 0 Then Return False
            Ocupada -= 1
            Return True
        End SyncLock
    End Function

    Private Shared Sub AvisarPropiedad(ByVal c As Camara, ByVal evento As Integer, ByVal id As Integer)
        If c.ManejadorPropiedad IsNot Nothing Then c.ManejadorPropiedad(evento, id, 0, IntPtr.Zero)
    End Sub

    Public Shared Function EdsSetPropertyData(ByVal inRef As IntPtr, ByVal inPropertyID As Integer, ByVal inParam As Integer, ByVal inPropertySize As Integer, ByVal inPropertyData As Object) As Integer
        Dim c As Camara = Buscar(Of Camara)(inRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        If EstaOcupada() Then Return EDSDKTypes.EdsError.EDS_ERR_DEVICE_BUSY
        SyncLock cerrojo
            c.Valores(inPropertyID) = Convert.ToInt32(inPropertyData)
        End SyncLock
        AvisarPropiedad(c, EDSDKTypes.EdsConstants.kEdsPropertyEvent_PropertyChanged, inPropertyID)
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' Every property is reported as UInt32 of 4 bytes; the real EDSDK gives each property its own
    ''' type and size, such as strings or arrays.
    ''' </summary>
    Public Shared Function EdsGetPropertySize(ByVal inRef As IntPtr, ByVal inPropertyID As Integer, ByVal inParam As Integer, ByRef outDataType As EDSDKTypes.EdsDataType, ByRef outSize As Integer) As Integer
        Dim c As Camara = Buscar(Of Camara)(inRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        SyncLock cerrojo
            If Not c.Valores.ContainsKey(inPropertyID) Then Return EDSDKTypes.EdsError.EDS_ERR_PROPERTIES_UNAVAILABLE
        End SyncLock
        outDataType = EDSDKTypes.EdsDataType.kEdsDataType_UInt32
        outSize = 4
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsGetPropertyData(ByVal inRef As IntPtr, ByVal inPropertyID As Integer, ByVal inParam As Integer, ByVal inPropertySize As Integer, ByVal outPropertyData As IntPtr) As Integer
        Dim c As Camara = Buscar(Of Camara)(inRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        SyncLock cerrojo
            If Not c.Valores.ContainsKey(inPropertyID) Then Return EDSDKTypes.EdsError.EDS_ERR_PROPERTIES_UNAVAILABLE
            Marshal.WriteInt32(outPropertyData, c.Valores(inPropertyID))
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsGetPropertyDesc(ByVal inRef As IntPtr, ByVal inPropertyID As Integer, ByRef outPropertyDesc As EDSDKTypes.EdsPropertyDesc) As Integer
        Dim c As Camara = Buscar(Of Camara)(inRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        SyncLock cerrojo
            If Not c.Permitidos.ContainsKey(inPropertyID) Then Return EDSDKTypes.EdsError.EDS_ERR_PROPERTIES_UNAVAILABLE
            Dim valores As Integer() = c.Permitidos(inPropertyID)
            outPropertyDesc.form = 0
            outPropertyDesc.access = 1
            outPropertyDesc.numElements = valores.Length
            ReDim outPropertyDesc.propDesc(127)
            Array.Copy(valores, outPropertyDesc.propDesc, valores.Length)
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' TakePicture shoots. A full press shoots too, unless a TakePicture already shot and the
    ''' button has not been let go since (the mirror lock-up pair of TakePictureCommand).
    ''' </summary>
    Public Shared Function EdsSendCommand(ByVal inCameraRef As IntPtr, ByVal inCommand As Integer, ByVal inParam As Integer) As Integer
        Dim c As Camara = Buscar(Of Camara)(inCameraRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        If EstaOcupada() Then Return EDSDKTypes.EdsError.EDS_ERR_DEVICE_BUSY
        Dim hayDisparo As Boolean = False
        SyncLock cerrojo
            If inCommand = EDSDKTypes.EdsCameraCommand.kEdsCameraCommand_TakePicture Then
                hayDisparo = True
                c.BotonPulsado = True
            ElseIf inCommand = EDSDKTypes.EdsCameraCommand.kEdsCameraCommand_PressShutterButton Then
                If inParam = EDSDKTypes.EdsShutterButton.kEdsCameraCommand_ShutterButton_OFF Then
                    c.BotonPulsado = False
                ElseIf Not c.BotonPulsado Then
                    hayDisparo = True
                    c.BotonPulsado = True
                End If
            End If
        End SyncLock
        If hayDisparo Then Disparar(c)
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Private Shared Sub Disparar(ByVal c As Camara)
        Dim ref As IntPtr
        SyncLock cerrojo
            c.NumDisparo += 1
            Dim e As New Elemento
            e.Nombre = "IMG_" & Format(c.NumDisparo, "0000") & ".JPG"
            e.Datos = Dibujar(2000, 1500, "Disparo " & c.NumDisparo)
            ref = Alta(e)
        End SyncLock
        If c.ManejadorObjeto IsNot Nothing Then
            c.ManejadorObjeto(EDSDKTypes.EdsConstants.kEdsObjectEvent_DirItemRequestTransfer, ref, IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' A JPEG with a pattern of bars and circles and the given caption.
    ''' </summary>
    Private Shared Function Dibujar(ByVal ancho As Integer, ByVal alto As Integer, ByVal texto As String) As Byte()
        Using bmp As New Bitmap(ancho, alto, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.DimGray)
                Dim paso As Integer = ancho \ 20
                For i As Integer = 0 To 19
                    Using pincel As New SolidBrush(Color.FromArgb(40 + i * 10, 120, 200 - i * 8))
                        g.FillRectangle(pincel, i * paso, 0, paso \ 2, alto)
                    End Using
                Next
                For r As Integer = alto \ 8 To alto \ 2 Step alto \ 8
                    g.DrawEllipse(New Pen(Color.Yellow, 3), ancho \ 2 - r, alto \ 2 - r, 2 * r, 2 * r)
                Next
                Using fuente As New Font(FontFamily.GenericSansSerif, alto \ 10)
                    g.DrawString(texto, fuente, Brushes.White, ancho \ 20, alto \ 20)
                End Using
            End Using
            Using ms As New MemoryStream
                bmp.Save(ms, ImageFormat.Jpeg)
                Return ms.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Only checks the handle: the command and inParam are ignored, so UI lock and unlock change
    ''' nothing, while the real EDSDK sends them to the camera.
    ''' </summary>
    Public Shared Function EdsSendStatusCommand(ByVal inCameraRef As IntPtr, ByVal inStatusCommand As Integer, ByVal inParam As Integer) As Integer
        Return If(Buscar(Of Camara)(inCameraRef) Is Nothing, EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE, EDSDKErrors.EDS_ERR_OK)
    End Function

    ''' <summary>
    ''' inCapacity is ignored and only the handle is checked; the real EDSDK passes it to the camera
    ''' as the host's free space for pictures saved to the computer.
    ''' </summary>
    Public Shared Function EdsSetCapacity(ByVal inCameraRef As IntPtr, ByVal inCapacity As EDSDKTypes.EdsCapacity) As Integer
        Return EdsSendStatusCommand(inCameraRef, 0, 0)
    End Function

    ''' <summary>
    ''' inEvent and inContext are ignored: one handler per camera takes every property event and is
    ''' always called with IntPtr.Zero as context, whereas the real EDSDK hands back the context it
    ''' was given.
    ''' </summary>
    Public Shared Function EdsSetPropertyEventHandler(ByVal inCameraRef As IntPtr, ByVal inEvent As Integer, ByVal inHandler As EDSDKTypes.EdsPropertyEventHandler, ByVal inContext As IntPtr) As Integer
        Dim c As Camara = Buscar(Of Camara)(inCameraRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        c.ManejadorPropiedad = inHandler
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsSetObjectEventHandler(ByVal inCameraRef As IntPtr, ByVal inEvent As Integer, ByVal inHandler As EDSDKTypes.EdsObjectEventHandler, ByVal inContext As IntPtr) As Integer
        Dim c As Camara = Buscar(Of Camara)(inCameraRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        c.ManejadorObjeto = inHandler
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsSetCameraStateEventHandler(ByVal inCameraRef As IntPtr, ByVal inEvent As Integer, ByVal inHandler As EDSDKTypes.EdsStateEventHandler, ByVal inContext As IntPtr) As Integer
        Dim c As Camara = Buscar(Of Camara)(inCameraRef)
        If c Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        c.ManejadorEstado = inHandler
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' inBufferSize is ignored and the stream starts empty, taking whatever is later downloaded
    ''' into it; the real EDSDK allocates a buffer of that size.
    ''' </summary>
    Public Shared Function EdsCreateMemoryStream(ByVal inBufferSize As Long, ByRef outStream As IntPtr) As Integer
        SyncLock cerrojo
            outStream = Alta(New Flujo)
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsCreateFileStream(ByVal inFileName As String, ByVal inCreateDisposition As Integer, ByVal inDesiredAccess As Integer, ByRef outStream As IntPtr) As Integer
        Dim f As New Flujo
        f.Fichero = inFileName
        SyncLock cerrojo
            outStream = Alta(f)
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsCreateEvfImageRef(ByVal inStreamRef As IntPtr, ByRef outEvfImageRef As IntPtr) As Integer
        SyncLock cerrojo
            If Buscar(Of Flujo)(inStreamRef) Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            Dim evf As New ImagenEvf
            evf.Flujo = inStreamRef
            outEvfImageRef = Alta(evf)
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' Answers not ready unless property 1280 has bit 2 set (frames sent to the computer).
    ''' </summary>
    Public Shared Function EdsDownloadEvfImage(ByVal inCameraRef As IntPtr, ByVal inEvfImageRef As IntPtr) As Integer
        Dim c As Camara
        Dim f As Flujo
        Dim num As Integer
        SyncLock cerrojo
            c = Buscar(Of Camara)(inCameraRef)
            Dim evf As ImagenEvf = Buscar(Of ImagenEvf)(inEvfImageRef)
            If c Is Nothing Or evf Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            f = Buscar(Of Flujo)(evf.Flujo)
            If f Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            If (c.Valores(&H500) And 2) = 0 Then Return EDSDKTypes.EdsError.EDS_ERR_OBJECT_NOTREADY
            c.NumFotograma += 1
            num = c.NumFotograma
        End SyncLock
        Dim datos As Byte() = Dibujar(640, 424, "Visor " & num)
        SyncLock cerrojo
            f.Datos = datos
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    ''' <summary>
    ''' Each call copies the data into newly allocated memory and frees the block from the previous
    ''' call, so an earlier pointer stops being valid; the real EDSDK points at the stream's own
    ''' buffer.
    ''' </summary>
    Public Shared Function EdsGetPointer(ByVal inStreamRef As IntPtr, ByRef outPointer As IntPtr) As Integer
        SyncLock cerrojo
            Dim f As Flujo = Buscar(Of Flujo)(inStreamRef)
            If f Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            If f.Memoria <> IntPtr.Zero Then Marshal.FreeHGlobal(f.Memoria)
            f.Memoria = Marshal.AllocHGlobal(Math.Max(1, f.Datos.Length))
            Marshal.Copy(f.Datos, 0, f.Memoria, f.Datos.Length)
            outPointer = f.Memoria
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsGetLength(ByVal inStreamRef As IntPtr, ByRef outLength As UInteger) As Integer
        SyncLock cerrojo
            Dim f As Flujo = Buscar(Of Flujo)(inStreamRef)
            If f Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            outLength = CUInt(f.Datos.Length)
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsGetDirectoryItemInfo(ByVal inDirItemRef As IntPtr, ByRef outDirItemInfo As EDSDKTypes.EdsDirectoryItemInfo) As Integer
        SyncLock cerrojo
            Dim e As Elemento = Buscar(Of Elemento)(inDirItemRef)
            If e Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
            outDirItemInfo.Size = e.Datos.Length
            outDirItemInfo.szFileName = e.Nombre
        End SyncLock
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsDownload(ByVal inDirItemRef As IntPtr, ByVal inReadSize As Long, ByVal outStream As IntPtr) As Integer
        Dim e As Elemento
        Dim f As Flujo
        SyncLock cerrojo
            e = Buscar(Of Elemento)(inDirItemRef)
            f = Buscar(Of Flujo)(outStream)
        End SyncLock
        If e Is Nothing Or f Is Nothing Then Return EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE
        Dim datos As Byte() = e.Datos.Take(CInt(inReadSize)).ToArray()
        If f.Fichero Is Nothing Then
            f.Datos = datos
        Else
            File.WriteAllBytes(f.Fichero, datos)
        End If
        Return EDSDKErrors.EDS_ERR_OK
    End Function

    Public Shared Function EdsDownloadComplete(ByVal inDirItemRef As IntPtr) As Integer
        Return If(Buscar(Of Elemento)(inDirItemRef) Is Nothing, EDSDKTypes.EdsError.EDS_ERR_INVALID_HANDLE, EDSDKErrors.EDS_ERR_OK)
    End Function

End Class
