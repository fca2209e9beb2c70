Namespace Global.UserControl

    ''' <summary>
    ''' One config value in a row: name, NumericUpDown, TrackBar, range text. Setting CValue or
    ''' moving either control updates the others and raises CValueChange.
    ''' </summary>
    Public Class EditConfig_
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' CTrackBar shows the slider; CNone hides it through CViewStyle. The value and
        ''' NumericUpDown work the same either way.
        ''' </summary>
        Public Enum CVType
            CTrackBar
            CNone
        End Enum

        ''' <summary>
        ''' Raised on every CValue assignment, even when the value did not change. Limit changes
        ''' only reclamp through ShowValue and do not raise it.
        ''' </summary>
        Public Event CValueChange(ByVal sender As Object, ByVal e As EventArgs)

        Private LblName As New Label
        Private Num As New NumericUpDown
        Private Track As New TrackBar
        Private LblRange As New Label
        ''' <summary>
        ''' The number limits and slider limits both default to 0 to 100.
        ''' </summary>
        Private mValue, mNumMin, mTrackMin As Long
        Private mNumMax As Long = 100
        Private mTrackMax As Long = 100
        ''' <summary>
        ''' Extra horizontal offsets added by Arrange to the NumericUpDown and the range label.
        ''' </summary>
        Private mNumRightMove, mRangeRightMove As Long
        Private mViewStyle As CVType
        ' Set while the controls are synced from code, so their own change events are ignored.
        Private Busy As Boolean

        Public CNTScale As Long = 1
        Public CUnit As String = ""
        Public CView As String = ""

        ''' <summary>
        ''' The sizes are set before Arrange, because Arrange places the slider from Num.Right and
        ''' the range label from Track.Right. The handlers are attached last, so building the
        ''' control raises no CValueChange.
        ''' </summary>
        Public Sub New()
            LblName.AutoSize = True
            LblName.ForeColor = Color.Black
            Track.AutoSize = False
            Track.TickStyle = TickStyle.None
            Track.Size = New Size(300, 29)
            Num.Width = 80
            LblRange.AutoSize = True
            Controls.AddRange(New Control() {LblName, Num, Track, LblRange})
            Size = New Size(675, 29)
            Arrange()
            AddHandler Num.ValueChanged, AddressOf Num_ValueChanged
            AddHandler Track.ValueChanged, AddressOf Track_ValueChanged
        End Sub

        ''' <summary>
        ''' With mNumRightMove 20, Num sits at x 160 and ends at 240. The slider then starts at 250
        ''' and ends at 550, and the range label goes to 575 plus mRangeRightMove.
        ''' </summary>
        Private Sub Arrange()
            LblName.Location = New Point(0, 8)
            Num.Location = New Point(CInt(140 + mNumRightMove), 3)
            Track.Location = New Point(Num.Right + 10, 0)
            LblRange.Location = New Point(CInt(Track.Right + 25 + mRangeRightMove), 8)
        End Sub

        Public Property CName() As String
            Get
                Return LblName.Text
            End Get
            Set(ByVal value As String)
                LblName.Text = value
            End Set
        End Property

        Public Property CRange() As String
            Get
                Return LblRange.Text
            End Get
            Set(ByVal value As String)
                LblRange.Text = value
            End Set
        End Property

        Public Property CNumRightMove() As Long
            Get
                Return mNumRightMove
            End Get
            Set(ByVal value As Long)
                mNumRightMove = value
                Arrange()
            End Set
        End Property

        Public Property CRangeRightMove() As Long
            Get
                Return mRangeRightMove
            End Get
            Set(ByVal value As Long)
                mRangeRightMove = value
                Arrange()
            End Set
        End Property

        ''' <summary>
        ''' Num.Increment is Decimal, so the getter rounds it with CInt. This sets the arrow step
        ''' only and does not change the slider's step.
        ''' </summary>
        Public Property CNumIncrement() As Integer
            Get
                Return CInt(Num.Increment)
            End Get
            Set(ByVal value As Integer)
                Num.Increment = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal places shown in the NumericUpDown.
        ''' </summary>
        Public Property CNumPoint() As Integer
            Get
                Return Num.DecimalPlaces
            End Get
            Set(ByVal value As Integer)
                Num.DecimalPlaces = value
            End Set
        End Property

        Public Property CNumMin() As Long
            Get
                Return mNumMin
            End Get
            Set(ByVal value As Long)
                ' Each limit setter runs SetLimits, which reclamps the current value immediately.
                mNumMin = value
                SetLimits()
            End Set
        End Property

        Public Property CNumMax() As Long
            Get
                Return mNumMax
            End Get
            Set(ByVal value As Long)
                mNumMax = value
                SetLimits()
            End Set
        End Property

        Public Property CTrackMin() As Long
            Get
                Return mTrackMin
            End Get
            Set(ByVal value As Long)
                mTrackMin = value
                SetLimits()
            End Set
        End Property

        Public Property CTrackMax() As Long
            Get
                Return mTrackMax
            End Get
            Set(ByVal value As Long)
                mTrackMax = value
                SetLimits()
            End Set
        End Property

        Public Property CViewStyle() As CVType
            Get
                Return mViewStyle
            End Get
            Set(ByVal value As CVType)
                mViewStyle = value
                ' The slider is visible only for CTrackBar.
                Track.Visible = (value = CVType.CTrackBar)
            End Set
        End Property

        ''' <summary>
        ''' Kept between CNumMin and CNumMax.
        ''' </summary>
        Public Property CValue() As Long
            Get
                Return mValue
            End Get
            Set(ByVal value As Long)
                ' The raw value is stored first, then ShowValue clamps it. Setting 150 with limits
                ' 0 to 100 leaves CValue at 100.
                mValue = value
                ShowValue()
                RaiseEvent CValueChange(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Limits may arrive in any order (the designer sets them alphabetically): the lower one
        ''' is set last, after the range was opened wide, so Minimum never passes Maximum.
        ''' </summary>
        Private Sub SetLimits()
            ' Busy keeps the controls' own ValueChanged handlers from calling CValue while the
            ' limits move their values. Math.Max and Math.Min allow swapped limits: CNumMin 100
            ' with CNumMax 10 gives a range of 10 to 100.
            Busy = True
            Num.Minimum = Decimal.MinValue
            Num.Maximum = Math.Max(mNumMin, mNumMax)
            Num.Minimum = Math.Min(mNumMin, mNumMax)
            Track.Minimum = Integer.MinValue
            ' The slider limits are converted with CInt, so a Long outside the Integer range
            ' throws OverflowException.
            Track.Maximum = CInt(Math.Max(mTrackMin, mTrackMax))
            Track.Minimum = CInt(Math.Min(mTrackMin, mTrackMax))
            Busy = False
            ShowValue()
        End Sub

        Private Sub ShowValue()
            ' The value is clamped only to the number box's range. The slider is clamped
            ' separately to its own range, so with a slider range of 0 to 50 and a value of 80,
            ' the box shows 80 and the slider sits at 50.
            mValue = Math.Max(Num.Minimum, Math.Min(Num.Maximum, mValue))
            Busy = True
            Num.Value = mValue
            Track.Value = CInt(Math.Max(Track.Minimum, Math.Min(Track.Maximum, mValue)))
            Busy = False
        End Sub

        Private Sub Num_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' A user edit sets CValue, and its ShowValue moves the slider while Busy is set. This
            ' stops Track_ValueChanged from feeding the value back in a loop.
            If Not Busy Then CValue = CLng(Num.Value)
        End Sub

        Private Sub Track_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' A slider position outside the number box's range is clamped by the CValue setter.
            If Not Busy Then CValue = Track.Value
        End Sub
    End Class
End Namespace
