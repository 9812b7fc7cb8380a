''' <summary>
''' Holds one color as ARGB channels together with whole-number hue (0–359), saturation and value
''' (0–100). Both constructors take RGB and derive HSV through HSV(). GetHue, GetSaturation and
''' GetBrightness each refresh the shared maxval/minval and CompMax/CompMain fields through ColorMax
''' and ColorMin. To convert back, callers adjust HC, SC or VC and then call GetColor, which
''' rebuilds and overwrites the RGB fields from HSV. Neither side is resynced on assignment; each
''' direction updates only at those calls.
''' </summary>
Public Class MBColor

#Region "Params"

    Public Enum MB_Color
        RED = 0
        GREEN = 1
        BLUE = 2
        NONE = 3
    End Enum

    Private _ac As Integer = 0
    Private _rc As Integer = 0
    Private _gc As Integer = 0
    Private _bc As Integer = 0
    Private _hc As Integer = 0
    Private _sc As Integer = 0
    Private _vc As Integer = 0
    Private maxval As Integer = 0
    Private minval As Integer = 0
    Private CompMax As MB_Color
    Private CompMain As MB_Color

#End Region

    Public Sub New(ByVal color As System.Drawing.Color)
        _rc = color.R
        _gc = color.G
        _bc = color.B
        _ac = color.A

        HSV()
    End Sub

    Public Sub New(ByVal a As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
        _rc = r
        _gc = g
        _bc = b
        _ac = a

        HSV()
    End Sub

#Region "Properties"

    Public Property AC() As Integer
        Get
            Return _ac
        End Get
        Set(ByVal value As Integer)
            ' Capped above at 255 only, so a negative value is stored unchanged; RC, GC and BC use
            ' the same cap.
            _ac = Math.Min(value, 255)
        End Set
    End Property

    Public Property RC() As Integer
        Get
            Return _rc
        End Get
        Set(ByVal value As Integer)
            _rc = Math.Min(value, 255)
        End Set
    End Property

    Public Property GC() As Integer
        Get
            Return _gc
        End Get
        Set(ByVal value As Integer)
            _gc = Math.Min(value, 255)
        End Set
    End Property

    Public Property BC() As Integer
        Get
            Return _bc
        End Get
        Set(ByVal value As Integer)
            _bc = Math.Min(value, 255)
        End Set
    End Property

    Public Function GetColor() As System.Drawing.Color
        Dim p As Integer
        Dim t As Integer

        Dim h As Double = CSng(_hc / 100.0F)
        Dim s As Double = CSng(_sc / 100.0F)
        Dim v As Double = CSng(_vc / 100.0F)

        ' With zero saturation every channel equals value scaled to 0..255. For example, VC 50
        ' gives 255*0.5 = 127.5, which CInt rounds to even, 128.
        If _sc = 0 Then
            t = CInt(255 * v)
            _rc = t
            _gc = t
            _bc = t

            Return System.Drawing.Color.FromArgb(_ac, _rc, _gc, _bc)
        End If

        ' p is the lowest channel of the result and 255*v the highest; the third channel is
        ' interpolated between them by the hue's position within its 60-degree sector.
        p = CInt(255 * (1 - s) * v)

        ' dum selects the 60-degree hue sector. For example, HC 30, SC 100 and VC 100 give p 0 and
        ' sector 0, so RC is 255, GC is 255*(30/60) = 127.5 rounded to 128, and BC is 0.
        Dim dum As Single = CSng(Math.Floor(_hc / 60.0F))

        If dum = 0 Then

            RC = CInt(255 * v)
            GC = CInt(((255 * v) - p) * (HC / 60) + p)
            BC = p

        ElseIf dum = 1 Then

            RC = CInt(((255 * v) - p) * (1 - (((HC Mod 60)) / 60)) + p)
            GC = CInt(255 * v)
            BC = p

        ElseIf dum = 2 Then

            RC = p
            GC = CInt(255 * v)
            BC = CInt(((255 * v) - p) * ((HC Mod 60) / 60) + p)

        ElseIf dum = 3 Then

            RC = p
            GC = CInt(((255 * v) - p) * (1 - ((HC Mod 60)) / 60) + p)
            BC = CInt(255 * v)

        ElseIf dum = 4 Then

            RC = CInt(((255 * v) - p) * ((HC Mod 60) / 60) + p)
            GC = p
            BC = CInt(255 * v)

        ElseIf dum = 5 Then

            RC = CInt(255 * v)
            GC = p
            BC = CInt(((255 * v) - p) * (1 - ((HC Mod 60)) / 60) + p)

        End If

        Return System.Drawing.Color.FromArgb(_ac, _rc, _gc, _bc)
    End Function

#End Region

    Public Property HC() As Single
        Get
            Return _hc
        End Get
        Set(ByVal value As Single)
            ' Hue is held between 0 and 359 and rounded to a whole number.
            _hc = CInt(Math.Min(value, 359))
            _hc = CInt(Math.Max(HC, 0))
        End Set
    End Property

    Public Property SC() As Single
        Get
            Return _sc
        End Get
        Set(ByVal value As Single)
            _sc = CInt(Math.Min(value, 100))
            _sc = CInt(Math.Max(SC, 0))
        End Set
    End Property

    Public Property VC() As Single
        Get
            Return _vc
        End Get
        Set(ByVal value As Single)
            _vc = CInt(Math.Min(value, 100))
            _vc = CInt(Math.Max(VC, 0))
        End Set
    End Property

    Private Sub HSV()
        _hc = GetHue()
        _sc = GetSaturation()
        _vc = GetBrightness()
    End Sub

    ''' <summary>
    ''' On ties the later branch wins: equal red and green selects green, or blue if blue is
    ''' greater. Red equal to blue with red above green selects red.
    ''' </summary>
    Public Sub ColorMax()
        If _rc > _gc Then
            If _rc < _bc Then
                maxval = _bc
                CompMax = MB_Color.BLUE
            Else
                maxval = _rc
                CompMax = MB_Color.RED
            End If
        ElseIf _gc < _bc Then
            maxval = _bc
            CompMax = MB_Color.BLUE
        Else
            maxval = _gc
            CompMax = MB_Color.GREEN
        End If
    End Sub

    ''' <summary>
    ''' Mirrors ColorMax with the comparisons reversed; equal red and green falls through to the
    ''' green/blue test.
    ''' </summary>
    Public Sub ColorMin()
        If _rc < _gc Then
            If _rc > _bc Then
                minval = _bc
                CompMain = MB_Color.BLUE
            Else
                minval = _rc
                CompMain = MB_Color.RED
            End If
        ElseIf _gc > _bc Then
            minval = _bc
            CompMain = MB_Color.BLUE
        Else
            minval = _gc
            CompMain = MB_Color.GREEN
        End If
    End Sub

    Public Function GetBrightness() As Integer
        ColorMax()
        ' Value is the largest channel as a percentage, rounded by CInt; for example, maxval 128
        ' gives 50.2, so 50.
        Return CInt(100 * maxval / 255)
    End Function

    Public Function GetSaturation() As Integer

        ColorMax()
        ColorMin()

        If CompMax = MB_Color.NONE Then
            Return 0
        End If

        ' Saturation is (1 - min/max)*100 computed in Decimal and rounded by Convert.ToUInt16. For
        ' example, (200, 100, 50) gives 1 - 50/200 = 0.75, so 75. Equal channels, black included,
        ' return 0 without dividing by a zero max.
        If maxval <> minval Then
            Dim val As Double = Convert.ToDouble(New Decimal(minval) / New Decimal(maxval))
            val = Convert.ToDouble(1 - New Decimal(val))
            val = Convert.ToDouble(New Decimal(val) * 100)
            Return Convert.ToUInt16(val)
        Else
            Return 0
        End If

    End Function

    Public Function GetHue() As Integer

        ColorMax()
        ColorMin()

        ' Grey has no hue, and returning here keeps the divisions below from dividing by zero.
        If maxval = minval Then
            Return 0
        End If

        ' Each branch offsets from its dominant primary (0, 120 or 240) by 60 times the difference
        ' of the other two channels over the range. For example, (255, 128, 0) has red as max:
        ' (128-0)/255*60 = 30.1, rounded to 30.
        If CompMax = MB_Color.RED Then
            If GC >= BC Then
                Dim divident As Decimal = New Decimal(GC - BC) / New Decimal(maxval - minval)
                Return Convert.ToUInt16(New Decimal(60) * divident)
            Else
                Dim divident As Decimal = New Decimal(BC - GC) / New Decimal(maxval - minval)
                divident = New Decimal(60) * divident
                Return Convert.ToUInt16(New Decimal(360) - divident)
            End If

        ElseIf CompMax = MB_Color.GREEN Then
            If BC >= RC Then
                Dim divident As Decimal = New Decimal(BC - RC) / New Decimal(maxval - minval)
                divident = New Decimal(60) * divident
                Return Convert.ToUInt16(New Decimal(120) + divident)
            Else
                Dim divident As Decimal = New Decimal(RC - BC) / New Decimal(maxval - minval)
                divident = New Decimal(60) * divident
                Return Convert.ToUInt16(New Decimal(120) - divident)
            End If

        ElseIf CompMax = MB_Color.BLUE Then
            If RC >= GC Then
                Dim divident As Decimal = New Decimal(RC - GC) / New Decimal(maxval - minval)
                divident = New Decimal(60) * divident
                Return Convert.ToUInt16(New Decimal(240) + divident)
            Else
                Dim divident As Decimal = New Decimal(GC - RC) / New Decimal(maxval - minval)
                divident = New Decimal(60) * divident
                Return Convert.ToUInt16(New Decimal(240) - divident)
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Only the stored value changes, clamped to 0..100; RGB follows at the next GetColor.
    ''' </summary>
    Public Sub SetBrightness(ByVal val As Integer)
        VC = val
    End Sub
End Class
