Imports System.Linq
Imports System.Reflection
Imports lordaRo

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The library's controls and dialogs, driven through their protected event methods.
''' </summary>
Public Class LordaRoTests

    ''' <summary>
    ''' Reads a private instance field by reflection, so a test can check state the controls do not
    ''' expose. A misspelt name makes GetField return Nothing, and the GetValue call then throws.
    ''' </summary>
    Friend Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>
    ''' Invokes an instance method, public or not, by name. The protected On... event methods are
    ''' reached this way to raise events without real input, and RegeneratorTests uses it to run the
    ''' form's private handlers. An overloaded name makes GetMethod throw an
    ''' AmbiguousMatchException.
    ''' </summary>
    Friend Shared Function Run(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Joins the captions of the dialog's bevel buttons in control order, as "Yes,No,Cancel". One
    ''' string comparison then checks both which buttons exist and their order.
    ''' </summary>
    Private Shared Function Captions(ByVal box As i68MsgBox) As String
        Return String.Join(",", box.Controls.OfType(Of i68BevelButton)().Select(Function(b) b.Caption))
    End Function

    ''' <summary>
    ''' Each row gives a style, its buttons, how many i68Text input boxes it adds, and its
    ''' background as red, green, blue. ConflictYN expects Alert's colour, ExceptionYNC expects
    ''' BlockingError's colour, and RangeInput expects two input boxes where GenericInput expects
    ''' one.
    ''' </summary>
    <Theory>
    <InlineData(i68MsgBox.DialogStyle.Information, "Ok", 0, 65, 170, 95)>
    <InlineData(i68MsgBox.DialogStyle.Alert, "Ok", 0, 225, 155, 60)>
    <InlineData(i68MsgBox.DialogStyle.BlockingError, "Ok", 0, 215, 65, 55)>
    <InlineData(i68MsgBox.DialogStyle.ConflictYN, "Yes,No", 0, 225, 155, 60)>
    <InlineData(i68MsgBox.DialogStyle.ExceptionYNC, "Yes,No,Cancel", 0, 215, 65, 55)>
    <InlineData(i68MsgBox.DialogStyle.GenericInput, "Ok,Cancel", 1, 75, 145, 230)>
    <InlineData(i68MsgBox.DialogStyle.RangeInput, "Ok,Cancel", 2, 75, 145, 230)>
    Public Sub MsgBox_EachStyleGroupAddsItsButtonsTextBoxesAndColour(ByVal style As i68MsgBox.DialogStyle, ByVal buttons As String, ByVal textBoxes As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
        ' The colours are compared as ToArgb values, because Color equality also compares names,
        ' and a named colour never equals an FromArgb colour with the same components.
        Using box As New i68MsgBox(style, "Title", "Message")
            Assert.Equal(buttons, Captions(box))
            Assert.Equal(textBoxes, box.Controls.OfType(Of i68Text)().Count())
            Assert.Equal(Color.FromArgb(r, g, b).ToArgb(), box.BackColor.ToArgb())
        End Using
    End Sub

    <Theory>
    <InlineData(i68MsgBox.DialogStyle.Information, "Ok", DialogResult.OK)>
    <InlineData(i68MsgBox.DialogStyle.QuestionYNC, "Yes", DialogResult.Yes)>
    <InlineData(i68MsgBox.DialogStyle.QuestionYNC, "No", DialogResult.No)>
    <InlineData(i68MsgBox.DialogStyle.GenericInput, "Cancel", DialogResult.Cancel)>
    Public Sub MsgBox_EachButtonClosesTheDialogWithItsResult(ByVal style As i68MsgBox.DialogStyle, ByVal caption As String, ByVal expected As DialogResult)
        Dim box As New i68MsgBox(style, "Title", "Message")
        ' The dialog is shown modeless so the test keeps control. The click must then both set
        ' DialogResult and hide the form.
        box.Show()
        ' Single fails the test if no button, or more than one, carries the caption.
        Run(box.Controls.OfType(Of i68BevelButton)().Single(Function(button) button.Caption = caption), "OnClick", EventArgs.Empty)
        Assert.Equal(expected, box.DialogResult)
        Assert.False(box.Visible)
        box.Dispose()
    End Sub

    <Fact>
    Public Sub ListBox_ListsTheItemsPreselectsTheFirstAndADoubleClickPicks()
        Dim picker As New i68BevelListBox("Pick one", New List(Of String) From {"Red", "Green", "Blue"})
        Dim list As ListBox = picker.Controls.OfType(Of ListBox)().Single()
        Assert.Equal({"Red", "Green", "Blue"}, list.Items.Cast(Of String)().ToArray())
        ' The picker preselects index 0 before any user action, so a cancel must bring it down to
        ' -1, as the next test checks.
        Assert.Equal(0, picker.SelectedIndex)

        list.SelectedIndex = 2
        ' The double-click is raised on the inner ListBox, not on the picker. The picker's
        ' SelectedIndex must follow the list's selection, and IsDisposed shows that the dialog
        ' ended.
        Run(list, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(2, picker.SelectedIndex)
        Assert.True(picker.IsDisposed)
    End Sub

    <Theory>
    <InlineData(Keys.Escape)>
    <InlineData(Keys.End)>
    Public Sub ListBox_EscOrEndCancelsWithMinusOneAndCloses(ByVal key As Keys)
        Dim picker As New i68BevelListBox("Pick one", New List(Of String) From {"Red", "Green"})
        ' OnKeyDown is raised on the picker form itself. Esc and End must both leave -1, which
        ' Example.vb reads as a cancelled choice.
        Run(picker, "OnKeyDown", New KeyEventArgs(key))
        Assert.Equal(-1, picker.SelectedIndex)
        Assert.True(picker.IsDisposed)
    End Sub

    <Fact>
    Public Sub ListBox_MainColorGivesTheTitleItsLightAndDarkShades()
        ' The parameterless constructor gives an empty picker, so only the colour logic is
        ' exercised.
        Using picker As New i68BevelListBox()
            picker.MainColor = Color.Firebrick
            Dim title As i68Label = picker.Controls.OfType(Of i68Label)().Single()
            ' The title takes Dark by 0.1 for its text and Light by 0.55 for its background. The
            ' BevelBox test expects the same two factors for its border shades.
            Assert.Equal(ControlPaint.Dark(Color.Firebrick, 0.1), title.ForeColor)
            Assert.Equal(ControlPaint.Light(Color.Firebrick, 0.55), title.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub BevelButton_AClickShowsThePressedLookAndEndsReleased()
        Using button As New i68BevelButton()
            Dim raisedDuringClick As Boolean
            ' The handler samples IsRaised while Click is being raised, which catches a state that
            ' lasts only for the event. The state after the event is checked separately.
            AddHandler button.Click, Sub() raisedDuringClick = button.IsRaised
            Run(button, "OnClick", EventArgs.Empty)
            Assert.True(raisedDuringClick)
            Assert.False(button.IsRaised)
        End Using
    End Sub

    <Fact>
    Public Sub BevelButton_ShowsItsCaptionOnScreen()
        Using box As New i68MsgBox(i68MsgBox.DialogStyle.Information, "Title", "Message")
            ' Show gives the button a window that is painted on screen, because the check reads
            ' real screen pixels.
            box.Show()
            Dim button As i68BevelButton = box.Controls.OfType(Of i68BevelButton)().Single()
            ' A 10-pixel margin on each side keeps the bevelled border out of the sampled area, so
            ' its dark edge is not counted as caption ink.
            Dim area As Rectangle = button.RectangleToScreen(New Rectangle(10, 10, button.Width - 20, button.Height - 20))
            Using shot As New Bitmap(area.Width, area.Height)
                ' About one second of message pumping, 20 times 50 ms, lets the window appear and
                ' paint. Without it, the copy may capture whatever was on screen before.
                For attempt As Integer = 1 To 20
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Next
                Graphics.FromImage(shot).CopyFromScreen(area.Location, Point.Empty, area.Size)
                Dim captionPixels As Integer = 0
                For x As Integer = 0 To shot.Width - 1
                    For y As Integer = 0 To shot.Height - 1
                        ' Pixels with a brightness below 0.2 count as caption ink. More than 20 of
                        ' them means text was drawn, and the count is shown if the assertion
                        ' fails.
                        If shot.GetPixel(x, y).GetBrightness() < 0.2 Then captionPixels += 1
                    Next
                Next
                Assert.True(captionPixels > 20, captionPixels & " caption pixels")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BevelButton_HoverShowsHoverColorAndLeavingRestoresTheColourItHad()
        Using button As New i68BevelButton()
            ' Mouse reaction is switched on first so that entering applies HoverColor.
            button.IsMouseActive = True
            ' BackColor is set before the hover, so leaving must restore this value and not a
            ' default.
            button.BackColor = Color.SlateGray
            button.HoverColor = Color.DarkGreen
            Run(button, "OnMouseEnter", EventArgs.Empty)
            Assert.Equal(Color.DarkGreen, button.BackColor)
            Run(button, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(Color.SlateGray, button.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub BevelButton_BorderSizeAboveTenFallsBackToTwoAndThePressedBorderIsHalf()
        Using button As New i68BevelButton()
            ' 12 is above the accepted range, so the setter stores 2. With 9, the pressed-state
            ' field must hold 4, half with the fraction dropped.
            button.BorderSize = 12
            Assert.Equal(2.0F, button.BorderSize)
            button.BorderSize = 9
            Assert.Equal(4.0F, Field(button, "sRaisedBorderSize"))
        End Using
    End Sub

    <Fact>
    Public Sub BevelButton_TheDesignerSavesAStyleOtherThanTheConstructorsOwn()
        Using button As New i68BevelButton()
            ' ShouldSerializeValue tells whether the designer would write BorderStyle into its
            ' generated code. The constructor's own style must not be written, and any other style
            ' must be.
            Dim style As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(button)("BorderStyle")
            Assert.False(style.ShouldSerializeValue(button))
            button.BorderStyle = ButtonBorderStyle.Outset
            Assert.True(style.ShouldSerializeValue(button))
        End Using
    End Sub

    <Fact>
    Public Sub BevelBox_BorderSizeAboveTenFallsBackToTwoAndTheColourGivesItsShades()
        Using box As New i68BevelBox()
            ' As with the button, values above 10 fall back to 2, while 10 itself is kept, so the
            ' upper bound is inclusive.
            box.BorderSize = 12
            Assert.Equal(2.0F, box.BorderSize)
            box.BorderSize = 10
            Assert.Equal(10.0F, box.BorderSize)
            box.BorderColor = Color.SlateGray
            Assert.Equal(ControlPaint.Light(Color.SlateGray, 0.55), Field(box, "colorLight"))
            Assert.Equal(ControlPaint.Dark(Color.SlateGray, 0.1), Field(box, "colorDark"))
        End Using
    End Sub

    <Fact>
    Public Sub Label_TextAlignMapsToTheStringFormatAlignment()
        ' Each ContentAlignment maps to a horizontal Alignment, then a vertical LineAlignment.
        ' Near means left or top, Center means middle, and Far means right or bottom, so
        ' BottomCenter gives Center, Far.
        Dim expected As New Dictionary(Of ContentAlignment, StringAlignment()) From {
            {ContentAlignment.TopLeft, {StringAlignment.Near, StringAlignment.Near}},
            {ContentAlignment.TopRight, {StringAlignment.Far, StringAlignment.Near}},
            {ContentAlignment.MiddleCenter, {StringAlignment.Center, StringAlignment.Center}},
            {ContentAlignment.BottomLeft, {StringAlignment.Near, StringAlignment.Far}},
            {ContentAlignment.BottomCenter, {StringAlignment.Center, StringAlignment.Far}}}
        Using label As New i68Label()
            For Each pair As KeyValuePair(Of ContentAlignment, StringAlignment()) In expected
                label.TextAlign = pair.Key
                ' The label's StringFormat is held in a private field, and it is read back after
                ' each TextAlign change.
                Dim format As StringFormat = Field(label, "_TextAlignFormat")
                Assert.Equal(pair.Value, {format.Alignment, format.LineAlignment})
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Label_ShadowEndsAtItsOffsetsEvenWithAZeroOne()
        Using label As New i68Label()
            label.Size = New Size(60, 50)
            label.Font = New Font(label.Font.FontFamily, 20, FontStyle.Bold)
            label.Text = "I"
            label.ForeColor = Color.Black
            label.ShadowColor = Color.Black
            ' Paints the label onto a white bitmap and returns the rightmost column holding a
            ' pixel darker than 0.9 brightness, or -1 when the bitmap is blank. The scan runs from
            ' the right edge, so the first dark pixel found ends it.
            Dim rightmostInk = Function(ByVal offsets As Point) As Integer
                                   label.ShadowOffsets = offsets
                                   Using shot As New Bitmap(label.Width, label.Height), g As Graphics = Graphics.FromImage(shot)
                                       g.Clear(Color.White)
                                       ' OnPaint is called directly with the bitmap's Graphics, so
                                       ' no window or screen is needed.
                                       Run(label, "OnPaint", New PaintEventArgs(g, label.ClientRectangle))
                                       For x As Integer = shot.Width - 1 To 0 Step -1
                                           For y As Integer = 0 To shot.Height - 1
                                               If shot.GetPixel(x, y).GetBrightness() < 0.9 Then Return x
                                           Next
                                       Next
                                   End Using
                                   Return -1
                               End Function
            ' With offsets (0, 0) the shadow lies under the text, so this is the text's own right
            ' edge.
            Dim textOnly As Integer = rightmostInk(New Point(0, 0))
            ' A zero horizontal offset must not widen the ink, even with a vertical offset of 3.
            Assert.Equal(textOnly, rightmostInk(New Point(0, 3)))
            ' With a horizontal offset of 2, the ink may reach at most one column past the text.
            ' If the text ends at x = 30, the result must be 30 or 31.
            Assert.InRange(rightmostInk(New Point(2, 3)), textOnly, textOnly + 1)
        End Using
    End Sub

    <Fact>
    Public Sub Label_ResizeMakesRoomForTheShadow()
        Using label As New i68Label()
            label.Text = "Opening application"
            label.ShadowOffsets = New Point(3, 4)
            ' AutoSize is turned on after Text and ShadowOffsets are set, so the measured size
            ' fits the text alone.
            label.AutoSize = True
            Dim measured As Size = label.Size
            ' Resize must add 30 to the width and 1 to the height of the auto-sized label, and
            ' turn AutoSize off. If AutoSize stayed on, the control would measure itself back to
            ' the text size.
            label.Resize()
            Assert.Equal(New Size(measured.Width + 30, measured.Height + 1), label.Size)
            Assert.False(label.AutoSize)
        End Using
    End Sub

    <Fact>
    Public Sub Label_HoverColourShowsOnlyWhenMouseReactionIsOn()
        Using label As New i68Label()
            label.ForeColor = Color.DarkOrange
            label.HoverColor = Color.Lime
            ' Hover and leave are checked through the private drawing colour, while ForeColor
            ' keeps the DarkOrange that leaving returns to.
            Run(label, "OnMouseHover", EventArgs.Empty)
            Assert.Equal(Color.Lime, Field(label, "_DrawingColor"))
            Run(label, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(Color.DarkOrange, Field(label, "_DrawingColor"))
            ' The first hover took effect, so mouse reaction is on by default. Once it is off, a
            ' hover must leave the drawing colour at ForeColor.
            label.IsMouseActive = False
            Run(label, "OnMouseHover", EventArgs.Empty)
            Assert.Equal(Color.DarkOrange, Field(label, "_DrawingColor"))
        End Using
    End Sub

    ''' <summary>
    ''' Sends real key presses to the window under the pointer, then lets the form handle them.
    ''' </summary>
    Private Shared Sub PressKeys(ByVal xdotoolArguments As String)
        ' xdotool is awaited so its events are queued before pumping. Ten rounds of 30 ms, about
        ' 0.3 s, then let the form's message loop deliver them.
        Process.Start("xdotool", xdotoolArguments).WaitForExit()
        For attempt As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(30)
        Next
    End Sub

    <Fact>
    Public Sub Text_CtrlCXVAndZPressedOnScreenActOnceEach()
        ' A plain shown Form hosts the box, since real keystrokes need a visible window that has
        ' the focus.
        Using form As New Form(), box As New i68Text()
            form.Controls.Add(box)
            form.Show()
            box.Text = "hello world"
            Dim spot As Point = box.PointToScreen(New Point(box.Width \ 2, box.Height \ 2))
            ' The click puts the focus in the text box, so the xdotool key presses reach it.
            PressKeys("mousemove " & spot.X & " " & spot.Y & " click 1")
            ' Selects "hello ", six characters including the space. Copy must put it on the
            ' clipboard and leave the text unchanged.
            box.Select(0, 6)
            PressKeys("keydown ctrl key c keyup ctrl")
            Assert.Equal("hello ", Clipboard.GetText())
            Assert.Equal("hello world", box.Text)

            ' Cut removes the selection, leaving "world". A key handled twice would show here and
            ' in the paste, for example as "worldhello hello ".
            PressKeys("keydown ctrl key x keyup ctrl")
            Assert.Equal("world", box.Text)

            ' An empty selection at the end makes the paste append, so "world" + "hello " gives
            ' "worldhello ".
            box.Select(box.TextLength, 0)
            PressKeys("keydown ctrl key v keyup ctrl")
            Assert.Equal("worldhello ", box.Text)

            ' Undo must revert only the last paste, back to "world".
            PressKeys("keydown ctrl key z keyup ctrl")
            Assert.Equal("world", box.Text)
            ' Moves the pointer away so that later tests do not start with it over a window.
            PressKeys("mousemove 0 0")
        End Using
    End Sub

    <Fact>
    Public Sub Text_AddingToAFormKeepsTheDesignersEnabledAndLook()
        Using form As New Form(), box As New i68Text()
            ' Enabled and DisabledLook are set before the box joins a form, so the asserts show
            ' that being added does not reset them.
            box.Enabled = False
            box.DisabledLook = "Grey"
            form.Controls.Add(box)
            Assert.False(box.Enabled)
            Assert.Equal("Grey", box.DisabledLook)
        End Using
    End Sub

End Class
