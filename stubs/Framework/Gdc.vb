' Plain stand-ins for the maker's shared GDC library, which can't be had: the shared parameter
' validation (it checks nothing) and the current-output chart (a straight line). See README.md.
Imports IKS.DTM.PrivateFunctions

Namespace GDC.Tools

    Public Class CValidation
        Public Shared Function GDCParameterValidation(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
            Return True
        End Function
    End Class

End Namespace

Namespace GDC.GUI.Controls

    ''' <summary>Draws the line from (Value0Percent, Current0Percent) to (Value100Percent, Current100Percent).</summary>
    Public Class CGDCCurrentOutput
        Inherits UserControl

        Public Enum ePolarity
            NoReverseBelowLFC
            NoReverse
            Inverted
            TwoPoint
        End Enum

        Private m_Current0Percent As Double
        Private m_Current100Percent As Double
        Private m_Value0Percent As Double
        Private m_Value100Percent As Double
        Private m_XAxisUnit As String = ""

        Public Property CurrentMin() As Double
        Public Property CurrentMax() As Double
        Public Property ErrorCurrent() As Double
        Public Property Polarity() As ePolarity
        Public Property RangeMin() As Double
        Public Property RangeMax() As Double
        Public Property LFC() As Double
        Public Property LFCHyst() As Double
        Public Property ToolTipTextErrorCurrent() As String
        Public Property ToolTipTextCurrent0Percent() As String
        Public Property ToolTipTextCurrent100Percent() As String

        Public Property Current0Percent() As Double
            Get
                Return m_Current0Percent
            End Get
            Set(ByVal a_value As Double)
                m_Current0Percent = a_value
                Invalidate()
            End Set
        End Property

        Public Property Current100Percent() As Double
            Get
                Return m_Current100Percent
            End Get
            Set(ByVal a_value As Double)
                m_Current100Percent = a_value
                Invalidate()
            End Set
        End Property

        Public Property Value0Percent() As Double
            Get
                Return m_Value0Percent
            End Get
            Set(ByVal a_value As Double)
                m_Value0Percent = a_value
                Invalidate()
            End Set
        End Property

        Public Property Value100Percent() As Double
            Get
                Return m_Value100Percent
            End Get
            Set(ByVal a_value As Double)
                m_Value100Percent = a_value
                Invalidate()
            End Set
        End Property

        Public Property XAxisUnit() As String
            Get
                Return m_XAxisUnit
            End Get
            Set(ByVal a_value As String)
                m_XAxisUnit = a_value
                Invalidate()
            End Set
        End Property

        Public Sub New()
            BackColor = Color.White
            DoubleBuffered = True
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim area As New Rectangle(40, 10, Width - 60, Height - 40)
            e.Graphics.DrawRectangle(Pens.Gray, area)
            e.Graphics.DrawLine(Pens.Blue, area.Left, area.Bottom, area.Right, area.Top)
            e.Graphics.DrawString(String.Format("{0} mA", Current0Percent), Font, Brushes.Black, 0, area.Bottom - 10)
            e.Graphics.DrawString(String.Format("{0} mA", Current100Percent), Font, Brushes.Black, 0, area.Top)
            e.Graphics.DrawString(String.Format("{0} {1}", Value0Percent, XAxisUnit), Font, Brushes.Black, area.Left, area.Bottom + 4)
            e.Graphics.DrawString(String.Format("{0} {1}", Value100Percent, XAxisUnit), Font, Brushes.Black, area.Right - 60, area.Bottom + 4)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            Invalidate()
        End Sub
    End Class

End Namespace
