Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Threading

'----------------------------------------
' Macro Controlador
'----------------------------------------

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form
    Implements Observer

    ''' <summary>
    ''' In VB the field initializers of this class, including the helper forms created below, run
    ''' before this call. So they exist before any control on this form does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' These delegates are kept in instance fields so they stay referenced for the form's lifetime.
    ''' If they are handed to the EDSDK as native callbacks, a delegate with no managed reference
    ''' can be garbage collected while the SDK still calls it.
    ''' </summary>
    Public inPropertyEventHandler As EDSDKTypes.EdsPropertyEventHandler = New EDSDKTypes.EdsPropertyEventHandler(AddressOf CameraEventListener.handlePropertyEvent)
    Public inObjectEventHandler As EDSDKTypes.EdsObjectEventHandler = New EDSDKTypes.EdsObjectEventHandler(AddressOf CameraEventListener.handleObjectEvent)
    Public inStateEventHandler As EDSDKTypes.EdsStateEventHandler = New EDSDKTypes.EdsStateEventHandler(AddressOf CameraEventListener.handleStateEvent)

    ''' <summary>
    ''' Shared, so every frmPrincipal instance and any shared code use the same camera controller
    ''' and model.
    ''' </summary>
    Public Shared controller As CameraController
    Public Shared model As CameraModel

    ''' <summary>
    ''' Set to request that pending work stop. It is only a flag, so running loops must check it to
    ''' stop.
    ''' </summary>
    Private mCancelar As Boolean = False            ' Indica si debe cancelar las tareas pendientes
    Private mPaso As Double                         ' Agrupamos todos los paso del motor
    Private mIndice As Integer


    ' Variables que almacenarán posiciones físicas del eje expresadas en milímetros
    '-------------------------------------------------------------------------------
    Private dbPosIni As Double = 0.0                ' actúa como origen del eje (posición a 0 mm)
    Private dbPosFin As Double = 0.0                ' almacena la posición final actual
    Private dbPosAnt As Double = 0.0                ' almacena la posición física anterior (para evitar un retroceso al empezar tras configurar un desplazamiento total) 

    ' Variables que almacenarán la posición de la barra deslizante del eje (expresadas en px de la pantalla)
    '------------------------------------------------------------------------------------------------------
    Private velocidad As Integer                    ' indica la velocidad con que se avanza en la barra al realizar avance o apilar
    Private contadorVelocidad As Integer            ' cuenta los tramos que se desplaza la barra (incrementando el tiempo)
    Private tiempoVelocidad As Integer              ' almacena la progresión del sumatorio del valor de avance
    '------------------------------------------------------------------------------------------------------

    ' Variables que almacenarán el número de pasos expresado en las instancias de los dispositivos generadores (enteros)
    '--------------------------------------------------------------------------------------------------------------------
    Private UP01Ant As Integer = 0                  ' Puntos anteriores de las instancias para controlar posibles reposiciones
    ''' <summary>
    ''' There is one Ant, Ini and Fin field for each NumericUpDown from UP01 to UP500. A new step
    ''' control needs a matching field in all three groups.
    ''' </summary>
    Private UP05Ant As Integer = 0
    Private UP10Ant As Integer = 0
    Private UP20Ant As Integer = 0
    Private UP50Ant As Integer = 0
    Private UP100Ant As Integer = 0
    Private UP200Ant As Integer = 0
    Private UP500Ant As Integer = 0

    Private UP01Ini As Integer = 0                  ' Puntos iniciales de las instancias
    Private UP05Ini As Integer = 0
    Private UP10Ini As Integer = 0
    Private UP20Ini As Integer = 0
    Private UP50Ini As Integer = 0
    Private UP100Ini As Integer = 0
    Private UP200Ini As Integer = 0
    Private UP500Ini As Integer = 0

    Private UP01Fin As Integer = 0                  ' Puntos finales de las instancias
    Private UP05Fin As Integer = 0
    Private UP10Fin As Integer = 0
    Private UP20Fin As Integer = 0
    Private UP50Fin As Integer = 0
    Private UP100Fin As Integer = 0
    Private UP200Fin As Integer = 0
    Private UP500Fin As Integer = 0

    ''' <summary>
    ''' Blocks a second stacking run from starting while one is already in progress.
    ''' </summary>
    Private Busy As Boolean = False                 ' Gestiona el acceso a la rutina de APILADO (ya se está ejecutando)
    Private Salir As Boolean = False                ' Cuando solicita FINALIZAR limpia posibles acciones

    ''' <summary>
    ''' Also 1 and 2, so a zero direction value is neither forward nor backward.
    ''' </summary>
    Public Const movAvanza As Integer = 1           ' Avanza el motor
    Public Const movRetrocede As Integer = 2        ' Retrocede el motor

    ''' <summary>
    ''' The values start at 1, so an Integer left at its default of 0 matches neither OK nor NOTOK.
    ''' </summary>
    Public Const OK As Integer = 1                  ' Acción realizada correctamente
    Public Const NOTOK As Integer = 2               ' Acción realizada con errores

    ''' <summary>
    ''' Fixed absolute path, so every run and every instance writes to the same single log file.
    ''' </summary>
    Public Const ficheroLog As String = "C:\Macrophotography.txt"   ' Fichero de log

    ''' <summary>
    ''' These forms are built once with the main form and reused, so values set on them persist
    ''' between openings.
    ''' </summary>
    Public frmCfg As frmConfiguracion = New frmConfiguracion
    Public frmRsm As frmResumen = New frmResumen
    Public frmLic As frmLicencia = New frmLicencia
    ''' <summary>
    ''' One separate frmSubApilado instance per stacking program, so the Helicon, CombineZP and
    ''' Zerene sub-stack settings are kept apart.
    ''' </summary>
    Public frmSubApiladoHelicon As frmSubApilado = New frmSubApilado
    Public frmSubApiladoCombineZP As frmSubApilado = New frmSubApilado
    Public frmSubApiladoZerene As frmSubApilado = New frmSubApilado

    ''' <summary>
    ''' The base name must match the default namespace plus the .resx name. If either is renamed,
    ''' lookups fail only at run time with MissingManifestResourceException.
    ''' </summary>
    Public RM As System.Resources.ResourceManager = New System.Resources.ResourceManager("Macrofotografia.StringResources", System.Reflection.Assembly.GetExecutingAssembly)

    Public Estado As Integer = 0

    Dim err As Integer = 0

    ' Parámetros para el control de la cámara

    Dim cameraList As IntPtr = Nothing
    ''' <summary>
    ''' An IntPtr set to Nothing equals IntPtr.Zero, which stands here for no list or camera handle
    ''' obtained yet.
    ''' </summary>
    Dim camera As IntPtr = Nothing
    Dim count As Integer = 0
    Dim isSDKLoaded As Boolean = False
    Dim USBOpen As Boolean = False
    Dim propObj As CameraProperty = New CameraProperty
 
    Public numImagenIni As Integer = 1
    Public numImagenFin As Integer = 1

    ''' <summary>
    ''' Shared like controller and model, so these can be read and written without a reference to
    ''' the form instance.
    ''' </summary>
    Public Shared bFotoPrevia As Boolean
    Public Shared numFotoPrevia As Integer

    Public nomFotoActual As String

    Public CamaraConectada As Boolean = False
    Public LiveViewRunning As Boolean = False

    ''' <summary>
    ''' Controls created on the UI thread must not be touched directly from this thread. Updates to
    ''' them have to go through Invoke or BeginInvoke.
    ''' </summary>
    Private LVThread As Thread

    Public VisualizaRecorte As Boolean = False
    Public RealizarRecorte As Boolean = False
    Public SubStack As Boolean = False

    Private RectPuntoRecorte As Point
    ''' <summary>
    ''' Rectangle is a value type, so Nothing gives Rectangle.Empty with all four values zero, not a
    ''' null reference.
    ''' </summary>
    Public RectRecorte As Rectangle = Nothing
    ''' <summary>
    ''' Alpha &amp;H64 is 100 of 255, so the selection is drawn in white at about 39% opacity and
    ''' the image stays visible underneath.
    ''' </summary>
    Private selectionBrush As Brush = New SolidBrush(Color.FromArgb(&H64, 255, 255, 255))

    Public fichUltimoApilado As String

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is Nothing when the designer added no components, so it is checked before
            ' Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' The licence dialog is reused, never closed for good, and owns the message boxes shown
            ' over it; disposed here, it lets them go before the finalizers run at exit.
            If disposing Then frmLic.Dispose()
        Finally
            ' Placed in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents InfoTextBox As TextBox
    Friend WithEvents ExposureCompCmb As ComboBox
    Friend WithEvents lnCompensacionExposicion As Label
    Friend WithEvents MeteringModeCmb As ComboBox
    Friend WithEvents lbModoMedicion As Label
    Friend WithEvents TvCmb As ComboBox
    Friend WithEvents AvCmb As ComboBox
    Friend WithEvents ISOSpeedCmb As ComboBox
    Friend WithEvents lbTv As Label
    Friend WithEvents lbAv As Label
    Friend WithEvents lbISO As Label
    Friend WithEvents lbModoAE As Label
    Friend WithEvents TakeBtn As Button
    Friend WithEvents lbCamara As Label
    Friend WithEvents lbTituloCamara As Label
    Friend WithEvents RectangleShape4 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents lbEstado As Label
    Friend WithEvents btConectarCamara As Button
    Friend WithEvents ImagenOriginal As PictureBox
    Friend WithEvents Balance As ComboBox
    Friend WithEvents lbBalanceBlancos As Label
    Friend WithEvents Temperatura As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btLiveView As CheckBox
    Friend WithEvents RectangleShape5 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents lbApilado As Label
    Friend WithEvents btApilado As CheckBox
    Friend WithEvents Imagen As PictureBox
    Friend WithEvents verAddFotografias As GroupBox
    Friend WithEvents lbAddTotal As Label
    Friend WithEvents edFotogramas As NumericUpDown
    Friend WithEvents btFoto As Button
    Friend WithEvents btRecortar As CheckBox
    Friend WithEvents rbApiladoHelicon As CheckBox
    Friend WithEvents rbApiladoCombineZP As CheckBox
    Friend WithEvents rbApiladoZerene As CheckBox
    Friend WithEvents btSubStackHelicon As CheckBox
    Friend WithEvents btSubStackCombineZP As CheckBox
    Friend WithEvents btSubStackZerene As CheckBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
