''' <summary>
''' Progress indicator that the forms place over their grids while they load: a bar from MinValue
''' to MaxValue, with the percentage written on it when ShowPorcentage is set.
''' </summary>
Public Class XtraProgressControl
    Inherits Control

    Private m_MinValue As Integer
    Private m_MaxValue As Integer = 100
    Private m_Value As Integer

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        Size = New Size(106, 24)
    End Sub

    Public Property MinValue As Integer
        Get
            Return m_MinValue
        End Get
        Set(value As Integer)
            m_MinValue = value
            Invalidate()
        End Set
    End Property

    Public Property MaxValue As Integer
        Get
            Return m_MaxValue
        End Get
        Set(value As Integer)
            m_MaxValue = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The position, kept between MinValue and MaxValue.
    ''' </summary>
    Public Property Value As Integer
        Get
            Return m_Value
        End Get
        Set(value As Integer)
            m_Value = Math.Max(m_MinValue, Math.Min(m_MaxValue, value))
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Amount PerformStep adds to Value.
    ''' </summary>
    Public Property [Step] As Integer

    Public Property ShowPorcentage As Boolean

    Public Sub PerformStep()
        Value += [Step]
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim range As Integer = Math.Max(1, m_MaxValue - m_MinValue)
        Dim fraction As Double = (m_Value - m_MinValue) / range
        e.Graphics.Clear(BackColor)
        e.Graphics.FillRectangle(SystemBrushes.Highlight, 0, 0, CInt(Width * fraction), Height)
        e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
        If ShowPorcentage Then
            TextRenderer.DrawText(e.Graphics, String.Format("{0:0}%", fraction * 100), Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End If
    End Sub

End Class
