' A Panel that behaves as a bevel-style toggle button: each background paint draws a two-tone
' border straight onto its window handle, light on the left and top and dark on the right and
' bottom, then centres an optional caption. A click flips IsRaised, which halves the border width.
' An internal event handler then repaints at once, blocks the thread for 250 ms and clears
' IsRaised. When IsMouseActive is on, entering swaps BackColor to HoverColor and leaving restores
' it from _TempColor. The border shades are shared state, recomputed from each new colour before
' Draw3DBorder reads them.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Threading

<ToolboxBitmap(GetType(Panel))> _
Public Class i68BevelButton
	Inherits System.Windows.Forms.Panel

#Region " Costanti Private "

	Private Const ccDEFAULT_BORDERSIZE As Single = 5

#End Region

#Region " Private fields "

	Private colorLight As Color
	Private colorDark As Color
	Private sRaisedBorderSize As Single
	''' <summary>
	''' Last back colour that differed from HoverColor; OnMouseLeave restores BackColor from it.
	''' </summary>
	Public _TempColor As Color

#End Region

#Region " Public Properties "

	Public Overridable Property BackColor() As Color
		Get
			Return MyBase.BackColor
		End Get
		Set(ByVal value As Color)
			MyBase.BackColor = value
			' Keeps the saved colour from being overwritten by the hover colour; with BackColor
			' Control and HoverColor SkyBlue, a mouse enter sets SkyBlue but _TempColor stays
			' Control.
			If BackColor <> HoverColor Then
				_TempColor = Value
			End If
			If Me.IsMouseActive Then
				' With mouse tracking on, the border follows the back colour, so the bevel shades
				' are derived from it.
				Me.BorderColor = BackColor
			End If

			If Me.DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property
	
	<Category("Appearance"), _
	Description("The border color used to paint the control."), _
	DefaultValue(GetType(Color), "Control")> _
	Public Property BorderColor() As Color
		Get
			Return _BorderColor
		End Get
		Set(ByVal Value As Color)
			_BorderColor = value
			colorLight = ControlPaint.Light(Value, 0.4)
			colorDark = ControlPaint.Dark(Value, 0.1)
			If Me.DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	<Category("Appearance"), _
	Description("The dimension of the border."), _
	DefaultValue(4)> _
	Public Property BorderSize() As Single
		Get
			Return _BorderSize
		End Get
		Set(ByVal Value As Single)
			_BorderSize = Value
			' Sizes above 10 are reset to 2, not capped at 10; for example, 12 becomes 2.
			If _BorderSize > 10 Then _BorderSize = 2
			' The raised (pressed) width is half the size, floored: 5 gives 2.5, which becomes 2.
			sRaisedBorderSize = Int(_BorderSize / 2)
			If Me.DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	<Category("Appearance"), _
	Description("The style of the border."), _
	DefaultValue(ButtonBorderStyle.Solid)> _
	Public Overridable Property BorderStyle() As ButtonBorderStyle
		Get
			Return _BorderStyle
		End Get
		Set(ByVal Value As ButtonBorderStyle)
			_BorderStyle = Value
			If Me.DesignMode Then
				Invalidate() 'Cause the control to repaint
			End If
		End Set
	End Property

	<Category("Appearance"), _
	Description("The text of the button.")> _
	Public Property Caption() As String
		Get
			Return _Caption
		End Get
		Set(ByVal Value As String)
			_Caption = Value
			If Me.DesignMode Then
				Invalidate()
			End If
		End Set
	End Property

	<Category("Appearance"), _
	Description("The color used when mouse is over the control."), _
	DefaultValue(GetType(Color), "SkyBlue")> _
	Public Property HoverColor() As Color
		Get
			Return _HoverColor
		End Get
		Set(ByVal Value As Color)
			_HoverColor = Value
			If Me.DesignMode Then
				Invalidate()
			End If
		End Set
	End Property

	<Category("Layout"), _
	Description("Definisce se il controllo deve reagire o no al passaggio del mouse"), _
	DefaultValueAttribute(False)> _
	Public Property IsMouseActive() As Boolean
		Get
			Return _IsMouseActive
		End Get
		Set(ByVal value As Boolean)
			If value Then
				' BorderColor is synced to the current back colour before the flag is stored.
				BorderColor = BackColor
			End If
			_IsMouseActive = value
			If Me.DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	<Category("Layout"), _
	DefaultValueAttribute(False), _
	Description("Imposta lo stato 'premuto' del pulsante")> _
	Public Property IsRaised() As Boolean
		Get
			Return _IsRaised
		End Get
		Set(ByVal value As Boolean)
			_IsRaised = value
			' Unlike the other setters, this one invalidates at run time too, so a change of state
			' shows at once.
			Me.Invalidate()
		End Set
	End Property

#End Region

#Region " Private Properties "

	Private _BorderSize As Single
	Private _BorderColor As Color = System.Drawing.SystemColors.WindowFrame
	Private _BorderStyle As ButtonBorderStyle = System.Windows.Forms.ButtonBorderStyle.None

	Private _Caption As String
	Private _HoverColor As Color
	Private _IsRaised As Boolean
	Private _IsMouseActive As Boolean
	''' <summary>
	''' True while the pointer is inside the control; set by enter and leave and read by OnClick.
	''' </summary>
	Private IsMouseOn As Boolean

#End Region

#Region "Costruzione, PaintingEvents, Draws"

	''' <summary>
	'''    Initializes and creates an Instance the 
	'''    needed GDI objects SurfaceBrushObject, PaintEventArgs, Graphic,
	'''    Font and color
	''' </summary>
	''' <remarks>Init GDI and create an instance of Object inhibited to pain</remarks>
	Public Sub New()
		SetDefaultControlStyles()
		CustomizeLayout()
	End Sub
	''' <summary>
	'''   Overide the OnPaintBackground event
	'''   to paint the background of the control. 
	'''   Calls Draw3DBorder() and DrawString()
	''' </summary>
	''' <param name="e"></param>
	''' <remarks>Init Event Paints</remarks>
	Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
		MyBase.OnPaintBackground(e) 'Call Conrol's OnPaint
		Draw3DBorder()              'Draw Border
		' In VB a Nothing caption compares equal to the empty string, so an unset caption also
		' skips drawing.
		If Caption <> "" Then       ' Paint a testo
			DrawString()
		End If
	End Sub

#End Region

#Region "Gestione Classiche degli Eventi base del Bottone"

	Protected Overrides Sub OnClick(ByVal e As EventArgs)
		IsRaised = Not IsRaised
		MyBase.OnClick(e)
		' The handler runs synchronously, so by the next line the button has already been shown
		' pressed for 250 ms and IsRaised is False again.
		RaiseEvent RaisedTimerEnabled()
		If IsMouseActive And _
		 IsMouseOn Then
			' If the pointer is still over the button after the click, the hover colour is applied
			' again.
			BackColor = HoverColor
		End If

		'anche se ho fatto qualcosa che improvvisamente cambia 
		'lo stato del button, lo stato dell'invalidate è in off
		' quindi devo costringerlo a ridisegnarmi
		Me.Invalidate()
	End Sub

	Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
		If IsMouseActive Then
			BackColor = HoverColor
			colorLight = ControlPaint.Light(BackColor, 0.4)
			colorDark = ControlPaint.Dark(BackColor, 0.1)
			Me.Invalidate()
		End If
		IsMouseOn = True
		MyBase.OnMouseEnter(e)

	End Sub

	Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
		If IsMouseActive Then
			' Restores the colour saved by the BackColor setter and rebuilds the shades from it.
			BackColor = _TempColor
			colorLight = ControlPaint.Light(BackColor, 0.4)
			colorDark = ControlPaint.Dark(BackColor, 0.1)
			Me.Invalidate()
		End If
		IsMouseOn = False
		MyBase.OnMouseLeave(e)
	End Sub

#End Region

#Region "Gestione Eventi Esterni: in questo caso 'gestione del accención"

	Private Delegate Sub RaisedTimerEnabledEventHandler()
	''' <summary>
	''' Private event raised only from OnClick and handled only by HandleIsRaisedTime.
	''' </summary>
	Private Event RaisedTimerEnabled As RaisedTimerEnabledEventHandler

	Private Sub HandleIsRaisedTime() _
	  Handles Me.RaisedTimerEnabled
		' Refresh paints synchronously, so the thinner pressed border is on screen before the
		' sleep; Sleep then blocks this thread, and the released state is drawn through the
		' invalidate in the IsRaised setter.
		Me.Refresh()
		Thread.Sleep(250)
		IsRaised = False
	End Sub

#End Region

#Region "Costruttori, Draw, Painting"

	Private Sub SetDefaultControlStyles()
		Me.SetStyle(ControlStyles.DoubleBuffer, False) ' A double buffer would cover what OnPaintBackground draws through the window handle
		Me.SetStyle(ControlStyles.AllPaintingInWmPaint, False)
		' Redraws on resize, because the border is drawn along the edges of the client area.
		Me.SetStyle(ControlStyles.ResizeRedraw, True)
		Me.SetStyle(ControlStyles.UserPaint, True)
		Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
	End Sub

	Private Sub CustomizeLayout()
		Me.SuspendLayout()
		BorderStyle = ButtonBorderStyle.Solid
		' BorderColor and _TempColor both start from the inherited back colour, so the first mouse
		' leave restores that colour.
		BorderColor = BackColor
		_TempColor = BackColor
		' With the default of 5, the raised width becomes 2.
		BorderSize = ccDEFAULT_BORDERSIZE
		sRaisedBorderSize = Int(BorderSize / 2)
		HoverColor = Color.SkyBlue
		IsRaised = False

		colorLight = ControlPaint.Light(BorderColor, 0.4)
		colorDark = ControlPaint.Dark(BorderColor, 0.1)
		Me.ResumeLayout(False)
	End Sub

	Protected Sub Draw3DBorder()
		Dim rectBorder As Rectangle = Me.ClientRectangle

		' A zero-width or zero-height client area is widened to 1 so DrawBorder still gets a
		' usable rectangle.
		If Me.ClientRectangle.Width = 0 Then rectBorder.Width += 1
		If Me.ClientRectangle.Height = 0 Then rectBorder.Height += 1

		' The drawing goes to a Graphics taken from the handle rather than the paint arguments, so
		' it is not limited to the paint clip region.
		Dim MainGraphics As Graphics = Graphics.FromHwnd(Me.Handle) ' Get the Graphics object
		Dim pea As New PaintEventArgs(MainGraphics, rectBorder)

		' Unpressed uses the full BorderSize on all four sides; pressed uses the halved width.
		If Not IsRaised Then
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
		Else
			ControlPaint.DrawBorder(pea.Graphics, pea.ClipRectangle, _
			  colorLight, _
			  CType(sRaisedBorderSize, Integer), _
			  BorderStyle, _
			  colorLight, _
			  CType(sRaisedBorderSize, Integer), _
			  BorderStyle, _
			  colorDark, _
			  CType(sRaisedBorderSize, Integer), _
			  BorderStyle, _
			  colorDark, _
			  CType(sRaisedBorderSize, Integer), _
			  BorderStyle)
		End If
		MainGraphics.Dispose() ' Dispose Graphics object after used
		pea.Dispose()

	End Sub

	Protected Sub DrawString()
		Dim MainGraphics As Graphics = Graphics.FromHwnd(Me.Handle) ' Get the Graphics object
		Dim cpSize As SizeF                      'Size of the caption
		Dim x, y As Integer
		Dim csb As SolidBrush

		cpSize = MainGraphics.MeasureString(Caption, Font)
		' Centres the text: a width of 100 and text 40 wide give (100 - 40) \ 2 = 30. Text wider
		' than the control gives a negative offset, for example (30 - 40) \ 2 = -5, so both ends
		' are cut off.
		x = (CLng(Width - cpSize.Width) \ 2)
		y = (CLng(Height - cpSize.Height) \ 2)
		csb = New SolidBrush(ForeColor)
		MainGraphics.DrawString(Caption, Font, csb, x, y)
		csb.Dispose()
		MainGraphics.Dispose()
	End Sub

#End Region


End Class
