' Stand-in for the AMTWebEditNET ProgBarPlus progress bar (fMain, fLicense, mDBCode): only the
' properties the designers set. It draws Value between Min and Max, and while CylonRun is True a
' block of BarLengthValue percent of the width moves to and fro by CylonMove pixels every
' CylonInterval x 10 ms.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace AMTWebEditNET

    Public Class cBlendItems
        Public Property iColor As Color() = {Color.Navy, Color.Blue}
        Public Property iPoint As Single() = {0, 1}
    End Class

    Public Class cFocalPoints
        Public Property CenterPoint As PointF
        Public Property FocusScales As PointF
    End Class

    Public Class cCorners
        Public Property All As Short
        Public Property LowerLeft As Short
        Public Property LowerRight As Short
        Public Property UpperLeft As Short
        Public Property UpperRight As Short
    End Class

    Public Class ProgBarPlus
        Inherits Control

        Public Enum eBarStyle
            LinearGradient
            Texture
        End Enum

        Public Enum eBarType
            Cylon
        End Enum

        Private WithEvents tmrCylon As New Timer
        Private sngCylonPosition As Single
        Private sngCylonStep As Single = 1
        Private blnCylonRun As Boolean
        Private intValue As Integer

        Public Property BarColorBlend As New cBlendItems
        Public Property BarColorSolid As Color = Color.Blue
        Public Property BarColorSolidB As Color = Color.White
        Public Property BarLengthValue As Short = 25
        Public Property BarPadding As Padding
        Public Property BarStyleFill As eBarStyle
        Public Property BarStyleHatch As HatchStyle
        Public Property BarStyleLinear As LinearGradientMode
        Public Property BarStyleTexture As Image
        Public Property BarType As eBarType
        Public Property BorderWidth As Short = 1
        Public ReadOnly Property Corners As New cCorners
        Public Property CylonInterval As Short = 2
        Public Property CylonMove As Single = 3
        Public Property FocalPoints As New cFocalPoints
        Public Property ShapeTextFont As Font
        Public Property Min As Integer
        Public Property Max As Integer = 100

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Value As Integer
            Get
                Return intValue
            End Get
            Set(value As Integer)
                Dim intOldLength = BarLength()
                intValue = value
                ' Redrawn only when the drawn length changes: an export sets Value once a row.
                If BarLength() <> intOldLength Then Invalidate()
            End Set
        End Property

        Private Function BarLength() As Integer
            Return CInt(If(Max > Min, Math.Max(0, Math.Min(1, (intValue - Min) / CSng(Max - Min))), 0) * Width)
        End Function

        Public Property CylonRun As Boolean
            Get
                Return blnCylonRun
            End Get
            Set(value As Boolean)
                blnCylonRun = value
                tmrCylon.Interval = Math.Max(1, CInt(CylonInterval)) * 10
                tmrCylon.Enabled = value
                Invalidate()
            End Set
        End Property

        Private Sub tmrCylon_Tick(sender As Object, e As EventArgs) Handles tmrCylon.Tick
            If Not Visible Then Return
            Dim sngBlock = Width * BarLengthValue / 100.0!
            sngCylonPosition += sngCylonStep * CylonMove
            If sngCylonPosition < 0 OrElse sngCylonPosition + sngBlock > Width Then sngCylonStep = -sngCylonStep
            sngCylonPosition = Math.Max(0, Math.Min(sngCylonPosition, Width - sngBlock))
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim rctBar = Rectangle.FromLTRB(BarPadding.Left, BarPadding.Top, Width - BarPadding.Right, Height - BarPadding.Bottom)
            If rctBar.Width <= 0 OrElse rctBar.Height <= 0 Then Return
            Using objBack As New SolidBrush(BarColorSolidB)
                e.Graphics.FillRectangle(objBack, rctBar)
            End Using
            Dim sngShare = If(Max > Min, Math.Max(0, Math.Min(1, (Value - Min) / CSng(Max - Min))), 0)
            FillBar(e.Graphics, New RectangleF(rctBar.X, rctBar.Y, rctBar.Width * sngShare, rctBar.Height))
            If blnCylonRun Then FillBar(e.Graphics, New RectangleF(rctBar.X + sngCylonPosition, rctBar.Y, Width * BarLengthValue / 100.0!, rctBar.Height))
            If BorderWidth > 0 Then
                Using objPen As New Pen(BarColorSolid, BorderWidth)
                    e.Graphics.DrawRectangle(objPen, rctBar.X, rctBar.Y, rctBar.Width - 1, rctBar.Height - 1)
                End Using
            End If
        End Sub

        ' LinearGradient blends the BarColorBlend colours; Texture paints the hatch of BarColorSolid on
        ' BarColorSolidB (the designers set BarStyleTexture only to Nothing, so no picture is drawn).
        Private Sub FillBar(objGraphics As Graphics, rctFill As RectangleF)
            If rctFill.Width < 1 Then Return
            Dim objBrush As Brush
            If BarStyleFill = eBarStyle.LinearGradient Then
                Dim objGradient As New LinearGradientBrush(rctFill, BarColorSolid, BarColorSolidB, BarStyleLinear)
                objGradient.InterpolationColors = New ColorBlend With {.Colors = BarColorBlend.iColor, .Positions = BarColorBlend.iPoint}
                objBrush = objGradient
            Else
                objBrush = New HatchBrush(BarStyleHatch, BarColorSolid, BarColorSolidB)
            End If
            objGraphics.FillRectangle(objBrush, rctFill)
            objBrush.Dispose()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then tmrCylon.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
