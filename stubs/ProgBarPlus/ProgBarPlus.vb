' Stand-in for the AMTWebEditNET.ProgBarPlus progress bar (pb in fChooseSharePointList): it takes
' every property the designer sets, and while Visible a timer moves a hatch-filled bar of
' BarLengthValue percent of the width back and forth (the Cylon bar the designer asks for).
' The other appearance properties are kept but not drawn.
Imports System.Drawing.Drawing2D

Public Class ProgBarPlus
    Inherits Control

    Public Enum eBarLength
        Percentage
    End Enum

    Public Enum eBarStyle
        HatchFilled
    End Enum

    Public Enum eBarType
        Cylon
    End Enum

    Public Enum eCornersApply
        All
    End Enum

    Public Enum eFillDirection
        Left
    End Enum

    Public Enum eOrientation
        Horizontal
    End Enum

    Public Enum eShape
        Rectangle
    End Enum

    Public Enum eRotateText
        __0
    End Enum

    Public Enum eTextPlacement
        Center
    End Enum

    Public Enum eTextShow
        PercentageOfComplete
    End Enum

    Public BarColorBlend As cBlendItems
    Public BarColorSolid As Color
    Public BarColorSolidB As Color
    Public BarLength As eBarLength
    Public BarLengthValue As Short
    Public BarPadding As Padding
    Public BarStyleFill As eBarStyle
    Public BarStyleHatch As HatchStyle
    Public BarStyleLinear As LinearGradientMode
    Public BarStyleTexture As Image
    Public BarStyleWrapMode As WrapMode
    Public BarType As eBarType
    Public BorderWidth As Short
    Public ReadOnly Corners As New cCorners
    Public CornersApply As eCornersApply
    Public CylonInterval As Short
    ''' <summary>
    ''' Pixels the bar moves at each tick of the timer.
    ''' </summary>
    Public CylonMove As Single
    Public CylonRun As Boolean
    Public FillDirection As eFillDirection
    Public FocalPoints As cFocalPoints
    Public Orientation As eOrientation
    Public Shape As eShape
    Public ShapeTextFont As Font
    Public ShapeTextRotate As eRotateText
    Public TextAlignment As StringAlignment
    Public TextAlignmentVert As StringAlignment
    Public TextPlacement As eTextPlacement
    Public TextRotate As eRotateText
    Public TextShow As eTextShow
    Public Value As Integer

    Private WithEvents tmrMove As New Timer
    Private sngPos As Single
    Private sngStep As Single = 1

    Public Sub New()
        DoubleBuffered = True
        tmrMove.Interval = 25
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        tmrMove.Enabled = Visible And CylonRun
    End Sub

    Private Sub tmrMove_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrMove.Tick
        Dim sngBar As Single = Width * BarLengthValue / 100

        sngPos += sngStep * CylonMove
        If sngPos <= 0 Or sngPos + sngBar >= Width Then sngStep = -sngStep
        sngPos = Math.Max(0, Math.Min(sngPos, Width - sngBar))
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using objBrush As New HatchBrush(BarStyleHatch, BarColorSolid, BarColorSolidB)
            e.Graphics.FillRectangle(objBrush, sngPos, 0, CSng(Width * BarLengthValue / 100), Height)
        End Using
        If BorderWidth > 0 Then
            Using objPen As New Pen(BarColorSolid, BorderWidth)
                e.Graphics.DrawRectangle(objPen, 0, 0, Width - BorderWidth, Height - BorderWidth)
            End Using
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then tmrMove.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

''' <summary>
''' Corner radii of the bar; kept, not drawn.
''' </summary>
Public Class cCorners
    Public All As Short
    Public LowerLeft As Short
    Public LowerRight As Short
    Public UpperLeft As Short
    Public UpperRight As Short
End Class

''' <summary>
''' Colours and positions of a blended bar fill; kept, not drawn.
''' </summary>
Public Class cBlendItems
    Public iColor As Color()
    Public iPoint As Single()
End Class

''' <summary>
''' Centre and focus of a path-gradient fill; kept, not drawn.
''' </summary>
Public Class cFocalPoints
    Public CenterPoint As PointF
    Public FocusScales As PointF
End Class
