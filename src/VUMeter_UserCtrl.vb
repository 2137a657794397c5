' Draws a horizontal level meter as a row of vertical bars whose colour runs in a gradient from
' Color1 to Color2. Every property setter stores its value, raises the matching change event, then
' calls UpdatevDC, which refreshes the control so that Paint hands its Graphics to ReDraw. The
' Resize handler computes the shared state ReDraw needs: the block count, the first colour's
' channels, the per-block colour steps and the bar bottom. Setters that change those inputs call
' Resize directly before repainting. ReDraw fills bars up to Value's share of MaxValue, then draws
' optional empty bars and a border.
Option Strict Off
Option Explicit On
Friend Class VUMeter_UserCtrl
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' Each setter raises its change event before the repaint, so a handler that reads the property
	''' sees the new value while the control has not yet redrawn.
	''' </summary>
	Public Event MaxValueChange()
	Public Event BorderVisibleChange()
	Public Event EmptyBarColorChange()
	Public Event ValueChange()
	Public Event Color2Change()
	Public Event BackColorChange()
	Public Event ShowEmptyBarsChange()
	Public Event BarShapeWidthChange()
	Public Event Color1Change()
	Public Event BorderColorChange()
	Public Event BarWidthChange()
	''' <summary>
	''' Click and DblClick are re-raised from the base control events further down. The key and
	''' mouse events carry the nested argument classes declared at the end of the class.
	''' </summary>
	Public Event Click(ByVal Sender As Object, ByVal e As System.EventArgs)
	Public Event DblClick(ByVal Sender As Object, ByVal e As System.EventArgs)
	Public Event KeyDown(ByVal Sender As Object, ByVal e As KeyDownEventArgs)
	Public Event KeyPress(ByVal Sender As Object, ByVal e As KeyPressEventArgs)
	Public Event KeyUp(ByVal Sender As Object, ByVal e As KeyUpEventArgs)
	Public Event MouseDown(ByVal Sender As Object, ByVal e As MouseDownEventArgs)
	Public Event MouseMove(ByVal Sender As Object, ByVal e As MouseMoveEventArgs)
	Public Event MouseUp(ByVal Sender As Object, ByVal e As MouseUpEventArgs)
	
	'Default Property Values:
	Const m_def_ShowEmptyBars As Boolean = False
	''' <summary>
	''' The colour defaults are OLE colour integers and are converted with ColorTranslator.FromOle
	''' wherever they are loaded.
	''' </summary>
	Const m_def_EmptyBarColor As Integer = &H404040
	Const m_def_BarShapeWidth As Short = 2
	Const m_def_BarWidth As Short = 3
	Const m_def_MaxValue As Short = 100
	Const m_def_Value As Short = 0
	Const m_def_Color1 As Integer = &HC000
	Const m_def_Color2 As Integer = &H60FF
	Const m_def_BorderVisible As Boolean = True
	Const m_def_BorderColor As Short = &H0
	
	'Property Variables:
	Dim m_ShowEmptyBars As Boolean
	Dim m_EmptyBarColor As System.Drawing.Color
	Dim m_BarShapeWidth As Integer
	Dim m_BarWidth As Integer
	Dim m_MaxValue As Integer
	Dim m_Value As Integer
	Dim m_Color1 As System.Drawing.Color
	Dim m_Color2 As System.Drawing.Color
	Dim m_BorderVisible As Boolean
	Dim m_BorderColor As System.Drawing.Color
	
	' Calculated values, used in ReDraw
	Dim TotalBlocks As Integer = -1
	
	' this are calculated values, in Resize
	Dim bottomY As Integer
	''' <summary>
	''' Red, green and blue of Color1, the start of the gradient.
	''' </summary>
	Dim b1, r1, g1 As Integer
	''' <summary>
	''' Per-block change of each channel from Color1 towards Color2, so block n gets red r1 + n *
	''' rFactor.
	''' </summary>
	Dim bFactor, rFactor, gFactor As Double
	
	Public Property ShowEmptyBars() As Boolean
		Get
			ShowEmptyBars = m_ShowEmptyBars
		End Get
		Set(ByVal Value As Boolean)
			m_ShowEmptyBars = Value
			RaiseEvent ShowEmptyBarsChange()
			UpdatevDC()
		End Set
	End Property
	
	Public Property EmptyBarColor() As System.Drawing.Color
		Get
			EmptyBarColor = m_EmptyBarColor
		End Get
		Set(ByVal Value As System.Drawing.Color)
			m_EmptyBarColor = Value
			RaiseEvent EmptyBarColorChange()
			UpdatevDC()
		End Set
	End Property
	
	Public Overrides Property BackColor() As System.Drawing.Color
		Get
			BackColor = MyBase.BackColor
		End Get
		Set(ByVal Value As System.Drawing.Color)
			MyBase.BackColor = Value
			RaiseEvent BackColorChange()
			UpdatevDC()
		End Set
	End Property
	
	Public Property BarShapeWidth() As Integer
		Get
			BarShapeWidth = m_BarShapeWidth
		End Get
		Set(ByVal Value As Integer)
			' Only the painted width of each bar changes while the spacing stays BarWidth, so the
			' block count is unaffected and Resize is not rerun.
			m_BarShapeWidth = Value
			RaiseEvent BarShapeWidthChange()
			UpdatevDC()
		End Set
	End Property
	
	Public Property BarWidth() As Integer
		Get
			BarWidth = m_BarWidth
		End Get
		Set(ByVal Value As Integer)
			m_BarWidth = Value
			RaiseEvent BarWidthChange()
			' The block count and gradient steps follow the bar width, so Resize runs again.
			VUMeter_UserCtrl_Resize(Me, New System.EventArgs())
			UpdatevDC()
		End Set
	End Property
	
	Public Property MaxValue() As Integer
		Get
			MaxValue = m_MaxValue
		End Get
		Set(ByVal Value As Integer)
			' Nothing is checked here; with 0, ReDraw exits before drawing anything, including the
			' border.
			m_MaxValue = Value
			RaiseEvent MaxValueChange()
			UpdatevDC()
		End Set
	End Property
	
	Public Property Value() As Integer
		Get
			Value = m_Value
		End Get
		Set(ByVal Value As Integer)
			' The value is stored as given. ReDraw clamps it into 0..MaxValue when it paints, so
			' the getter can return an out-of-range number until the next paint.
			m_Value = Value
			RaiseEvent ValueChange()
			UpdatevDC()
		End Set
	End Property
	
	Public Property Color1() As System.Drawing.Color
		Get
			Color1 = m_Color1
		End Get
		Set(ByVal Value As System.Drawing.Color)
			m_Color1 = Value
			RaiseEvent Color1Change()
			' The gradient steps are computed only in the Resize handler, so changing a colour
			' must rerun it, then repaint.
			VUMeter_UserCtrl_Resize(Me, New System.EventArgs())
			UpdatevDC()
		End Set
	End Property
	
	Public Property Color2() As System.Drawing.Color
		Get
			Color2 = m_Color2
		End Get
		Set(ByVal Value As System.Drawing.Color)
			m_Color2 = Value
			RaiseEvent Color2Change()
			' The steps depend on both end colours, so Color2 needs the same recalculation as
			' Color1.
			VUMeter_UserCtrl_Resize(Me, New System.EventArgs())
			UpdatevDC()
		End Set
	End Property
	
	Public Property BorderVisible() As Boolean
		Get
			BorderVisible = m_BorderVisible
		End Get
		Set(ByVal Value As Boolean)
			m_BorderVisible = Value
			RaiseEvent BorderVisibleChange()
			UpdatevDC()
		End Set
	End Property
	
	Public Property BorderColor() As System.Drawing.Color
		Get
			BorderColor = m_BorderColor
		End Get
		Set(ByVal Value As System.Drawing.Color)
			m_BorderColor = Value
			RaiseEvent BorderColorChange()
			UpdatevDC()
		End Set
	End Property
	
	'UPGRADE_WARNING: User Control event VUMeterCtrlX.Click has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub VUMeter_UserCtrl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
		' The base click arguments are dropped, and handlers receive Nothing for e.
		RaiseEvent Click(Me, Nothing)
	End Sub
	
	'UPGRADE_WARNING: User Control event VUMeterCtrlX.DblClick has a new behavior.
	Private Sub VUMeter_UserCtrl_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.DoubleClick
		RaiseEvent DblClick(Me, Nothing)
	End Sub
	
	''' <summary>
	''' Sets every backing field to its default value. BackColor is not touched here and keeps the
	''' base control's value.
	''' </summary>
	Private Sub UserControl_InitProperties()
		m_BarShapeWidth = m_def_BarShapeWidth
		m_BarWidth = m_def_BarWidth
		m_MaxValue = m_def_MaxValue
		m_Value = m_def_Value
		m_Color1 = System.Drawing.ColorTranslator.FromOle(m_def_Color1)
		m_Color2 = System.Drawing.ColorTranslator.FromOle(m_def_Color2)
		m_BorderVisible = m_def_BorderVisible
		m_BorderColor = System.Drawing.ColorTranslator.FromOle(m_def_BorderColor)


		m_ShowEmptyBars = m_def_ShowEmptyBars
		m_EmptyBarColor = System.Drawing.ColorTranslator.FromOle(m_def_EmptyBarColor)
	End Sub

    Private Sub VUMeter_UserCtrl_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The base control has already painted BackColor, so ReDraw only adds the bars and the
        ' border.
        ReDraw(eventArgs.Graphics)
    End Sub

    'Load property values from storage
    Private Sub UserControl_ReadProperties(ByRef PropBag)
        ' Each read passes the same default that InitProperties uses. Colours come back as OLE
        ' integers and go through FromOle. PropBag is untyped, so these calls bind at run time,
        ' which Option Strict Off allows.
        MyBase.BackColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("BackColor", &H8000000F))
        Me.m_BarShapeWidth = PropBag.ReadProperty("BarShapeWidth", m_def_BarShapeWidth)
        Me.m_BarWidth = PropBag.ReadProperty("BarWidth", m_def_BarWidth)
        Me.m_MaxValue = PropBag.ReadProperty("MaxValue", m_def_MaxValue)
        Me.m_Value = PropBag.ReadProperty("Value", m_def_Value)
        Me.m_Color1 = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("Color1", m_def_Color1))
        Me.m_Color2 = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("Color2", m_def_Color2))
        Me.m_BorderVisible = PropBag.ReadProperty("BorderVisible", True)
        Me.m_BorderColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("BorderColor", m_def_BorderColor))

        Me.m_ShowEmptyBars = PropBag.ReadProperty("ShowEmptyBars", m_def_ShowEmptyBars)
        Me.m_EmptyBarColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("EmptyBarColor", m_def_EmptyBarColor))

    End Sub
	
	'Write property values to storage
    Private Sub UserControl_WriteProperties(ByRef PropBag)
        ' Each write passes the current value together with the default that ReadProperties falls
        ' back to.
        PropBag.WriteProperty("BackColor", System.Drawing.ColorTranslator.ToOle(MyBase.BackColor), &H8000000F)
        PropBag.WriteProperty("BarShapeWidth", m_BarShapeWidth, m_def_BarShapeWidth)
        PropBag.WriteProperty("BarWidth", m_BarWidth, m_def_BarWidth)
        PropBag.WriteProperty("MaxValue", m_MaxValue, m_def_MaxValue)
        PropBag.WriteProperty("Value", m_Value, m_def_Value)
        PropBag.WriteProperty("Color1", m_Color1, m_def_Color1)
        PropBag.WriteProperty("Color2", m_Color2, m_def_Color2)
        PropBag.WriteProperty("BorderVisible", m_BorderVisible, True)
        PropBag.WriteProperty("BorderColor", m_BorderColor, m_def_BorderColor)

        PropBag.WriteProperty("ShowEmptyBars", m_ShowEmptyBars, m_def_ShowEmptyBars)
        PropBag.WriteProperty("EmptyBarColor", m_EmptyBarColor, m_def_EmptyBarColor)

    End Sub

    Private Sub VUMeter_UserCtrl_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim r2, g2, b2 As Integer

        ' A bar width of 0 is replaced by 4 so that the division below cannot fail.
        If m_BarWidth = 0 Then m_BarWidth = 4	 'Avoids division by zero error

        ' The / operator yields a Double, which is rounded into the Integer. For example, a width
        ' of 100 with BarWidth 3 gives 33.33, so 33 blocks.
        TotalBlocks = Me.Width / m_BarWidth

        ' Save lots of time here precalculating values to be used in ReDraw
        GetRGB(System.Drawing.ColorTranslator.ToOle(m_Color1), r1, g1, b1)
        GetRGB(System.Drawing.ColorTranslator.ToOle(m_Color2), r2, g2, b2)
        ' Example: with r1 = 0, r2 = 250 and 50 blocks, rFactor is 5, so block 20 gets red 100 and
        ' block 50 reaches Color2's red.
        rFactor = (r2 - r1) / TotalBlocks
        gFactor = (g2 - g1) / TotalBlocks
        bFactor = (b2 - b1) / TotalBlocks
        ' Bars span from y = 2 down to two pixels above the bottom edge.
        bottomY = Me.Height - 2
    End Sub

    ''' <summary>
    ''' Splits an OLE colour integer into its channels: the low byte is red, the next byte green and
    ''' the third byte blue. Integer division by 256 and by 65536 shifts each byte down before the
    ''' mask keeps it.
    ''' </summary>
    Private Sub GetRGB(ByVal wColor As Integer, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer)

        r = wColor And &HFF
        g = wColor \ 256 And &HFF
        b = wColor \ 65536 And &HFF

    End Sub

    Private Sub ReDraw(ByVal e As System.Drawing.Graphics)

        Dim blockI As Integer
        Dim blocks As Single
        Dim x1, x2 As Integer
        Dim brushSpace As Integer = 2 ' this is the space between bars

        ' palette stuff, used in RePaint
        Dim newColor As System.Drawing.Color
        Dim cBrush As System.Drawing.SolidBrush

        ' Nothing is drawn before the first Resize or when MaxValue is 0. This also keeps the
        ' division below from dividing by zero.
        If TotalBlocks = -1 Or m_MaxValue = 0 Then
            Exit Sub
        End If

        ' Clamping writes back into the field, so Value returns the clamped number after a paint.
        If m_Value < 0 Then m_Value = 0
        If m_Value > m_MaxValue Then m_Value = m_MaxValue

        ' Example: 50 blocks, Value 40 and MaxValue 100 give 50 * 0.4 = 20.
        blocks = TotalBlocks * (m_Value / m_MaxValue)

        ' Below half a block, -1 makes the loop run zero times. Otherwise the Single bound is
        ' rounded to an Integer, so a bound of 20 draws blocks 0 through 20, which is 21 bars.
        If blocks < 0.5 Then blocks = -1

        For blockI = 0 To blocks

            ' The channel values are computed as Doubles and converted to integers. For blocks 0
            ' to TotalBlocks they stay between the two end colours.
            newColor = System.Drawing.Color.FromArgb(255, r1 + blockI * rFactor, g1 + blockI * gFactor, b1 + blockI * bFactor)

            cBrush = New System.Drawing.SolidBrush(newColor)

            ' Each block starts BarWidth pixels after the previous one and is BarShapeWidth wide,
            ' so the gap between bars is BarWidth minus BarShapeWidth.
            x1 = blockI * m_BarWidth
            x2 = x1 + m_BarShapeWidth

            e.FillRectangle(cBrush, x1, 2, x2 - x1, bottomY - 2)
            ' Each block needs its own brush because each has its own colour, and each brush is
            ' disposed straight after use.
            cBrush.Dispose()

        Next blockI

        ' If user wants it, draw the empty bars;
        If m_ShowEmptyBars Then
            cBrush = New System.Drawing.SolidBrush(m_EmptyBarColor)

            ' The loop continues from where the filled loop stopped. After that loop, blockI is
            ' one past the last filled block, or 0 if no block was filled, and this loop runs
            ' through TotalBlocks inclusive.
            For blockI = blockI To TotalBlocks
                x1 = blockI * m_BarWidth
                x2 = x1 + m_BarShapeWidth

                e.FillRectangle(cBrush, x1, 2, x2 - x1, bottomY - 2)

            Next blockI
            cBrush.Dispose()
        End If

        If m_BorderVisible Then
            Using BorderPen As New System.Drawing.Pen(m_BorderColor)
                ' Using Width - 1 and Height - 1 keeps the pen's right and bottom lines inside the
                ' client area.
                e.DrawRectangle(BorderPen, 0, 0, Me.Width - 1, Me.Height - 1)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Refresh invalidates the control and repaints it at once, so ReDraw runs before the calling
    ''' setter returns.
    ''' </summary>
    Private Sub UpdatevDC()
        ' Force redraw and update vdc
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' This class and the ones after it only copy their constructor values into public fields, and
    ''' the ByRef parameters are left unchanged. The ProgId attribute sets the name under which COM
    ''' sees each class.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("MouseUpEventArgs_NET.MouseUpEventArgs")> Public NotInheritable Class MouseUpEventArgs
        Inherits System.EventArgs
        Public Button As Short
        Public Shift As Short
        Public X As Single
        Public Y As Single

        Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
            MyBase.new()
            Me.Button = Button
            Me.Shift = Shift
            Me.X = X
            Me.Y = Y
        End Sub
    End Class
    <System.Runtime.InteropServices.ProgId("MouseMoveEventArgs_NET.MouseMoveEventArgs")> Public NotInheritable Class MouseMoveEventArgs
        Inherits System.EventArgs
        Public Button As Short
        Public Shift As Short
        Public X As Single
        Public Y As Single

        Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
            MyBase.new()
            Me.Button = Button
            Me.Shift = Shift
            Me.X = X
            Me.Y = Y
        End Sub
    End Class
    <System.Runtime.InteropServices.ProgId("MouseDownEventArgs_NET.MouseDownEventArgs")> Public NotInheritable Class MouseDownEventArgs
        Inherits System.EventArgs
        Public Button As Short
        Public Shift As Short
        Public X As Single
        Public Y As Single

        Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
            MyBase.new()
            Me.Button = Button
            Me.Shift = Shift
            Me.X = X
            Me.Y = Y
        End Sub
    End Class
    <System.Runtime.InteropServices.ProgId("KeyUpEventArgs_NET.KeyUpEventArgs")> Public NotInheritable Class KeyUpEventArgs
        Inherits System.EventArgs
        Public KeyCode As Short
        Public Shift As Short

        Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
            MyBase.new()
            Me.KeyCode = KeyCode
            Me.Shift = Shift
        End Sub
    End Class
    <System.Runtime.InteropServices.ProgId("KeyPressEventArgs_NET.KeyPressEventArgs")> Public NotInheritable Class KeyPressEventArgs
        Inherits System.EventArgs
        Public KeyAscii As Short

        Public Sub New(ByRef KeyAscii As Short)
            MyBase.new()
            Me.KeyAscii = KeyAscii
        End Sub
    End Class
    <System.Runtime.InteropServices.ProgId("KeyDownEventArgs_NET.KeyDownEventArgs")> Public NotInheritable Class KeyDownEventArgs
        Inherits System.EventArgs
        Public KeyCode As Short
        Public Shift As Short

        Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
            MyBase.new()
            Me.KeyCode = KeyCode
            Me.Shift = Shift
        End Sub
    End Class
End Class
