Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Top and left edges use the lighter shade and bottom and right the darker one, which gives
''' the raised look.
''' </summary>
<ToolboxBitmap(GetType(Panel))> _
Public Class i68BevelBox
	Inherits System.Windows.Forms.Panel

#Region " Private fields "

	Dim colorLight As Color
	Dim colorDark As Color

#End Region

#Region " Public Properties "
	Public Property BorderColor() As Color
		Get
			Return _BorderColor
		End Get
		Set(ByVal Value As Color)
			_BorderColor = value
			colorLight = ControlPaint.Light(Value, 0.55)
			colorDark = ControlPaint.Dark(Value, 0.1)
			If Me.DesignMode Then 'TO HANDLE Design Time Changes
				Me.Invalidate()
			End If
		End Set
	End Property
	Public Property BorderSize() As Single
		Get
			Return _BorderSize
		End Get
		Set(ByVal Value As Single)
			_BorderSize = Value
			' Sizes above 10 fall back to 2, so 12 gives 2 while 10 is kept.
			If _BorderSize > 10 Then _BorderSize = 2
			If Me.DesignMode Then 'TO HANDLE Design Time Changes
				Me.Invalidate()
			End If
		End Set
	End Property
	Public Overridable Property BorderStyle() As ButtonBorderStyle
		Get
			Return _BorderStyle
		End Get
		Set(ByVal Value As ButtonBorderStyle)
			' This setter repaints at run time too, while BorderColor and BorderSize only
			' invalidate in design mode and otherwise show on the next repaint.
			_BorderStyle = Value
			Invalidate() 'Cause the control to repaint
		End Set
	End Property
#End Region

	Private _BorderSize As Single
	Private _BorderColor As Color
	Private _BorderStyle As ButtonBorderStyle


#Region "Costruzione, PaintingEvents, Draws"
	''' <summary>
	'''    Initializes and creates an Instance the 
	'''    needed GDI objects SurfaceBrushObject, PaintEventArgs, Graphic,
	'''    Font and color
	''' </summary>
	''' <remarks>Init GDI and create an instance of Object inhibited to pain</remarks>
	Public Sub New()
		' Styles must be set before CustomizeLayout, because a transparent BackColor is
		' accepted only once SupportsTransparentBackColor is on.
		SetDefaultControlStyles() 'Set the ControlStyle
		CustomizeLayout() 'Init Layout
	End Sub
	''' <summary>
	'''   Overide the OnPaintBackground event
	'''   to paint the background of the control. 
	'''   Calls Draw3DBorder() 
	''' </summary>
	''' <param name="e"></param>
	''' <remarks>Init Event Paints</remarks>
	Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
		MyBase.OnPaintBackground(e) 'Call Conrol's OnPaint
		Draw3DBorder() 'Draw Border
	End Sub

	''' <summary>
	''' initializes the style of the control
	''' </summary>
	''' <remarks>Init Standard Controll</remarks>
	Private Sub SetDefaultControlStyles()
		Me.SetStyle(ControlStyles.DoubleBuffer, False) ' A double buffer would cover what OnPaintBackground draws through the window handle
		Me.SetStyle(ControlStyles.AllPaintingInWmPaint, False)
		' ResizeRedraw repaints the whole control on resize, so the border follows the new
		' edges.
		Me.SetStyle(ControlStyles.ResizeRedraw, True)
		Me.SetStyle(ControlStyles.UserPaint, True)
		Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
	End Sub
	''' <summary>   
	'''   Initialize Customize Draw Properties:
	'''         BackColor
	'''         BorderStyle
	'''         BorderContol
	'''         BorderSize
	'''         LightColor
	'''         DarkStyle
	''' Setta il colore di FondoControlOnMouseEnterl e Sfondo Background in cui vivera' il controllo
	''' </summary>
	''' <remarks>TEST AUTONOME CONTROLLO</remarks>
	Private Sub CustomizeLayout()
		'' Init without Draw
		Me.SuspendLayout()
		BackColor = Color.Transparent                ' BackColor
		BorderStyle = ButtonBorderStyle.Solid        ' Set Button border to Solid
		BorderColor = Color.Black                    ' Set border to black
		BorderSize = 3                               ' Set border size to 3 pixels
		colorLight = ControlPaint.Light(BorderColor, 0.55)	' Set color light border
		colorDark = ControlPaint.Dark(BorderColor, 0.1)    ' set Dark style
		Me.ResumeLayout(False)
	End Sub
	''' <summary>
	'''   Draw Border og Control 
	''' </summary>
	''' <remarks></remarks>
	Protected Sub Draw3DBorder()
		Dim rectBorder As Rectangle = Me.ClientRectangle

		' A zero-sized client area is widened to one pixel, so the rectangle handed to
		' DrawBorder is never empty.
		If Me.ClientRectangle.Width = 0 Then rectBorder.Width += 1
		If Me.ClientRectangle.Height = 0 Then rectBorder.Height += 1

		' Drawing goes through a Graphics created from the window handle, not the one given to
		' the paint handler, so it must be disposed here.
		Dim MainGraphics As Graphics = Graphics.FromHwnd(Me.Handle) ' Get the Graphics object
		Dim pea As New PaintEventArgs(MainGraphics, rectBorder) '' l'EventArg giusto da Assegnare al Grahics 
		' Draw the border - If the Clipping Rectangle is 0 then the last 
		' parameter of DrawBorder is empty
		ControlPaint.DrawBorder(pea.Graphics, pea.ClipRectangle, _
		 colorLight, _
		 CType(BorderSize, Integer), _
		 BorderStyle, _
		 colorLight, _
		 CType(BorderSize, Integer), _
		 BorderStyle, _
		 colorDark, _
		 CType(BorderSize, Integer), _
		 BorderStyle, _
		 colorDark, _
		 CType(BorderSize, Integer), _
		 BorderStyle)
		MainGraphics.Dispose() ' Dispose Graphics object after used
		pea.Dispose() 'Dispose PaintEventArgs object
	End Sub
#End Region

End Class
