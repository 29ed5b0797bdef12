' Builds a borderless, always-on-top message dialog whose buttons, input boxes and colour scheme
' depend on a DialogStyle value. Each constructor runs InitialiseComponents inside a
' SuspendLayout/ResumeLayout pair. That method places every control as a fixed fraction of a 390
' by 220 form, picks a base colour from the style and adds only the controls that style uses;
' CustomizeLayout then sets the border defaults. The click handlers store a DialogResult on this
' class and close the form. Painting fills the client area with a diagonal gradient between light
' and dark shades of the base colour, then draws a two-tone border over it.
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Class i68MsgBox
#Region "Initialization Region"

#Region "Declarations"

    ''' <summary>
    ''' Width of every border side, passed to ControlPaint.DrawBorder on each paint; set to 8 by
    ''' CustomizeLayout.
    ''' </summary>
    Private _BorderSize As Single
    Private _BorderStyle As ButtonBorderStyle
    Private _DialogResult As DialogResult

#End Region

#Region "Dialog Style Enumeration"

    ''' <summary>
    ''' Style used by the two-argument title/message constructor; the other constructors pass their
    ''' own style straight to InitialiseComponents.
    ''' </summary>
    Private _DialogMode As DialogStyle = DialogStyle.Information

    Public Enum DialogStyle
        Information
        Alert
        Exception
        BlockingError
        QuestionYN
        ConflictYN
        ExceptionYN
        QuestionYNC
        ConflictYNC
        ExceptionYNC
        GenericInput
        RangeInput
    End Enum

#End Region
#End Region

#Region "Public Methods"

#Region "New Methods"

    ''' <summary>
    ''' All constructors follow the same order: controls and colours first, then border defaults,
    ''' with layout suspended so the many size and position changes are applied in one pass.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal message As String)
        MyBase.New()

        SuspendLayout()
        InitialiseComponents(_DialogMode, title, message)
        CustomizeLayout()
        ResumeLayout()
    End Sub

    Public Sub New(ByVal style As DialogStyle, ByVal title As String, ByVal message As String)
        MyBase.New()

        SuspendLayout()
        InitialiseComponents(style, title, message)
        CustomizeLayout()
        ResumeLayout()
    End Sub

    ''' <summary>
    ''' The title falls back to Application.ProductName when only a style and message are given.
    ''' </summary>
    Public Sub New(ByVal style As DialogStyle, ByVal message As String)
        MyBase.New()

        SuspendLayout()
        InitialiseComponents(style, Application.ProductName, message)
        CustomizeLayout()
        ResumeLayout()
    End Sub

#End Region

#Region "Close Methods"

    ''' <summary>
    ''' Each button handler stores its result in this class's DialogResult property before closing,
    ''' so callers read the answer from that property after the form has closed.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles OkButton.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close(DialogResult)
    End Sub

    Private Sub YesButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles YesButton.Click
        DialogResult = Windows.Forms.DialogResult.Yes
        Close(DialogResult)
    End Sub

    Private Sub NoButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles NoButton.Click
        DialogResult = Windows.Forms.DialogResult.No
        Close(DialogResult)
    End Sub

    Private Sub NullButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles NullButton.Click
        ' The Cancel button (NullButton) maps to DialogResult.Cancel for both the three-button and
        ' input styles.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close(DialogResult)
    End Sub

    Public Shadows Sub Close(ByVal dialogresult As DialogResult)
        MyBase.Close()
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Setting this only stores the value and repaints in the designer; the controls and colours
    ''' were fixed by the constructor and are not rebuilt.
    ''' </summary>
    Public Property DialogMode() As Integer
        Set(ByVal value As Integer)
            _DialogMode = value

            If DesignMode Then
                Invalidate()
            End If
        End Set
        Get
            Return _DialogMode
        End Get
    End Property

    Public Property BorderSize() As Single
        Get
            Return _BorderSize
        End Get
        Set(ByVal value As Single)
            _BorderSize = value
            ' Values above 10 are replaced with 2, so for example 12 becomes 2 while 10 stays 10;
            ' values of 10 or less, including negatives, are kept unchanged.
            If _BorderSize > 10 Then
                _BorderSize = 2
            End If

            If DesignMode Then
                Invalidate()
            End If
        End Set
    End Property

    Public Overridable Property BorderStyle() As ButtonBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal value As ButtonBorderStyle)
            _BorderStyle = value
            If DesignMode Then
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shadows Form.DialogResult with a plain backing field that only the click handlers and
    ''' callers set.
    ''' </summary>
    Public Overridable Shadows Property DialogResult() As DialogResult
        Get
            Return _DialogResult
        End Get
        Set(ByVal value As DialogResult)
            _DialogResult = value
        End Set
    End Property

#End Region

#End Region

#Region "Private Methods"

#Region "Paint Methods"

    ''' <summary>
    ''' The base call paints BackColor first; the gradient then covers it, and the border is drawn
    ''' last so it stays on top of the gradient.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        DrawArea(e.Graphics, ClientRectangle)
        DrawBorder(e.Graphics, ClientRectangle)
    End Sub

#End Region

#Region "Initialization Methods"

    ''' <summary>
    ''' Every measurement derives from Height 220 and Width 390. Double results are rounded when
    ''' they are assigned to Integer properties, so 390 * 5 / 100 = 19.5 becomes 20.
    ''' </summary>
    Private Sub InitialiseComponents(ByVal style As DialogStyle, ByVal title As String, ByVal message As String)
        StartPosition = FormStartPosition.Manual
        FormBorderStyle = Windows.Forms.FormBorderStyle.None

        Height = 220
        Width = 390
        ' Places the form slightly above vertical centre: on a 1040-pixel-high working area, (1040
        ' - 220) / 2.5 = 328, while Left centres horizontally, giving (1920 - 390) / 2 = 765 on a
        ' 1920-wide area.
        Top = (SystemInformation.WorkingArea.Height - Height) / 2.5
        Left = (SystemInformation.WorkingArea.Width - Width) / 2

        TopMost = True

        Dim FontBase As String = "Arial"
        ' FontSize is a scratch field that is overwritten before each font is built.
        FontSize = 11
        Font = New Font(FontBase, FontSize, FontStyle.Bold)

        lblTitle = New i68Label
        lblTitle.Text = title
        FontSize = 12
        lblTitle.Font = New Font(FontBase, FontSize, FontStyle.Bold)
        ' Title spans 90% of the form (351 pixels) and is centred, giving Left = (390 - 351) / 2 =
        ' 19.5, which rounds to 20.
        lblTitle.Width = Width - ((Width * 10) / 100)
        lblTitle.Top = (Width * 5) / 100
        lblTitle.Left = (Width - lblTitle.Width) / 2
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        lblTitle.BorderStyle = Windows.Forms.BorderStyle.None
        lblTitle.ShadowOffsets = New Point(2, 3)
        lblTitle.ShadowColor = colorWhite
        lblTitle.IsMouseActive = False

        lblMessage = New i68Label
        lblMessage.Text = message
        FontSize = 11
        lblMessage.Font = New Font(FontBase, FontSize, FontStyle.Bold)
        ' The message box starts at about 58 and is 110 high, so it reaches 168 and overlaps the
        ' button row that starts at 143.
        lblMessage.Top = (Width * 15) / 100
        lblMessage.Width = Width - ((Width * 8) / 100)
        lblMessage.Left = (Width * 5) / 100
        lblMessage.Height = (Height * 50) / 100
        lblMessage.TextAlign = ContentAlignment.TopLeft
        lblMessage.ForeColor = colorWhite
        lblMessage.ShadowOffsets = New Point(2, 3)
        lblMessage.ShadowColor = Color.Black
        lblMessage.IsMouseActive = False

        txtInput = New i68Text
        txtRange = New i68Text

        FontSize = 11
        Dim textFont As Font = New Font(FontBase, FontSize, FontStyle.Bold)
        txtInput.Font = textFont
        txtRange.Font = textFont

        txtInput.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        txtRange.BorderStyle = Windows.Forms.BorderStyle.Fixed3D

        txtInput.Width = Width / 5
        txtRange.Width = Width / 5

        ' TopPaddingPercentValue holds a fraction of Height: 0.53 puts the text boxes at 220 *
        ' 0.53 = 116.6, which rounds to 117.
        TopPaddingPercentValue = 0.53F
        txtInput.Top = Height * TopPaddingPercentValue
        txtRange.Top = Height * TopPaddingPercentValue

        OkButton = New i68BevelButton
        NoButton = New i68BevelButton
        NullButton = New i68BevelButton
        YesButton = New i68BevelButton

        ' All four buttons are 390 / 7, about 55.7, rounded to 56 pixels high, whichever of them
        ' the style shows.
        OkButton.Height = Width / 7
        NoButton.Height = Width / 7
        NullButton.Height = Width / 7
        YesButton.Height = Width / 7

        OkButton.Caption = "Ok"
        NoButton.Caption = "No"
        NullButton.Caption = "Cancel"
        YesButton.Caption = "Yes"

        ' Button rows sit at 0.65 of Height, which is 143; the input styles lower them to 0.7,
        ' which is 154, to leave room for the text boxes.
        TopPaddingPercentValue = 0.65F

        Select Case style
            Case DialogStyle.Information, DialogStyle.Alert, DialogStyle.Exception, DialogStyle.BlockingError
                If style = DialogStyle.Information Then colorMaster = colorGreen
                If style = DialogStyle.Alert Then colorMaster = colorYellow
                If style = DialogStyle.Exception Or style = DialogStyle.BlockingError Then colorMaster = colorRed
                OkButton.Top = Height * TopPaddingPercentValue
                OkButton.Width = Width / 5
                ' A single OK button 78 wide at Left 156 ends at 234, leaving 156 pixels on each
                ' side, so it is centred.
                OkButton.Left = Width / 5 * 2

            Case DialogStyle.QuestionYN, DialogStyle.ConflictYN, DialogStyle.ExceptionYN
                If style = DialogStyle.QuestionYN Then colorMaster = colorGreen
                If style = DialogStyle.ConflictYN Then colorMaster = colorYellow
                If style = DialogStyle.ExceptionYN Then colorMaster = colorRed
                YesButton.Top = Height * TopPaddingPercentValue
                NoButton.Top = Height * TopPaddingPercentValue
                YesButton.Width = Width / 5
                NoButton.Width = Width / 5
                ' Yes at 78 and No at 234, each 78 wide, split the form into five equal columns
                ' with a gap in the middle one.
                YesButton.Left = Width / 5 * 1
                NoButton.Left = Width / 5 * 3

            Case DialogStyle.QuestionYNC, DialogStyle.ConflictYNC, DialogStyle.ExceptionYNC
                If style = DialogStyle.QuestionYNC Then colorMaster = colorGreen
                If style = DialogStyle.ConflictYNC Then colorMaster = colorYellow
                If style = DialogStyle.ExceptionYNC Then colorMaster = colorRed
                YesButton.Top = Height * TopPaddingPercentValue
                NoButton.Top = Height * TopPaddingPercentValue
                NullButton.Top = Height * TopPaddingPercentValue
                ' Three 78-pixel buttons at Left 39, 156 and 273 leave 39-pixel margins at both
                ' edges and between the buttons.
                YesButton.Width = Width / 10 * 2
                NoButton.Width = Width / 10 * 2
                NullButton.Width = Width / 10 * 2
                YesButton.Left = Width / 10 * 1
                NoButton.Left = Width / 10 * 4
                NullButton.Left = Width / 10 * 7

            Case DialogStyle.GenericInput
                colorMaster = colorBlue
                TopPaddingPercentValue = 0.7F
                OkButton.Top = Height * TopPaddingPercentValue
                NullButton.Top = Height * TopPaddingPercentValue
                OkButton.Width = Width / 5
                NullButton.Width = Width / 5
                OkButton.Left = Width / 5 * 1
                NullButton.Left = Width / 5 * 3
                ' The input box takes the middle column (Left 156) above the OK/Cancel row.
                txtInput.Left = Width / 5 * 2

            Case DialogStyle.RangeInput
                colorMaster = colorBlue
                TopPaddingPercentValue = 0.7F
                OkButton.Top = Height * TopPaddingPercentValue
                NullButton.Top = Height * TopPaddingPercentValue
                OkButton.Width = Width / 5
                NullButton.Width = Width / 5
                OkButton.Left = Width / 5 * 1
                NullButton.Left = Width / 5 * 3
                txtInput.Left = Width / 5 * 2
                ' The range box at Left 312 with width 78 ends exactly at the form's right edge,
                ' 390.
                txtRange.Left = Width / 5 * 4
        End Select

        BackColor = colorMaster
        ' colorLight and colorDark are derived only here, and the paint methods rely on them, so
        ' this method has to run before the form is first painted.
        colorLight = ControlPaint.Light(colorMaster, 0.55F)
        colorDark = ControlPaint.Dark(colorMaster, 0.1F)
        lblTitle.ForeColor = colorMaster
        lblTitle.ForeColor = colorDark
        lblTitle.BackColor = colorLight
        lblMessage.BackColor = Color.Transparent
        OkButton.BackColor = colorMaster
        OkButton.BorderColor = colorMaster
        OkButton.HoverColor = colorLight
        OkButton.ForeColor = ControlPaint.DarkDark(colorLight)
        NoButton.BackColor = colorMaster
        NoButton.BorderColor = colorMaster
        NoButton.HoverColor = colorLight
        NoButton.ForeColor = ControlPaint.DarkDark(colorLight)
        NullButton.BackColor = colorMaster
        NullButton.BorderColor = colorMaster
        NullButton.HoverColor = colorLight
        NullButton.ForeColor = ControlPaint.DarkDark(colorLight)
        YesButton.BackColor = colorMaster
        YesButton.BorderColor = colorMaster
        YesButton.HoverColor = colorLight
        YesButton.ForeColor = ControlPaint.DarkDark(colorLight)
        txtInput.BackColor = colorWhite
        txtInput.ForeColor = colorMaster
        txtRange.BackColor = colorWhite
        txtRange.ForeColor = colorMaster

        ' Only the controls this style uses join the form; the others are created and coloured but
        ' never shown.
        Select Case style
            Case DialogStyle.Information, DialogStyle.Alert, DialogStyle.Exception, DialogStyle.BlockingError
                Controls.Add(OkButton)
            Case DialogStyle.QuestionYN, DialogStyle.ConflictYN, DialogStyle.ExceptionYN
                Controls.Add(YesButton)
                Controls.Add(NoButton)
            Case DialogStyle.QuestionYNC, DialogStyle.ConflictYNC, DialogStyle.ExceptionYNC
                Controls.Add(YesButton)
                Controls.Add(NoButton)
                Controls.Add(NullButton)
            Case DialogStyle.GenericInput
                Controls.Add(OkButton)
                Controls.Add(NullButton)
                Controls.Add(txtInput)
            Case DialogStyle.RangeInput
                Controls.Add(OkButton)
                Controls.Add(NullButton)
                Controls.Add(txtInput)
                Controls.Add(txtRange)
        End Select

        ' Labels are added after the buttons and text boxes, so they sit lower in the z-order and
        ' the message label does not cover the buttons where the two overlap.
        Controls.Add(lblTitle)
        Controls.Add(lblMessage)
    End Sub

    ''' <summary>
    ''' Writes the backing fields directly, so the BorderSize clamp and the designer repaint are
    ''' bypassed.
    ''' </summary>
    Private Sub CustomizeLayout()
        _BorderStyle = Windows.Forms.ButtonBorderStyle.Solid
        _BorderSize = 8
    End Sub

#End Region

#Region "CustomPaint Methods"

    ''' <summary>
    ''' Fixed palette; colorMaster takes one of the last four according to the dialog style.
    ''' </summary>
    Private colorWhite As Color = Color.FromArgb(255, 250, 250, 250)
    Private colorRed As Color = Color.FromArgb(255, 215, 65, 55)
    Private colorYellow As Color = Color.FromArgb(255, 225, 155, 60)
    Private colorGreen As Color = Color.FromArgb(255, 65, 170, 95)
    Private colorBlue As Color = Color.FromArgb(255, 75, 145, 230)

    ''' <summary>
    ''' Base colour chosen by style, plus the light and dark shades used for the gradient, title,
    ''' button hover and border.
    ''' </summary>
    Private colorMaster As Color
    Private colorLight As Color
    Private colorDark As Color

    Private FontSize As Integer
    Private TopPaddingPercentValue As Single

    Private Sub DrawArea(ByVal g As Graphics, ByVal rectangle As Rectangle)
        ' LinearGradientBrush throws on a rectangle with zero width or height, so an empty client
        ' area is widened to 1 pixel.
        If rectangle.Width = 0 Then
            rectangle.Width += 1
        End If

        If rectangle.Height = 0 Then
            rectangle.Height += 1
        End If

        ' ForwardDiagonal runs the gradient from light at the top-left corner to dark at the
        ' bottom-right.
        Dim gradientBrush As New Drawing2D.LinearGradientBrush(rectangle, colorLight, colorDark, LinearGradientMode.ForwardDiagonal)
        Dim path As New Drawing2D.GraphicsPath
        path.AddRectangle(rectangle)
        g.FillPath(gradientBrush, path)

        gradientBrush.Dispose()
        path.Dispose()
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics, ByVal rectangle As Rectangle)
        If rectangle.Width = 0 Then rectangle.Width += 1
        If rectangle.Height = 0 Then rectangle.Height += 1

        ' The Graphics passed in is replaced by one created from the form's window handle; the
        ' PaintEventArgs only wraps it to carry the rectangle to ControlPaint.DrawBorder, and both
        ' are disposed here.
        g = Graphics.FromHwnd(Handle)
        Dim p As PaintEventArgs = New PaintEventArgs(g, rectangle)

        ' Left and top sides use colorLight and right and bottom use colorDark, each _BorderSize
        ' wide, which gives a raised, bevelled edge.
        ControlPaint.DrawBorder(p.Graphics, p.ClipRectangle, colorLight, _BorderSize, _BorderStyle, colorLight, _BorderSize, _BorderStyle, colorDark, _BorderSize, _BorderStyle, colorDark, _BorderSize, _BorderStyle)

        g.Dispose()
        p.Dispose()
    End Sub

#End Region

#End Region

End Class
