Imports System.Drawing.Drawing2D

Namespace App.Painting
    ''' <summary>
    ''' A panel that paints a gradient from its start colour to its end colour.
    ''' </summary>
    Friend Class GradientPanel
        Inherits Panel
        ''' <summary>
        ''' Both colours default to white, so an enabled gradient looks flat until at least one
        ''' colour is set.
        ''' </summary>
        Private m_StartColor As Color = Color.White
        Private m_EndColor As Color = Color.White
        ''' <summary>
        ''' All flags default to False, so the gradient is off and the base background paints until
        ''' SetGradientEnabled(True).
        ''' </summary>
        Private m_Reversed, m_Diagonal, m_Horizontal, m_GradientEnabled, m_BellShaped As Boolean

        Public Sub New()
            ' ResizeRedraw repaints the whole panel on resize, which is needed because the brush
            ' spans the full client rectangle. Double buffering limits flicker.
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Function GetStartColor() As Color
            Return m_StartColor
        End Function
        Public Sub SetStartColor(ByVal value As Color)
            m_StartColor = value : Invalidate()
        End Sub
        Public Function GetEndColor() As Color
            Return m_EndColor
        End Function
        Public Sub SetEndColor(ByVal value As Color)
            m_EndColor = value : Invalidate()
        End Sub
        Public Sub SetReversed(ByVal value As Boolean)
            m_Reversed = value : Invalidate()
        End Sub
        Public Sub SetDiagonal(ByVal value As Boolean)
            m_Diagonal = value : Invalidate()
        End Sub
        Public Sub SetHorizontal(ByVal value As Boolean)
            m_Horizontal = value : Invalidate()
        End Sub
        Public Sub SetGradientEnabled(ByVal value As Boolean)
            m_GradientEnabled = value : Invalidate()
        End Sub
        Public Sub SetBellShaped(ByVal value As Boolean)
            m_BellShaped = value : Invalidate()
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            ' A zero width or height would give LinearGradientBrush an empty rectangle, which it
            ' rejects, so the base painting is used instead.
            If Not m_GradientEnabled OrElse Width = 0 OrElse Height = 0 Then
                MyBase.OnPaintBackground(e)
                Return
            End If
            ' Diagonal takes precedence over Horizontal. 45 runs from top-left to bottom-right, 0
            ' from left to right, and 90 from top to bottom.
            Dim angle As Single = If(m_Diagonal, 45.0F, If(m_Horizontal, 0.0F, 90.0F))
            Dim first As Color = If(m_Reversed, m_EndColor, m_StartColor)
            Dim last As Color = If(m_Reversed, m_StartColor, m_EndColor)
            Using brush As New LinearGradientBrush(ClientRectangle, first, last, angle)
                ' A bell shape with focus 0.5 puts the last colour at the centre and fades to the
                ' first colour at both edges.
                If m_BellShaped Then brush.SetSigmaBellShape(0.5F)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        End Sub
    End Class
End Namespace
