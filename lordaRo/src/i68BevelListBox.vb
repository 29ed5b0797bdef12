Imports System.Drawing.Drawing2D

''' <summary>
''' A borderless, always-on-top window that shows a caption over a list of strings and reports the
''' user's pick through SelectedIndex, which holds the chosen index or -1 if the window was closed
''' with Escape or End.
''' </summary>
Public Class i68BevelListBox

#Region "VARIABLES DECLARATION"

    Private _BorderStyle As ButtonBorderStyle
    Private _BorderSize As Single
    Private _Caption As String
    Private _MainColor As Color
    Private colorWhite As Color = Color.FromArgb(255, 250, 250, 250)
    Private colorBlue As Color = Color.FromArgb(255, 75, 145, 230)
    ''' <summary>
    ''' Shades derived from MainColor by SetElementsColor and shared by the title, the gradient fill
    ''' and the border.
    ''' </summary>
    Private colorLight, colorDark As Color

    Private FontSize As Integer
    Private TopPaddingPercentValue As Single

#End Region

#Region "FIELDS DECLARATIONS"

    ''' <summary>
    ''' Result read by the caller after the window closes.
    ''' </summary>
    Public Property SelectedIndex As Integer

#End Region

#Region "PROPERTIES"

    Public Property Caption As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            _Caption = value
            ' Title is written at once, so this setter needs InitializeComponents to have created
            ' it.
            Title.Text = _Caption
        End Set
    End Property
    Public Property BorderSize As Single
        Get
            Return _BorderSize
        End Get
        Set(value As Single)
            _BorderSize = value
            ' Values above 10 fall back to 2 rather than being capped, so 12 gives 2 while 10
            ' stays 10.
            If _BorderSize > 10 Then _BorderSize = 2
            ' At run time no repaint is requested, so a new size shows on the next paint.
            If Me.DesignMode = True Then Me.Invalidate()
        End Set
    End Property
    Public Overridable Property BorderStyle As ButtonBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(value As ButtonBorderStyle)
            _BorderStyle = value
            If Me.DesignMode = True Then Me.Invalidate()
        End Set
    End Property
    Public Property MainColor As Color
        Get
            Return _MainColor
        End Get
        Set(value As Color)
            _MainColor = value
            ' The shades must be recomputed before they are copied to Title below, or Title would
            ' keep the previous colors.
            SetElementsColor()
            Title.ForeColor = colorDark
            Title.BackColor = colorLight
        End Set
    End Property

#End Region

#Region "CONSTRUCTORS"

    Public Sub New()
        MyBase.New()
        ' Layout is suspended while the child controls are created and sized, then resumed once.
        Me.SuspendLayout()
        InitializeComponents("", Nothing)
        ' Must run after InitializeComponents, because setting MainColor writes to Title, which
        ' does not exist until then.
        SetPropertiesDefaults()
        Me.ResumeLayout()
    End Sub

    Public Sub New(ByVal Title As String, List As List(Of String))
        MyBase.New()
        Me.SuspendLayout()
        InitializeComponents(Title, List)
        ' Same order as the parameterless constructor: controls first, then defaults that touch
        ' them.
        SetPropertiesDefaults()
        Me.ResumeLayout()
    End Sub

#End Region

#Region "OVERRIDED METHODS"

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.End Or e.KeyCode = Keys.Escape Then
            ' -1 tells the caller the pick was cancelled.
            SelectedIndex = -1
            ' Disposing closes the window; SelectedIndex stays readable afterwards because it is a
            ' plain property value.
            Me.Dispose()
        End If
    End Sub
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        MyBase.OnPaintBackground(e)

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' The gradient is filled first so the border drawn next lies on top of it.
        DrawArea(e.Graphics, Me.ClientRectangle)
        DrawBorder(e.Graphics, Me.ClientRectangle)
    End Sub

#End Region

#Region "CONTROLS EVENTS"

    Private Sub ItemList_DoubleClick(sender As Object, e As EventArgs) Handles ItemList.DoubleClick
        ' If nothing is selected, the ListBox reports -1, so the caller sees the same value as a
        ' cancel.
        SelectedIndex = ItemList.SelectedIndex
        Me.Dispose()
    End Sub

    Private Sub ItemList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ItemList.SelectedIndexChanged
        SelectedIndex = ItemList.SelectedIndex
    End Sub

#End Region

#Region "PRIVATE METHODS"

    Private Sub InitializeComponents(ByVal myCaption As String, ByVal myList As List(Of String))

        Me.StartPosition = FormStartPosition.Manual
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.Height = 220
        Me.Width = 260
        Me.Top = (SystemInformation.WorkingArea.Height - Me.Height) / 2.5
        Me.Left = (SystemInformation.WorkingArea.Width - Me.Width) / 2
        Me.TopMost = True

        Dim DefaultFontName As String = "Arial"
        FontSize = 11
        Me.Font = New Font(DefaultFontName, FontSize, FontStyle.Bold)


        '=== TITLE ========================

        Me.Title = New i68Label
        Me.Title.Text = myCaption
        Me.Title.Refresh()
        Me.Title.Font = New Font(DefaultFontName, 12, FontStyle.Bold)
        Me.Title.Width = Me.Width - (Me.Width * 10 / 100)
        Me.Title.Top = Me.Width * 5 / 100
        Me.Title.Left = (Me.Width - Me.Title.Width) / 2
        Me.Title.TextAlign = ContentAlignment.MiddleCenter
        Me.Title.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Title.AutoSize = False
        Me.Title.ShadowOffsets = New Point(2, 3)
        Me.Title.ForeColor = colorDark
        Me.Title.BackColor = colorLight
        Me.Title.ShadowColor = colorWhite
        Me.Title.IsMouseActive = False

        '=== LISTVIEW ========================

        Me.ItemList = New ListBox
        Me.ItemList.Font = New Font("Verdana", 10, FontStyle.Regular)
        Me.ItemList.Width = Me.Width - (Me.Width * 10 / 100)
        Me.ItemList.Top = Me.Title.Bottom + 10
        Me.ItemList.Left = (Me.Width - Me.ItemList.Width) / 2
        Me.ItemList.Height = Me.Height - (Me.Height * 20 / 100) - Me.Title.Height
        Me.ItemList.BorderStyle = System.Windows.Forms.BorderStyle.None

        '=== ADDING ITEMS ====================
        SetListBoxItems(myList)


        '=== ADDING CONTROLS ==================
        Me.Controls.Add(Title)
        Me.Controls.Add(ItemList)

    End Sub
    Private Sub DrawArea(ByVal g As Graphics, ByVal rectangle As Rectangle)
        ' A zero-sized rectangle would make LinearGradientBrush throw, so each side is kept at
        ' least 1.
        If rectangle.Width = 0 Then rectangle.Width += 1
        If rectangle.Height = 0 Then rectangle.Height += 1

        ' ForwardDiagonal runs from colorLight at the top-left corner to colorDark at the
        ' bottom-right.
        Dim brush As New LinearGradientBrush(rectangle, colorLight, colorDark, LinearGradientMode.ForwardDiagonal)
        Dim path As New GraphicsPath
        path.AddRectangle(rectangle)
        g.FillPath(brush, path)

        path.Dispose()
        brush.Dispose()
    End Sub
    Private Sub DrawBorder(ByVal g As Graphics, ByVal rectangle As Rectangle)
        If rectangle.Width = 0 Then rectangle.Width += 1
        If rectangle.Height = 0 Then rectangle.Height += 1

        ' The border is drawn through a new Graphics for the window handle. Only that object is
        ' disposed below, never the one passed in from OnPaintBackground.
        g = Graphics.FromHwnd(Me.Handle)

        ' Wrapping the rectangle here makes ClipRectangle the whole client area, so the border
        ' follows the window edges.
        Dim args As New PaintEventArgs(g, rectangle)
        ' Left and top use the light shade and right and bottom the dark one, which gives the
        ' raised bevel look; CInt rounds the size, so 2.5 becomes 2 and 3.5 becomes 4.
        ControlPaint.DrawBorder(args.Graphics, args.ClipRectangle, colorLight, CInt(_BorderSize), _BorderStyle,
                                   colorLight, CInt(_BorderSize), _BorderStyle,
                                   colorDark, CInt(_BorderSize), _BorderStyle,
                                   colorDark, CInt(_BorderSize), _BorderStyle)

        g.Dispose()
        args.Dispose()
    End Sub
    Private Sub SetElementsColor()
        ' With the default blue, the light shade is taken 0.55 of the way toward the lightest,
        ' while the dark shade moves only slightly darker.
        Me.colorLight = ControlPaint.Light(_MainColor, 0.55)
        Me.colorDark = ControlPaint.Dark(_MainColor, 0.1)
    End Sub
    Private Sub SetListBoxItems(ByVal myList As List(Of String))
        If myList IsNot Nothing Then
            For Each itm As String In myList
                ' Items are added in list order, so an index reported by the ListBox is also the
                ' index into the list the caller passed.
                ItemList.Items.Add(itm)
            Next
        End If
        ' Preselecting the first entry raises SelectedIndexChanged, so SelectedIndex starts at 0
        ' whenever the list has items.
        If ItemList.Items.Count > 0 Then ItemList.SelectedIndex = 0
    End Sub
    Private Sub SetPropertiesDefaults()
        ' Lets the form see Escape and End even while the list box has focus.
        Me.KeyPreview = True
        _BorderStyle = ButtonBorderStyle.Solid
        ' With the default size of 8, every side of the border is 8 pixels wide.
        _BorderSize = 8
        ' Set through the property, not the field, so the light and dark shades are derived and
        ' applied to Title.
        MainColor = colorBlue
    End Sub

#End Region

End Class
