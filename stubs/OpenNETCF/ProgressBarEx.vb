' Stands in for OpenNETCF.Windows.Forms.ProgressBarEx and its enums GradiantDrawMode and
' ProgressBarExStyle (OpenNETCF Smart Device Framework): a control that draws a striped gradient bar.

Namespace OpenNETCF.Windows.Forms

    Public Enum GradiantDrawMode
        ''' <summary>The bar's colour runs from BarColor at the left to BarGradientColor at the right.</summary>
        Horizontal
    End Enum

    Public Enum ProgressBarExStyle
        ''' <summary>The bar is broken into blocks with gaps of the back colour.</summary>
        Stripes
    End Enum

    Public Class ProgressBarEx
        Inherits System.Windows.Forms.Control

        Private mMinimum As Integer = 0
        Private mMaximum As Integer = 100
        Private mValue As Integer = 0
        Private mStep As Integer = 10
        Private mBarColor As Color = SystemColors.Highlight
        Private mBarGradientColor As Color = Color.White
        Private mBorderColor As Color = Color.Black
        Private mBorderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Private mDrawMode As GradiantDrawMode = GradiantDrawMode.Horizontal
        Private mStyle As ProgressBarExStyle = ProgressBarExStyle.Stripes
        Private mShowPercent As Boolean = False
        Private mShowValue As Boolean = False

        Public Sub New()
            Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint Or System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or _
                        System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer Or System.Windows.Forms.ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Minimum() As Integer
            Get
                Return mMinimum
            End Get
            Set(ByVal value As Integer)
                mMinimum = value
                If mMaximum < value Then mMaximum = value
                Me.Value = mValue
            End Set
        End Property

        Public Property Maximum() As Integer
            Get
                Return mMaximum
            End Get
            Set(ByVal value As Integer)
                mMaximum = value
                If mMinimum > value Then mMinimum = value
                Me.Value = mValue
            End Set
        End Property

        ''' <summary>
        ''' A value outside Minimum..Maximum is taken as the nearer end; never throws.
        ''' </summary>
        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal value As Integer)
                mValue = Math.Max(mMinimum, Math.Min(mMaximum, value))
                Me.Invalidate()
            End Set
        End Property

        Public Property [Step]() As Integer
            Get
                Return mStep
            End Get
            Set(ByVal value As Integer)
                mStep = value
            End Set
        End Property

        Public Property BarColor() As Color
            Get
                Return mBarColor
            End Get
            Set(ByVal value As Color)
                mBarColor = value
                Me.Invalidate()
            End Set
        End Property

        Public Property BarGradientColor() As Color
            Get
                Return mBarGradientColor
            End Get
            Set(ByVal value As Color)
                mBarGradientColor = value
                Me.Invalidate()
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return mBorderColor
            End Get
            Set(ByVal value As Color)
                mBorderColor = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' None: no border; any other style: a one-pixel border in BorderColor.
        ''' </summary>
        Public Property BorderStyle() As System.Windows.Forms.BorderStyle
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As System.Windows.Forms.BorderStyle)
                mBorderStyle = value
                Me.Invalidate()
            End Set
        End Property

        Public Property GradiantDrawMode() As GradiantDrawMode
            Get
                Return mDrawMode
            End Get
            Set(ByVal value As GradiantDrawMode)
                mDrawMode = value
                Me.Invalidate()
            End Set
        End Property

        Public Property ProgressBarExStyle() As ProgressBarExStyle
            Get
                Return mStyle
            End Get
            Set(ByVal value As ProgressBarExStyle)
                mStyle = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Shows e.g. "25%" in the middle of the bar.
        ''' </summary>
        Public Property ShowPercentValueText() As Boolean
            Get
                Return mShowPercent
            End Get
            Set(ByVal value As Boolean)
                mShowPercent = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Shows Value in the middle of the bar.
        ''' </summary>
        Public Property ShowValueText() As Boolean
            Get
                Return mShowValue
            End Get
            Set(ByVal value As Boolean)
                mShowValue = value
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(Me.BackColor)
            Dim inner As Rectangle = Me.ClientRectangle
            If mBorderStyle <> System.Windows.Forms.BorderStyle.None Then
                Using pen As New Pen(mBorderColor)
                    g.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
                End Using
                inner.Inflate(-2, -2)
            End If
            If inner.Width <= 0 OrElse inner.Height <= 0 Then Exit Sub

            Dim range As Integer = Math.Max(1, mMaximum - mMinimum)
            Dim fill As Integer = CInt(CLng(inner.Width) * (mValue - mMinimum) \ range)
            If fill > 0 Then
                Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(inner, mBarColor, mBarGradientColor, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
                    g.FillRectangle(brush, inner.X, inner.Y, fill, inner.Height)
                End Using
                ' Stripes: blocks of about the bar's height with 2-pixel gaps.
                Dim block As Integer = Math.Max(4, inner.Height)
                Using gap As New SolidBrush(Me.BackColor)
                    Dim x As Integer
                    For x = inner.X + block - 2 To inner.X + fill - 1 Step block
                        g.FillRectangle(gap, x, inner.Y, 2, inner.Height)
                    Next
                End Using
            End If

            Dim text As String = ""
            If mShowPercent Then
                text = CInt(100L * (mValue - mMinimum) \ range) & "%"
            ElseIf mShowValue Then
                text = mValue.ToString
            End If
            If text <> "" Then
                Using format As New StringFormat
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Center
                    Using brush As New SolidBrush(Me.ForeColor)
                        g.DrawString(text, Me.Font, brush, RectangleF.op_Implicit(Me.ClientRectangle), format)
                    End Using
                End Using
            End If
        End Sub

    End Class

End Namespace
