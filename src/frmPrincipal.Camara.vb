Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form
    Implements Observer

#Region "Constantes y Variables"

    '=================================================
    '	変数宣言
    '=================================================
    ' CameraController declaration
    ' CameraModel declaration



    ' Flag to indicate that at least one SDK function(EdsInitializeSDK
    ' ,EdsGetCameraList) was returned successfully.
    ' When a Flag is false, EdsTerminateSDK function is not called at the
    ' end of the application. This is to call EdsTerminateSDK function
    ' even when EdsInitializeSDK function returned error, because current
    ' implementation of EdsInitializeSDK may allocate some resource even
    ' it returns error.
    '	Live viewボタン用フラグ

    ' Añadido para configurar la opciones de la foto

#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' Converts a time string to milliseconds, never below 500. For example, "" gives 500, "2"
    ''' gives 2000 and "4s" gives 4000. A string with "s" at index 0 falls through to 500.
    ''' </summary>
    Public Function TiempoCamara(ByVal strTiempo As String) As Integer
        Dim dValor As Double
        If strTiempo = "" Then
            Return 500
        End If
        dValor = 0
        If Double.TryParse(strTiempo, dValor) = True Then
            dValor = dValor * 1000
        ElseIf strTiempo.IndexOf("s") > 0 Then
            dValor = Convert.ToDouble(Replace(strTiempo, "s", ""))
            dValor = dValor * 1000
        Else
            dValor = 500
        End If
        If dValor < 500 Then
            dValor = 500
        End If
        Return Convert.ToInt32(dValor)
    End Function
    Private Sub btConectarCamara_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btConectarCamara.Click

        ' *************************************
        ' ** Change Screen Text Button
        ' *************************************
        TakeBtn.Enabled = False
        btFoto.Enabled = False
        btLiveView.Enabled = False

        ' *************************************
        ' ** Close SDK
        ' *************************************
        If isSDKLoaded = True Then

            ' Teardown runs in this order: live view stops, the controller closes, then the camera
            ' object is released, and only then is the SDK terminated.
            If LiveViewRunning Then btLiveView.Checked = False
            If Not IsNothing(controller) Then
                controller.actionPerformed("close")
            End If

            If Not IsNothing(model) Then
                If Not IsNothing(model.getCameraObject) Then
                    EDSDK.EdsRelease(model.getCameraObject)
                End If
            End If

            EDSDK.EdsTerminateSDK()
            Log("ConectarCamara: OFF")

            ' *************************************
            ' ** Disp
            ' *************************************
            edCamara.Text = ""
            AEModeCmb.Items.Clear()
            AEModeCmb.Text = ""
            TvCmb.Items.Clear()
            TvCmb.Text = ""
            AvCmb.Items.Clear()
            AvCmb.Text = ""
            ISOSpeedCmb.Items.Clear()
            ISOSpeedCmb.Text = ""
            ExposureCompCmb.Items.Clear()
            ExposureCompCmb.Text = ""
            Balance.Items.Clear()
            Balance.Text = ""
            Temperatura.Items.Clear()
            Temperatura.Text = ""
            MeteringModeCmb.Items.Clear()
            MeteringModeCmb.Text = ""
            ImageQualityCmb.Items.Clear()
            ImageQualityCmb.Text = ""
            TakeBtn.Enabled = False
            btFoto.Enabled = False
            btLiveView.Enabled = False

            '# initialize main variables
            controller = Nothing
            ' Without this clear, the next connect would fail at m_cmbTbl.Add with a duplicate
            ' key.
            m_cmbTbl.Clear()

            '# update screen
            btConectarCamara.Text = RM.GetString("String33")
            InfoTextBox.Text = RM.GetString("String34")
            isSDKLoaded = False

            ' *************************************
            ' ** Opne SDK
            ' *************************************
        Else
            EDSDK.EdsTerminateSDK()
            Log("ConectarCamara: ON")

            ' Each step runs only while err is EDS_ERR_OK, so err ends up holding the first
            ' failure.
            err = EDSDK.EdsInitializeSDK()
            If err = EDSDKErrors.EDS_ERR_OK Then
                '# create camera list
                err = EDSDK.EdsGetCameraList(cameraList)
            End If

            If err = EDSDKErrors.EDS_ERR_OK Then
                '# check the number in the camera list.
                err = EDSDK.EdsGetChildCount(cameraList, count)
                ' An empty list is turned into DEVICE_NOT_FOUND, which selects String35 below
                ' instead of the generic String34.
                If count = 0 Then
                    err = CInt(EDSDKErrors.EDS_ERR_DEVICE_NOT_FOUND)
                End If
            End If

            If err = EDSDKErrors.EDS_ERR_OK Then
                '# get first camera in the cameraList
                err = EDSDK.EdsGetChildAtIndex(cameraList, 0, camera)
            End If

            ' *************************************
            ' ** acquisition of camera information
            ' *************************************
            Dim deviceInfo As New EDSDKTypes.EdsDeviceInfo
            If err = EDSDKErrors.EDS_ERR_OK Then
                err = EDSDK.EdsGetDeviceInfo(camera, deviceInfo)
                If err = EDSDKErrors.EDS_ERR_OK And IsNothing(camera) Then
                    err = EDSDKErrors.EDS_ERR_DEVICE_NOT_FOUND
                End If
            End If

            '#release camera list
            If Not IsNothing(cameraList) Then
                EDSDK.EdsRelease(cameraList)
            End If

            If err = EDSDKErrors.EDS_ERR_OK Then
                m_cmbTbl.Add(EDSDKTypes.PropID.kEdsPropID_AEMode, AEModeCmb)
                m_cmbTbl.Add(1026, ISOSpeedCmb)
                m_cmbTbl.Add(EDSDKTypes.PropID.kEdsPropID_Av, AvCmb)
                m_cmbTbl.Add(EDSDKTypes.PropID.kEdsPropID_Tv, TvCmb)
                m_cmbTbl.Add(1027, MeteringModeCmb)
                m_cmbTbl.Add(1031, ExposureCompCmb)
                m_cmbTbl.Add(EDSDKTypes.PropID.kEdsPropID_ImageQuality, ImageQualityCmb)
                m_cmbTbl.Add(EDSDKTypes.PropID.kEdsPropID_WhiteBalance, Balance)
                m_cmbTbl.Add(EDSDKTypes.PropID.kEdsPropID_ColorTemperature, Temperatura)

                edCamara.Text = deviceInfo.szDeviceDescription

                '# create camera model
                model = cameraModelFactory(camera, deviceInfo)
                If IsNothing(model) Then
                    err = EDSDKErrors.EDS_ERR_DEVICE_NOT_FOUND
                End If
            End If

            ' *************************************
            ' ** Creación del controlador de la cámara
            ' *************************************
            If err = EDSDKErrors.EDS_ERR_OK Then
                controller = New CameraController()

                '# set camera model in controller and start control
                controller.setCameraModel(model)

                '# start observing
                model.addObserver(Me)

                '# set event handler
                If err = EDSDKErrors.EDS_ERR_OK Then
                    err = EDSDK.EdsSetPropertyEventHandler(camera, EDSDKTypes.EdsConstants.kEdsPropertyEvent_All, inPropertyEventHandler, IntPtr.Zero)
                End If
                If err = EDSDKErrors.EDS_ERR_OK Then
                    err = EDSDK.EdsSetObjectEventHandler(camera, EDSDKTypes.EdsConstants.kEdsObjectEvent_All, inObjectEventHandler, IntPtr.Zero)
                End If
                If err = EDSDKErrors.EDS_ERR_OK Then
                    err = EDSDK.EdsSetCameraStateEventHandler(camera, EDSDKTypes.EdsConstants.kEdsStateEvent_All, inStateEventHandler, IntPtr.Zero)
                End If
            End If

            If err <> EDSDKErrors.EDS_ERR_OK Then
                '# release camera
                If Not IsNothing(camera) Then
                    EDSDK.EdsRelease(camera)
                    camera = Nothing
                End If
                If isSDKLoaded Then
                    EDSDK.EdsTerminateSDK()
                End If

                If Not IsNothing(model) Then
                    model = Nothing
                End If

                If Not IsNothing(controller) Then
                    controller = Nothing
                End If


                ' DEVICE_NOT_FOUND covers an empty camera list, a null camera and a null model.
                ' Any other code shows String34.
                Select Case err
                    Case EDSDKErrors.EDS_ERR_DEVICE_NOT_FOUND
                        InfoTextBox.Text = RM.GetString("String35")
                    Case Else
                        InfoTextBox.Text = RM.GetString("String34")
                End Select
                isSDKLoaded = False
            Else
                '#Run the controller
                controller.run()

                '# set flags
                isSDKLoaded = True

                ' The capture buttons are enabled only after controller.run has been called.
                TakeBtn.Enabled = isSDKLoaded
                btFoto.Enabled = isSDKLoaded

                ' Live view is offered only when cfg.LiveViewModo is 1. TakeBtn_Click and
                ' btLiveView_CheckedChanged test the same value.
                btLiveView.Enabled = cfg.LiveViewModo = frmCompartido.LiveViewMode.Magnifier

                '# update screen
                InfoTextBox.Text = RM.GetString("String36")
                PausaMS(600)
                'Recupero el % de carga de la bateria
                Dim err As Integer = EDSDKTypes.EdsError.EDS_ERR_OK
                Dim property_datatype As EDSDKTypes.EdsDataType
                property_datatype = EDSDKTypes.EdsDataType.kEdsDataType_Unknown
                Dim datasize As Integer = 0
                If err = EDSDKTypes.EdsError.EDS_ERR_OK Then
                    err = EDSDK.EdsGetPropertySize(model.getCameraObject(), EDSDKTypes.EdsConstants.kEdsPropID_BatteryLevel, 0, property_datatype, datasize)
                End If
                PausaMS(100)
                If err = EDSDKTypes.EdsError.EDS_ERR_OK Then
                    If property_datatype = EDSDKTypes.EdsDataType.kEdsDataType_UInt32 Or property_datatype = EDSDKTypes.EdsDataType.kEdsDataType_Int32 Then
                        Dim buffer As IntPtr = Marshal.AllocHGlobal(datasize)
                        err = EDSDK.EdsGetPropertyData(model.getCameraObject(), EDSDKTypes.EdsConstants.kEdsPropID_BatteryLevel, 0, datasize, buffer)
                        ' Reads four bytes as a signed Integer. -1 shows String37, and any other
                        ' value shows a percentage, e.g. 75 gives "String38 75%".
                        Dim iValorCarga As Integer = Marshal.PtrToStructure(buffer, GetType(Integer))
                        Marshal.FreeHGlobal(buffer)
                        If iValorCarga = -1 Then
                            InfoTextBox.Text = RM.GetString("String37")
                        Else
                            InfoTextBox.Text = RM.GetString("String38") + " " + iValorCarga.ToString + "%"
                        End If
                    End If
                End If

                btConectarCamara.Text = RM.GetString("String39")
            End If

            Log(InfoTextBox.Text)
        End If
    End Sub

    Private Sub TakeBtn_Click(ByVal sender As System.Object, _
          ByVal e As System.EventArgs) Handles TakeBtn.Click
        If cfg.LiveViewModo = frmCompartido.LiveViewMode.Magnifier Then
            'end LiveView
            If LiveViewRunning = True Then
                ' Unchecking raises btLiveView_CheckedChanged, which restores the camera property
                ' and stops the preview thread before the capture.
                btLiveView.Checked = False
            End If
        End If
        ' With this flag set, message 4 only displays the temporary file and does not write a
        ' captioned copy.
        bFotoPrevia = True
        ' Passes 3 when btBloqueoEspejo is checked and 0 otherwise.
        controller.actionPerformed("takepicture", IIf(btBloqueoEspejo.Checked, 3, 0))

    End Sub
    ' Called from observable to update.
    Public Sub update(ByVal from As Observable, ByVal msg As Integer, ByVal data As Integer) Implements Observer.update
        Dim threadName As String = System.Threading.Thread.CurrentThread.Name

        ' Comprobar si el invoke es necesario
        If Me.InvokeRequired Then
            Dim d As New UpdateDelegate(AddressOf update)
            Try
                Me.BeginInvoke(d, New Object() {from, msg, data})
            Catch ex As Exception  'In case form disposed before invoke ends.
                Return
            End Try
            Return
        End If

        Select Case msg
            ' prog and strt do nothing here, but because they are not errr or warn they still
            ' clear InfoTextBox below.
            Case commandName.prog
            Case commandName.strt
            Case commandName.cplt
                'Abro la foto
                Dim NombreFoto As String = ""
                If bFotoPrevia Then
                    ' Opens %TEMP%\MacroTmp{numFotoPrevia}.jpg, e.g. MacroTmp3.jpg, and then
                    ' advances the counter so the next capture uses MacroTmp4.jpg.
                    NombreFoto = IO.Path.GetTempPath() + "MacroTmp" + numFotoPrevia.ToString + ".jpg"
                    PresentaFotoAjustada(NombreFoto)
                    numFotoPrevia = numFotoPrevia + 1
                Else
                    NombreFoto = IO.Path.GetTempPath() + "MacroTmp" + numFotoPrevia.ToString + ".jpg"
                    Dim Imagen = New Bitmap(NombreFoto)
                    'Antes de presentar la foto, le pongo un texto encima
                    Dim fuente As Font = New Font("Arial", 380)
                    Dim pincel As New SolidBrush(Color.White)
                    Dim Imagen2 As Bitmap = New Bitmap(Imagen.Width, Imagen.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim graph As Graphics = Graphics.FromImage(Imagen2)
                    graph.DrawImage(Imagen, 0, 0, Imagen.Width, Imagen.Height)
                    Dim Txt As String = "Canon"
                    graph.DrawString(Txt, fuente, pincel, 0, Imagen.Height / 2 - 900)
                    Txt = RM.GetString("String40")
                    graph.DrawString(Txt, fuente, pincel, 0, Imagen.Height / 2 - 300)
                    Txt = RM.GetString("String41") + " " + Application.ProductVersion
                    graph.DrawString(Txt, fuente, pincel, 0, Imagen.Height / 2 + 300)
                    ' The number is model.numFoto - 1 padded to six digits, e.g. numFoto 43 gives
                    ' String01 + "000042.jpg" under cfg.PathFotos.
                    NombreFoto = cfg.PathFotos + "\" + RM.GetString("String01") + Format(model.numFoto - 1, "000000") + ".jpg"
                    SaveJpegWithCompressionSetting(Imagen2, NombreFoto, 100)
                    Imagen2.Dispose()
                    graph.Dispose()
                    Imagen.Dispose()
                    fuente.Dispose()
                    pincel.Dispose()
                    ' Freed memory is reclaimed here rather than at some later collection, before
                    ' the next large image is loaded.
                    GC.Collect()
                    GC.WaitForPendingFinalizers()

                    numFotoPrevia = numFotoPrevia + 1
                    PresentaFotoAjustada(NombreFoto)
                    ' The status label is left alone while Estado is Apilando.
                    If Estado <> Macro.Apilando Then
                        lbEstado.Text = RM.GetString("String42") + " " + RM.GetString("String01") + Format(model.numFoto - 1, "000000") + ".jpg"
                    End If
                End If

            Case commandName.updt
                '# update property
                Dim PropID As Integer = data
                ' For updt, data carries the property ID and the value is read from the
                ' model.
                Dim newValue As Integer = model.getPropertyUInt32(PropID)
                UpdateProperty(PropID, newValue)

            Case commandName.upls
                '# update controls
                Dim PropID As Integer = data
                Dim newDesc As EDSDKTypes.EdsPropertyDesc = model.getPropertyDesc(PropID)
                UpdatePropertyDesc(PropID, newDesc)
            Case commandName.warn
                InfoTextBox.Text = RM.GetString("String44")
            Case commandName.errr
                Dim mensaje As String = RM.GetString("String08") + " " + data.ToString
                InfoTextBox.Text = mensaje
            Case Else
                ' Nothing to do 
        End Select
        ' Dejo de poner el texto Info: xxxxx
        If msg <> commandName.errr And msg <> commandName.warn Then
            InfoTextBox.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Sets the combo's text from the raw value through the property's lookup table. Any exception
    ''' is swallowed, and the log line is skipped with it.
    ''' </summary>
    Public Sub UpdateProperty(ByVal propertyID As Integer, ByVal data As Integer)
        Try
            Dim PropertyArray As Hashtable = CameraProperty.g_PropList(propertyID)

            Select Case propertyID
                Case EDSDKTypes.PropID.kEdsPropID_AEMode
                    '# update ComboBox AEMode
                    AEModeCmb.Text = PropertyArray(data)
                Case 1026
                    '# update ComboBox ISOSpeed
                    ISOSpeedCmb.Text = PropertyArray(data)
                Case 1027
                    '# update ComboBox MeteringMode
                    MeteringModeCmb.Text = PropertyArray(data)
                Case EDSDKTypes.PropID.kEdsPropID_Av
                    '# update ComboBox Av
                    AvCmb.Text = PropertyArray(data)
                Case EDSDKTypes.PropID.kEdsPropID_Tv
                    '# update ComboBox TV
                    TvCmb.Text = PropertyArray(data)
                Case 1031
                    '# update ComboBox ExposureComp
                    ExposureCompCmb.Text = PropertyArray(data)
                Case EDSDKTypes.PropID.kEdsPropID_ImageQuality
                    '# update ComboBox ImageQuality
                    ImageQualityCmb.Text = PropertyArray(data)
                Case EDSDKTypes.PropID.kEdsPropID_WhiteBalance
                    '# update ComboBox WB
                    Balance.Text = PropertyArray(data)
                Case EDSDKTypes.PropID.kEdsPropID_ColorTemperature
                    '# update ComboBox WB
                    Temperatura.Text = PropertyArray(data)
            End Select
            Log("UpdateProperty: " & propertyID & ", " & data)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a combo's list from the values the camera allows. A combo left with no describable
    ''' values is disabled.
    ''' </summary>
    Public Sub UpdatePropertyDesc(ByVal propertyID As Integer, ByVal desc As EDSDKTypes.EdsPropertyDesc)
        Try
            Dim theCmb As ComboBox = DirectCast(m_cmbTbl.Item(propertyID), ComboBox)
            Dim idx As Integer
            Dim description As String
            Dim PropertyArray As Hashtable = CameraProperty.g_PropList(propertyID)

            Dim origArray As New ArrayList

            ' Property IDs with no combo in m_cmbTbl are ignored.
            If theCmb Is Nothing Then
                Return
            End If

            Log("UpdatePropertyDesc: " & propertyID & ", form: " & desc.form & ", access: " & desc.access & ", COUNT: " & desc.numElements)

            theCmb.BeginUpdate()

            theCmb.Items.Clear()

            Dim i As Integer
            ' Values with no description are skipped in both lists together, which keeps Items and
            ' origArray index-aligned for the SelectionChangeCommitted handlers.
            For i = 0 To desc.numElements - 1 Step 1
                description = PropertyArray(desc.propDesc(i))
                If description <> Nothing Then
                    idx = theCmb.Items.Add(description)
                    origArray.Add(desc.propDesc(i))
                    Log("Desc: " & description & ", " & i)
                End If
            Next
            theCmb.Tag = origArray
            theCmb.EndUpdate()
            If theCmb.Items.Count = 0 Then
                theCmb.Enabled = False
            Else
                theCmb.Enabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function cameraModelFactory(ByVal camera As IntPtr, ByVal deviceInfo As EDSDKTypes.EdsDeviceInfo) As CameraModel

        ' A DeviceSubType of 0 selects CameraModelLegacy, and any other value selects CameraModel.
        If (deviceInfo.DeviceSubType = 0) Then
            Return New CameraModelLegacy(camera)
        Else
            Return New CameraModel(camera)
        End If
    End Function
#End Region


    Private Sub AEModeCmb_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AEModeCmb.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer

        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        ' Tag holds the raw camera values in the same order as Items, so SelectedIndex i maps to
        ' holdArry(i). SelectionChangeCommitted fires only on a user choice, not when
        ' UpdateProperty sets Text, so camera updates are not sent back to the camera.
        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)
        controller.actionPerformed("set", EDSDKTypes.PropID.kEdsPropID_AEMode, value)
    End Sub

    Private Sub TvCmb_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TvCmb.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer

        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)
        controller.actionPerformed("set", EDSDKTypes.PropID.kEdsPropID_Tv, value)
    End Sub

    Private Sub AvCmb_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AvCmb.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer

        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)

        controller.actionPerformed("set", EDSDKTypes.PropID.kEdsPropID_Av, value)
    End Sub

    Private Sub ISOSpeedCmb_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ISOSpeedCmb.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer

        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)

        controller.actionPerformed("set", 1026, value)
    End Sub

    Private Sub MeteringModeCmb_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeteringModeCmb.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer

        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)

        controller.actionPerformed("set", 1027, value)
    End Sub

    Private Sub ExposureCompCmb_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExposureCompCmb.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer

        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)
        controller.actionPerformed("set", 1031, value)
    End Sub

    Private Sub ImageQualityCmb_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageQualityCmb.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer

        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)
        controller.actionPerformed("set", EDSDKTypes.PropID.kEdsPropID_ImageQuality, value)
    End Sub

    Private Sub Balance_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Balance.SelectionChangeCommitted
        Dim mycmb As ComboBox = CType(sender, ComboBox)
        Dim value As Integer
        Dim holdArry As ArrayList = CType(mycmb.Tag, ArrayList)

        value = CType(holdArry.Item(mycmb.SelectedIndex), Integer)

        controller.actionPerformed("set", EDSDKTypes.PropID.kEdsPropID_WhiteBalance, value)
    End Sub

#Region "LiveView"
    Function InicializaLV()
        '# create camera model
        Dim camera As IntPtr = model.getCameraObject
        'me aseguro que las fotos se almacenen en la camara
        Dim jpg As Integer = 0
        Dim zoomLeft As Integer = 2
        Dim kEdsPropID_MovieParam As Integer = 1280
        Dim kEdsPropID_Evf_OutputDevice As Integer = 11
        Dim zoom As Integer = 3
        Dim buffer2 As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(zoom))
        Marshal.StructureToPtr(zoom, buffer2, False)

        Dim buffer As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(zoomLeft))
        Marshal.StructureToPtr(zoomLeft, buffer, False)
        jpg = EDSDK.EdsSetPropertyData(camera, kEdsPropID_MovieParam, 0, Marshal.SizeOf(zoomLeft), zoomLeft)
        jpg = EDSDK.EdsSetPropertyData(camera, kEdsPropID_Evf_OutputDevice, 0, Marshal.SizeOf(zoom), zoom)
        Marshal.FreeHGlobal(buffer2)
        Marshal.FreeHGlobal(buffer)

        ' Returns only the result of the second write, because the first result is overwritten.
        ' The caller treats 0 as success.
        Return jpg

    End Function

    Sub FinalizaLV()

        Dim jpg As Integer = 0
        Dim zoom As Integer = 0
        Dim camera As IntPtr = model.getCameraObject
        Dim buffer As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(zoom))
        jpg = EDSDK.EdsGetPropertyData(camera, 1280, 0, Marshal.SizeOf(zoom), buffer)
        zoom = Marshal.ReadInt32(buffer)
        ' Clears only bit value 2 and keeps the other bits, e.g. a read value of 6 is written back
        ' as 4. InicializaLV instead writes the whole value 2. Nothing is written when the read
        ' failed.
        zoom = zoom And Not 2
        If jpg = EDSDKErrors.EDS_ERR_OK Then jpg = EDSDK.EdsSetPropertyData(camera, 1280, 0, Marshal.SizeOf(zoom), zoom)
        Marshal.FreeHGlobal(buffer)
    End Sub

    Sub PreviewOn()


        LVThread = New Thread(AddressOf LiveView)

        ' The flag must be True before Start, or LiveView's loop condition fails at once and the
        ' thread ends.
        LiveViewRunning = True
        ' BelowNormal priority keeps the decode loop from competing with the UI thread.
        LVThread.Priority = ThreadPriority.BelowNormal
        LVThread.Start()
    End Sub

    Sub PreviewOff()
        'End live view
        StopLiveView()
        ' The loop may be in the middle of a frame and set Imagen.Image after the first call. The
        ' second call, made after the wait, clears whatever was drawn last.
        System.Threading.Thread.Sleep(500)
        StopLiveView()

    End Sub

    Public Sub StopLiveView()

        LiveViewRunning = False

        Imagen.Image = Nothing

    End Sub
    Friend Sub LiveView()
        Dim addr As IntPtr
        Dim length As UInteger
        Dim image As IntPtr
        Dim stream As IntPtr
        ' Runs on LVThread until LiveViewRunning is cleared or Salir is set.
        Do While LiveViewRunning And Not Salir
            '# create image stream instance
            image = Nothing
            Dim err As UInteger = EDSDK.EdsCreateMemoryStream(0, stream)
            '# create image object instance
            err = EDSDK.EdsCreateEvfImageRef(stream, image)
            ' A failed step releases what was made and goes on to the next pass.
            If (Not err = EDSDKErrors.EDS_ERR_OK) Then
                EDSDK.EdsRelease(stream)
                Continue Do
            End If

            '# download imagedata for liveviewimage
            Dim cameraObject As IntPtr = model.getCameraObject
            err = EDSDK.EdsDownloadEvfImage(cameraObject, image)
            If Not err = EDSDKErrors.EDS_ERR_OK Then
                EDSDK.EdsRelease(stream)
                EDSDK.EdsRelease(image)
                Continue Do
            End If

            '# get a pointer of stream
            err = EDSDK.EdsGetPointer(stream, addr)
            If Not err = EDSDKErrors.EDS_ERR_OK Then
                EDSDK.EdsRelease(stream)
                EDSDK.EdsRelease(image)
                Continue Do
            End If

            '# get a length of stream
            err = EDSDK.EdsGetLength(stream, length)
            If Not err = EDSDKErrors.EDS_ERR_OK Then
                EDSDK.EdsRelease(stream)
                EDSDK.EdsRelease(image)
                Continue Do
            End If

            If err = EDSDKErrors.EDS_ERR_OK Then
                Try
                    Dim byteArray(CInt(length)) As Byte
                    'This could alternatively be accomplished with Buffer.BlockCopy
                    ' or CopyMemory/memcpy
                    System.Runtime.InteropServices.Marshal.Copy(addr, byteArray, 0, CInt(length))
                    'You can wrap these two lines of code in a form to create an object
                    ' that returns the response as a FileStream object
                    Dim stmLiveView As New IO.MemoryStream(byteArray)
                    Dim bmpLiveView As Bitmap = Bitmap.FromStream(stmLiveView) ' This makes a copy
                    ' Alto holds the available width and ancho the available height, e.g. a
                    ' 1512x753 form gives Alto = 1071 and ancho = 647.
                    Dim Alto As Integer = Me.Width - 441
                    Dim ancho As Integer = Me.Height - 106
                    Dim Ancho_Nuevo As Integer
                    Dim Alto_nuevo As Integer
                    Ancho_Nuevo = bmpLiveView.Width
                    Alto_nuevo = bmpLiveView.Height
                    If bmpLiveView.Width > Alto Or bmpLiveView.Height > ancho Then
                        ' *** Based on the new dimensions create a new bitmap.
                        'En principio hay que lograr una escala de cambio que mantenga la proporción de la imagen
                        'Decido en cual de los casos es mayo la escala. Entre Ancho = 1071, Alto = 647
                        'es mayor la de altura
                        'Ojo con el if teniendo que cuidar que la imagen quepa en el espacio de la pantalla
                        Dim Escala As Double = 0
                        ' The smaller ratio wins so both sides fit. For example, a 1000x800 frame
                        ' in a 1071x647 area gives Escala = 647/800 = 0.80875, a size of 809x647
                        ' and fScaleX = (1071 - 809) / 2 = 131. Either branch yields a factor of
                        ' at most 1.
                        If ancho / bmpLiveView.Height < Alto / bmpLiveView.Width Then
                            'Ajustamos en altura
                            Escala = IIf(ancho / bmpLiveView.Height > 1, bmpLiveView.Height / ancho, ancho / bmpLiveView.Height)
                        Else
                            Escala = IIf(Alto / bmpLiveView.Width > 1, bmpLiveView.Width / Alto, Alto / bmpLiveView.Width)
                        End If

                        Ancho_Nuevo = Convert.ToInt32(bmpLiveView.Width * Escala)
                        Alto_nuevo = Convert.ToInt32(bmpLiveView.Height * Escala)


                    Else
                        Ancho_Nuevo = bmpLiveView.Width
                        Alto_nuevo = bmpLiveView.Height

                    End If
                    ' ** Scale values...
                    Dim fScaleX As Integer = Convert.ToInt32((Alto - Ancho_Nuevo) / 2)
                    Dim fScaleY As Integer = Convert.ToInt32((ancho - Alto_nuevo) / 2)

                    'For smoother sizing...
                    ' The frame is drawn into a bitmap of its own, which the window thread does not
                    ' paint until it is handed to Imagen below.
                    Dim bmpFrame As New Bitmap(Alto, ancho, Imaging.PixelFormat.Format24bppRgb)
                    Dim grHandle As Graphics = Graphics.FromImage(bmpFrame)
                    'Si he definido que se inviertan las imagenes, lo hago mediante un continue___
                    If cfg.InvertirImagenes Then
                        grHandle.RotateTransform(180) ' rotate by 180 degrees
                        ' After the 180-degree rotation the drawing would fall outside the bitmap,
                        ' so this translation moves it back into the Alto x ancho area.
                        grHandle.TranslateTransform(-Alto + 1, -ancho + 1)
                    End If
                    ' The black fill shows as bars around a frame that is smaller than the area.
                    grHandle.FillRectangle(New SolidBrush(Color.Black), 0, 0, Alto, ancho)

                    grHandle.DrawImage(bmpLiveView, fScaleX, fScaleY, Ancho_Nuevo, Alto_nuevo)

                    'It's probably good practice to dispose of these
                    grHandle.Dispose()
                    bmpLiveView.Dispose()
                    stmLiveView.Dispose()
                    ' Handed on the window thread; a frame that arrives after the stop is dropped.
                    Me.BeginInvoke(New MethodInvoker(Sub() If LiveViewRunning Then Imagen.Image = bmpFrame))

                Catch exStream As Exception
                Finally
                    ' Stream and image are released on every frame, including when decoding
                    ' throws, so each loop pass starts fresh. The pointer is the stream's own
                    ' memory and goes with it.
                    EDSDK.EdsRelease(stream)
                    EDSDK.EdsRelease(image)
                End Try
            End If
        Loop

    End Sub
    Private Sub btLiveView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLiveView.CheckedChanged
        ' The whole handler does nothing unless cfg.LiveViewModo is 1.
        If cfg.LiveViewModo = frmCompartido.LiveViewMode.Magnifier Then
            If btLiveView.Checked Then
                Dim res As UInteger = InicializaLV()
                ' The preview thread starts only when both property writes in InicializaLV end
                ' with result 0. Otherwise String44 is shown and the button stays checked.
                If res = 0 Then
                    D2XX_Unit_NET.Sleep(250)
                    LiveViewRunning = True
                    btLiveView.BackColor = Color.Red
                    Application.DoEvents()
                    PreviewOn()
                Else
                    MsgBox(RM.GetString("String44"))

                End If
            Else
                ' The camera property is restored before the preview thread is told to stop.
                FinalizaLV()
                LiveViewRunning = False
                btLiveView.BackColor = Color.FromKnownColor(KnownColor.Control)
                PreviewOff()
            End If
        End If

    End Sub


#End Region

End Class
