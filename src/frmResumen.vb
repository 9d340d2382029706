' Holds the controls of a Windows Forms window (two list views, a picture box, a track bar, check
' boxes, combo and numeric inputs) and the state fields that go with them. Most fields are Public
' or Friend, so code outside this declaration can read and set them directly. The constructor
' builds the controls through the designer call, and Dispose releases the designer's component
' container before the base form cleans up.
Imports System.ComponentModel
Imports System.Drawing.Imaging

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmResumen
    Inherits System.Windows.Forms.Form

    'Variables Form
    Friend WithEvents ListaApilados As System.Windows.Forms.ListView
    Friend WithEvents ListaFotos As System.Windows.Forms.ListView
    Friend WithEvents lbEnfocar As System.Windows.Forms.Label
    Friend WithEvents btEnfocar As System.Windows.Forms.CheckBox
    Friend WithEvents lbTituloEnfocar As System.Windows.Forms.Label
    Friend WithEvents edEnfocar As System.Windows.Forms.TextBox
    Friend WithEvents Enfocar As System.Windows.Forms.TrackBar
    Friend WithEvents Imagen As System.Windows.Forms.PictureBox
    Friend WithEvents lbAddFin As System.Windows.Forms.Label
    Friend WithEvents edAddFin As System.Windows.Forms.NumericUpDown
    Friend WithEvents btAddFotos As System.Windows.Forms.Button
    Friend WithEvents btRecortarAntes As System.Windows.Forms.CheckBox
    Friend WithEvents btPrevisualizarRecorte As System.Windows.Forms.CheckBox
    Friend WithEvents btAccionRecortar As System.Windows.Forms.Button
    Friend WithEvents btRecortar As System.Windows.Forms.CheckBox
    Friend WithEvents lbRecortar As System.Windows.Forms.Label
    Friend WithEvents RectangleShape10 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents rbApiladoZerene As System.Windows.Forms.CheckBox
    Friend WithEvents rbApiladoHelicon As System.Windows.Forms.CheckBox
    Friend WithEvents rbApiladoCombineZP As System.Windows.Forms.CheckBox
    Friend WithEvents edTamSalida As System.Windows.Forms.ComboBox
    Friend WithEvents lbTamSalida As System.Windows.Forms.Label
    Friend WithEvents btSubStackZerene As System.Windows.Forms.CheckBox
    Friend WithEvents btSubStackHelicon As System.Windows.Forms.CheckBox
    Friend WithEvents btSubStackCombineZP As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Public nomFotoActual As String

    ''' <summary>
    ''' Both bounds start at 1, so an untouched range spans exactly one number.
    ''' </summary>
    Dim numImagenIni As Integer = 1
    Dim numImagenFin As Integer = 1

    Public strDesplazamiento As String = ""
    Public strDesplazamientoTotal As String = ""
    ''' <summary>
    ''' This counter starts at 0, while the three suffix counters below start at 1.
    ''' </summary>
    Public numApilado As Integer = 0
    Public sufijoApiladoHelicon As Integer = 1
    Public sufijoApiladoCombineZP As Integer = 1
    Public sufijoApiladoZerene As Integer = 1
    ''' <summary>
    ''' A Visual Basic Collection is 1-based, so its first item is read with index 1, not 0.
    ''' </summary>
    Public colApilados As New Collection
    Public RM As Resources.ResourceManager
    Public mCancelar As Boolean = False

    'Para redimensionamiento de la imagen
    Private Mover As Boolean
    Public X As Integer = 0
    Public Y As Integer = 0
    Public Ancho As Integer = 0
    Public Alto As Integer = 0
    Dim Factor As Double = 0.75
    Public AnchoVisual As Integer = 0
    Public AltoVisual As Integer = 0
    Public RealizarRecorte As Boolean = False
    Public VisualizaRecorte As Boolean = False
    Public Procesando As Boolean = False
    Public bAplicarFiltros As Boolean = False
    Public SubStack As Boolean = False
    Public ListaApiladosMouseUp As Boolean = False

    Dim bm As Bitmap
    Dim bmData As BitmapData
    Dim Red, Green, Blue As Integer
    Dim RectPuntoRecorte As Point
    ''' <summary>
    ''' Assigning Nothing to a Structure gives its default value, so both rectangles start as an
    ''' all-zero Rectangle, equal to Rectangle.Empty.
    ''' </summary>
    Public RectRecorte As Rectangle = Nothing
    Public RectRecorteAntes As Rectangle = Nothing

    ''' <summary>
    ''' An alpha of 100 out of 255 makes this white brush about 39% opaque, so painting with it
    ''' lightens the area underneath while leaving it visible.
    ''' </summary>
    Private selectionBrush As Brush = New SolidBrush(Color.FromArgb(100, 255, 255, 255))

    ''' <summary>
    ''' The path is absolute and fixed, not built from the application or user folder.
    ''' </summary>
    Public ficheroLog As String = "C:\" & "Macrophotography.txt"

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Overloads Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even when disposing the components throws. When
        ' disposing is False, as from a finalizer, the managed components are left untouched.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer


#End Region


End Class
