' Stand-in for Microsoft.VisualBasic.PowerPacks (the Visual Basic Power Packs shapes), which is
' not available here. Only what the forms use: a ShapeContainer control that lies behind the
' other controls and draws its rectangles and ovals, so the frames and the motor lights show.
Imports System.ComponentModel

Namespace Global.Microsoft.VisualBasic.PowerPacks

    ''' <summary>
    ''' Draws rectangles and ovals on a double-buffered control. Shapes added through AddRange get
    ''' the container as Parent, and any change to a shape's properties invalidates that container.
    ''' OnPaint then draws each visible shape in collection order, filling it first and drawing its
    ''' border second. FillStyle here has only Transparent and Solid, while the library's enum also
    ''' offers hatch patterns.
    ''' </summary>
    Public Enum FillStyle
        Transparent = 0
        Solid = 1
    End Enum

    Public Class ShapeContainer
        Inherits Control

        Public ReadOnly Shapes As New ShapeCollection(Me)

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each forma As Shape In Shapes
                If forma.Visible Then forma.Dibujar(e.Graphics)
            Next
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)

        Private ReadOnly contenedor As ShapeContainer

        Public Sub New(ByVal contenedor As ShapeContainer)
            Me.contenedor = contenedor
        End Sub

        Public Sub AddRange(ByVal formas As Shape())
            For Each forma As Shape In formas
                forma.Parent = contenedor
                Add(forma)
            Next
            contenedor.Invalidate()
        End Sub
    End Class

    Public MustInherit Class Shape
        Inherits Component

        Private mLocation As Point
        Private mSize As New Size(75, 23)
        Private mVisible As Boolean = True
        Private mBorderColor As Color = SystemColors.WindowText
        Private mFillColor As Color = Color.Transparent
        Private mFillStyle As FillStyle = FillStyle.Transparent

        Public Property Name As String
        Public Property Parent As ShapeContainer

        Public Property Location As Point
            Get
                Return mLocation
            End Get
            Set(ByVal value As Point)
                mLocation = value : Repintar()
            End Set
        End Property

        Public Property Size As Size
            Get
                Return mSize
            End Get
            Set(ByVal value As Size)
                mSize = value : Repintar()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value : Repintar()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return mBorderColor
            End Get
            Set(ByVal value As Color)
                mBorderColor = value : Repintar()
            End Set
        End Property

        Public Property FillColor As Color
            Get
                Return mFillColor
            End Get
            Set(ByVal value As Color)
                mFillColor = value : Repintar()
            End Set
        End Property

        Public Property FillStyle As FillStyle
            Get
                Return mFillStyle
            End Get
            Set(ByVal value As FillStyle)
                mFillStyle = value : Repintar()
            End Set
        End Property

        Public Sub Show()
            Visible = True
        End Sub

        Public Sub Hide()
            Visible = False
        End Sub

        Public Sub Refresh()
            If Parent IsNot Nothing Then Parent.Refresh()
        End Sub

        Private Sub Repintar()
            If Parent IsNot Nothing Then Parent.Invalidate()
        End Sub

        Friend Sub Dibujar(ByVal g As Graphics)
            Dim zona As New Rectangle(mLocation, New Size(mSize.Width - 1, mSize.Height - 1))
            If mFillStyle = FillStyle.Solid Then
                Using pincel As New SolidBrush(mFillColor)
                    Rellenar(g, pincel, zona)
                End Using
            End If
            Using lapiz As New Pen(mBorderColor)
                Bordear(g, lapiz, zona)
            End Using
        End Sub

        Protected MustOverride Sub Rellenar(ByVal g As Graphics, ByVal pincel As Brush, ByVal zona As Rectangle)
        Protected MustOverride Sub Bordear(ByVal g As Graphics, ByVal lapiz As Pen, ByVal zona As Rectangle)
    End Class

    Public Class RectangleShape
        Inherits Shape

        Protected Overrides Sub Rellenar(ByVal g As Graphics, ByVal pincel As Brush, ByVal zona As Rectangle)
            g.FillRectangle(pincel, zona)
        End Sub

        Protected Overrides Sub Bordear(ByVal g As Graphics, ByVal lapiz As Pen, ByVal zona As Rectangle)
            g.DrawRectangle(lapiz, zona)
        End Sub
    End Class

    Public Class OvalShape
        Inherits Shape

        Protected Overrides Sub Rellenar(ByVal g As Graphics, ByVal pincel As Brush, ByVal zona As Rectangle)
            g.FillEllipse(pincel, zona)
        End Sub

        Protected Overrides Sub Bordear(ByVal g As Graphics, ByVal lapiz As Pen, ByVal zona As Rectangle)
            g.DrawEllipse(lapiz, zona)
        End Sub
    End Class

End Namespace
