''' <summary>
''' Draws a label's text itself, with a fading drop shadow and an optional colour change while the
''' mouse hovers over it. The TextAlign setter turns the alignment into a shared StringFormat, and
''' the mouse and ForeColor handlers switch the colour used for the text. OnPaint reads those
''' fields, draws the shadow copies at growing offsets, then draws the text on top. Resize sizes the
''' control to fit its text plus room for the shadow, then fixes that size.
''' </summary>
Public Class i68Label
    Inherits Label
    Private _TextAlign As ContentAlignment = ContentAlignment.TopLeft
    ''' <summary>
    ''' Starts as Near/Near, which matches the TopLeft default, and is reused by every DrawString
    ''' call in OnPaint.
    ''' </summary>
    Private _TextAlignFormat As New StringFormat
    ''' <summary>
    ''' Colour of the text while enabled: ForeColor normally, HoverColor while hovered and
    ''' IsMouseActive is set.
    ''' </summary>
    Private _DrawingColor As Color = ForeColor
    Private _HoverColor As Color
    Private _IsMouseActive As Boolean
    Private _ShadowColor As Color
    Private _ShadowOffsetsXY As Point

    ''' <summary>
    ''' Passes straight through to the base class; the attribute only hides it from debugger
    ''' variable windows.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Overloads Overrides Property AutoSize() As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(ByVal value As Boolean)
            MyBase.AutoSize = value
        End Set
    End Property

    Public Property HoverColor() As Color
        Get
            Return _HoverColor
        End Get
        Set(ByVal value As Color)
            _HoverColor = value
            ' Outside design mode the new value shows only at the next repaint, as with the other
            ' three plain properties.
            If DesignMode Then Invalidate()
        End Set
    End Property

    Public Property IsMouseActive() As Boolean
        Get
            Return _IsMouseActive
        End Get
        Set(ByVal value As Boolean)
            _IsMouseActive = value
            If DesignMode Then Invalidate()
        End Set
    End Property

    Public Property ShadowColor() As Color
        Get
            Return _ShadowColor
        End Get
        Set(ByVal value As Color)
            _ShadowColor = value
            If DesignMode Then Invalidate()
        End Set
    End Property

    Public Property ShadowOffsets() As Point
        Get
            Return _ShadowOffsetsXY
        End Get
        Set(ByVal value As Point)
            _ShadowOffsetsXY = value
            If DesignMode Then Invalidate()
        End Set
    End Property

    Public Overrides Property TextAlign() As ContentAlignment
        Get
            Return _TextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            _TextAlign = value
            ' Mono's Label constructor sets TextAlign before the field initialisers have run.
            If _TextAlignFormat Is Nothing Then _TextAlignFormat = New StringFormat
            ' Alignment is horizontal and LineAlignment vertical. Top, Middle and Bottom map to
            ' Near, Center and Far, and Left, Center and Right likewise.
            Select Case _TextAlign
                Case ContentAlignment.TopLeft
                    _TextAlignFormat.Alignment = StringAlignment.Near
                    _TextAlignFormat.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopCenter
                    _TextAlignFormat.Alignment = StringAlignment.Center
                    _TextAlignFormat.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopRight
                    _TextAlignFormat.Alignment = StringAlignment.Far
                    _TextAlignFormat.LineAlignment = StringAlignment.Near

                Case ContentAlignment.MiddleLeft
                    _TextAlignFormat.Alignment = StringAlignment.Near
                    _TextAlignFormat.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleCenter
                    _TextAlignFormat.Alignment = StringAlignment.Center
                    _TextAlignFormat.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleRight
                    _TextAlignFormat.Alignment = StringAlignment.Far
                    _TextAlignFormat.LineAlignment = StringAlignment.Center

                Case ContentAlignment.BottomLeft
                    _TextAlignFormat.Alignment = StringAlignment.Near
                    _TextAlignFormat.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomCenter
                    _TextAlignFormat.Alignment = StringAlignment.Center
                    _TextAlignFormat.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomRight
                    _TextAlignFormat.Alignment = StringAlignment.Far
                    _TextAlignFormat.LineAlignment = StringAlignment.Far
            End Select
            ' Unlike the other setters, this one repaints at run time too.
            Invalidate()
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        IsMouseActive = True
        ShadowColor = ForeColor
        ShadowOffsets = New Point(2, 2)
        ' The background starts as ForeColor darkened by a tenth, and the shadow starts in
        ' ForeColor.
        BackColor = ControlPaint.Dark(ForeColor, 0.1F)
    End Sub

    Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
        MyBase.OnForeColorChanged(e)
        ' A ForeColor change while hovered replaces the hover colour until the next hover event.
        _DrawingColor = ForeColor
    End Sub

    Protected Overrides Sub OnMouseHover(ByVal e As EventArgs)
        MyBase.OnMouseHover(e)
        If _IsMouseActive Then
            _DrawingColor = _HoverColor
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        If _IsMouseActive Then
            _DrawingColor = ForeColor
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        Dim clr, shcolor As Color
        ' A disabled label ignores the hover and shadow colours and uses fixed greys.
        If Enabled = True Then
            clr = _DrawingColor
            shcolor = _ShadowColor
        Else
            clr = Color.LightGray
            shcolor = Color.DarkGray
        End If

        Dim rct As RectangleF = ClientRectangle
        ' If both offsets are zero or negative, the loop runs no passes and draws no shadow, so
        ' the division below never sees zero. With (-2, 3) it shifts by (-2/3, 1) each pass.
        Dim maxOffset As Integer = Math.Max(_ShadowOffsetsXY.X, _ShadowOffsetsXY.Y)
        For i As Integer = 1 To maxOffset
            rct.Offset(_ShadowOffsetsXY.X / maxOffset, _ShadowOffsetsXY.Y / maxOffset)
            ' With offsets (2, 2), maxOffset is 2 and each pass shifts the rectangle by (1,
            ' 1). Alpha is 50 on the first pass and 0 on the second, so the shadow fades out
            ' as it moves away from the text. With (2, 3) each pass shifts by (2/3, 1), so the
            ' last pass lies at the offsets.
            Using shadowBrush As New SolidBrush(Color.FromArgb(CInt(100 - (100 * i / maxOffset)), shcolor))
                pe.Graphics.DrawString(Text, Font, shadowBrush, rct, _TextAlignFormat)
            End Using
        Next
        Using textBrush As New SolidBrush(clr)
            ' The base OnPaint is not called, so only this method draws text. The real text goes
            ' on the unshifted rectangle, over the shadow.
            pe.Graphics.DrawString(Text, Font, textBrush, ClientRectangle, _TextAlignFormat)
        End Using
    End Sub


    Public Sub Resize()
        ' Turning AutoSize on lets the base Label size itself to its text. The code reads that
        ' size, then turns AutoSize off so the widened size sticks.
        AutoSize = True
        Dim S As Size = Me.Size
        ' The width grows by ten times the X shadow offset, so offsets (2, 2) add 20 pixels. The
        ' height grows by one.
        S.Width = Me.Size.Width + (ShadowOffsets.X * 10)
        S.Height = Me.Size.Height + 1
        AutoSize = False
        Me.Size = S
        Me.Refresh()
    End Sub
End Class
