Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace EvdaLia
''' <summary>
''' Draws shapes, lines, dots, images and text onto the caller's bitmap, using the start and end
''' points set through the Mouse properties. Each drawing method draws on the bitmap passed in and
''' returns that same instance. It returns Nothing when a required bitmap is Nothing.
''' Graphics.FromImage throws for bitmaps with an indexed pixel format.
''' </summary>
Public Class Bits

    Private m_SX As Integer
    Private m_SY As Integer
    Private m_EX As Integer
    Private m_EY As Integer
    ''' <summary>
    ''' Scratch box that each shape method fully rewrites before use, so nothing carries over
    ''' between calls.
    ''' </summary>
    Private m_Rect As Rectangle = New Rectangle(0, 0, 0, 0)
    ''' <summary>
    ''' Holds the Graphics of the shape call in progress, which disposes it before returning; the
    ''' line, freehand and text methods declare a local G and leave this field alone.
    ''' </summary>
    Dim G As Graphics

#Region "Color Circles"

    ''' <summary>
    ''' Outlines the ellipse inscribed in the box running from the start point to the end point. The
    ''' pen straddles the edge, so half the stroke width lies outside the box.
    ''' </summary>
    Public Function ColorCircle(ByVal Bitmap As Bitmap, ByVal StrokeColor As Color, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing Then

            ' A width of 0 still draws a one-pixel line in GDI+.
            Dim P As Pen = New Pen(StrokeColor)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = m_SX
            m_Rect.Y = m_SY
            ' The box is not normalized, so an end point left of or above the start gives a
            ' negative width or height.
            m_Rect.Width = m_EX - m_Rect.X
            m_Rect.Height = m_EY - m_Rect.Y

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Draw the circle
            G.DrawEllipse(P, m_Rect)

            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    ''' <summary>
    ''' Grid variant: the corner snaps to the nearest grid line, then the span from that corner is
    ''' snapped separately. A grid size of zero throws DivideByZeroException from Mod.
    ''' </summary>
    Public Function ColorCircle(ByVal Bitmap As Bitmap, ByVal Color As Color, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim P As Pen = New Pen(Color)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(m_SX, GridWidth)
            m_Rect.Y = GridY(m_SY, GridHeight)
            ' The span is measured from the snapped corner, so the far edge also lands on a grid
            ' line. Example with grid 10: start 13 snaps to 10, end 58 leaves a span of 48, which
            ' snaps to 50, putting the far edge at 60.
            m_Rect.Width = GridX(m_EX - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(m_EY - m_Rect.Y, GridHeight)

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Draw the circle
            G.DrawEllipse(P, m_Rect)

            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function ColorFillCircle(ByVal Bitmap As Bitmap, ByVal Color As Color) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim SB As SolidBrush = New SolidBrush(Color)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = m_SX
            m_Rect.Y = m_SY
            m_Rect.Width = m_EX - m_Rect.X
            m_Rect.Height = m_EY - m_Rect.Y

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fill the circle
            G.FillEllipse(SB, m_Rect)

            SB.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function ColorFillCircle(ByVal Bitmap As Bitmap, ByVal Color As Color, ByVal GridWidth As Integer, ByVal GridHeight As Integer) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim SB As SolidBrush = New SolidBrush(Color)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(m_SX, GridWidth)
            m_Rect.Y = GridY(m_SY, GridHeight)
            m_Rect.Width = GridX(m_EX - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(m_EY - m_Rect.Y, GridHeight)

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fill the circle
            G.FillEllipse(SB, m_Rect)

            SB.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

#End Region

#Region "Color Boxes"

    ''' <summary>
    ''' No smoothing mode is set here, so box edges are drawn without antialiasing, unlike the
    ''' ellipses and lines.
    ''' </summary>
    Public Function ColorBox(ByVal Bitmap As Bitmap, ByVal StrokeColor As Color, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim P As Pen = New Pen(StrokeColor)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = Math.Min(m_SX, m_EX)
            m_Rect.Y = Math.Min(m_SY, m_EY)
            m_Rect.Width = Math.Max(m_SX, m_EX) - m_Rect.X
            m_Rect.Height = Math.Max(m_SY, m_EY) - m_Rect.Y

            ' Draw Rectangle
            G.DrawRectangle(P, m_Rect)

            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function ColorBox(ByVal Bitmap As Bitmap, ByVal Color As Color, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim P As Pen = New Pen(Color)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(Math.Min(m_SX, m_EX), GridWidth)
            m_Rect.Y = GridY(Math.Min(m_SY, m_EY), GridHeight)
            m_Rect.Width = GridX(Math.Max(m_SX, m_EX) - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(Math.Max(m_SY, m_EY) - m_Rect.Y, GridHeight)

            ' Draw Rectangle
            G.DrawRectangle(P, m_Rect)

            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    ''' <summary>
    ''' TextureBrush tiles its image from the bitmap origin, not from the shape, so neighbouring
    ''' shapes show one continuous pattern.
    ''' </summary>
    Public Function TextureCircle(ByVal Bitmap As Bitmap, ByVal TexBitmap As Bitmap, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexBitmap Is Nothing Then

            Dim B As TextureBrush = New TextureBrush(TexBitmap)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = m_SX
            m_Rect.Y = m_SY
            m_Rect.Width = m_EX - m_Rect.X
            m_Rect.Height = m_EY - m_Rect.Y

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Draw the circle
            G.DrawEllipse(P, m_Rect)

            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureCircle(ByVal Bitmap As Bitmap, ByVal TexBitmap As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexBitmap Is Nothing Then

            Dim B As TextureBrush = New TextureBrush(TexBitmap)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(m_SX, GridWidth)
            m_Rect.Y = GridY(m_SY, GridHeight)
            m_Rect.Width = GridX(m_EX - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(m_EY - m_Rect.Y, GridHeight)

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Draw the circle
            G.DrawEllipse(P, m_Rect)

            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureBox(ByVal Bitmap As Bitmap, ByVal TexBitmap As Bitmap, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexBitmap Is Nothing Then

            Dim B As TextureBrush = New TextureBrush(TexBitmap)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = Math.Min(m_SX, m_EX)
            m_Rect.Y = Math.Min(m_SY, m_EY)
            m_Rect.Width = Math.Max(m_SX, m_EX) - m_Rect.X
            m_Rect.Height = Math.Max(m_SY, m_EY) - m_Rect.Y

            ' Draw Rectangle
            G.DrawRectangle(P, m_Rect)

            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureBox(ByVal Bitmap As Bitmap, ByVal TexBitmap As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexBitmap Is Nothing Then

            Dim B As TextureBrush = New TextureBrush(TexBitmap)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(Math.Min(m_SX, m_EX), GridWidth)
            m_Rect.Y = GridY(Math.Min(m_SY, m_EY), GridHeight)
            m_Rect.Width = GridX(Math.Max(m_SX, m_EX) - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(Math.Max(m_SY, m_EY) - m_Rect.Y, GridHeight)

            ' Draw Rectangle
            G.DrawRectangle(P, m_Rect)

            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function ColorFillBox(ByVal Bitmap As Bitmap, ByVal Color As Color) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim S As New SolidBrush(Color)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = Math.Min(m_SX, m_EX)
            m_Rect.Y = Math.Min(m_SY, m_EY)
            m_Rect.Width = Math.Max(m_SX, m_EX) - m_Rect.X
            m_Rect.Height = Math.Max(m_SY, m_EY) - m_Rect.Y

            ' Fill the rectangle
            G.FillRectangle(S, m_Rect)

            S.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function ColorFillBox(ByVal Bitmap As Bitmap, ByVal Color As Color, ByVal GridWidth As Integer, ByVal GridHeight As Integer) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim S As New SolidBrush(Color)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(Math.Min(m_SX, m_EX), GridWidth)
            m_Rect.Y = GridY(Math.Min(m_SY, m_EY), GridHeight)
            m_Rect.Width = GridX(Math.Max(m_SX, m_EX) - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(Math.Max(m_SY, m_EY) - m_Rect.Y, GridHeight)

            ' Fill the rectangle
            G.FillRectangle(S, m_Rect)

            S.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureFillCircle(ByVal Bitmap As Bitmap, ByVal TexFillBitmap As Bitmap) As Bitmap

        If Not Bitmap Is Nothing And Not TexFillBitmap Is Nothing Then

            Dim BF As New TextureBrush(TexFillBitmap)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = m_SX
            m_Rect.Y = m_SY
            m_Rect.Width = m_EX - m_Rect.X
            m_Rect.Height = m_EY - m_Rect.Y

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fill the circle
            G.FillEllipse(BF, m_Rect)

            BF.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureFillCircle(ByVal Bitmap As Bitmap, ByVal TexFillBitmap As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer) As Bitmap

        If Not Bitmap Is Nothing And Not TexFillBitmap Is Nothing Then

            Dim BF As New TextureBrush(TexFillBitmap)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(m_SX, GridWidth)
            m_Rect.Y = GridY(m_SY, GridHeight)
            m_Rect.Width = GridX(m_EX - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(m_EY - m_Rect.Y, GridHeight)

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fill the circle
            G.FillEllipse(BF, m_Rect)

            BF.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureFillBox(ByVal Bitmap As Bitmap, ByVal TexFillBitmap As Bitmap) As Bitmap

        If Not Bitmap Is Nothing And Not TexFillBitmap Is Nothing Then

            Dim BF As New TextureBrush(TexFillBitmap)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = Math.Min(m_SX, m_EX)
            m_Rect.Y = Math.Min(m_SY, m_EY)
            m_Rect.Width = Math.Max(m_SX, m_EX) - m_Rect.X
            m_Rect.Height = Math.Max(m_SY, m_EY) - m_Rect.Y

            ' Fill rectangle
            G.FillRectangle(BF, m_Rect)

            BF.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureFillBox(ByVal Bitmap As Bitmap, ByVal TexFillBitmap As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer) As Bitmap

        If Not Bitmap Is Nothing And Not TexFillBitmap Is Nothing Then

            Dim BF As New TextureBrush(TexFillBitmap)

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(Math.Min(m_SX, m_EX), GridWidth)
            m_Rect.Y = GridY(Math.Min(m_SY, m_EY), GridHeight)
            m_Rect.Width = GridX(Math.Max(m_SX, m_EX) - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(Math.Max(m_SY, m_EY) - m_Rect.Y, GridHeight)

            ' Fill rectangle
            G.FillRectangle(BF, m_Rect)

            BF.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

#End Region

#Region "Color Lines"

    Public Function LineColor(ByVal Bitmap As Bitmap, ByVal StrokeColor As Color, Optional ByVal Stroke As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing Then

            'Create a custom Pen
            Dim P As Pen = New Pen(StrokeColor)
            P.Width = Stroke

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            'Draw the line
            G.DrawLine(P, m_SX, m_SY, m_EX, m_EY)

            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    ''' <summary>
    ''' Grid variant: each end point snaps on its own, unlike the shapes, which snap a corner and
    ''' then a span.
    ''' </summary>
    Public Function LineColor(ByVal Bitmap As Bitmap, ByVal StrokeColor As Color, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal Stroke As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing Then

            'Create a custom Pen
            Dim P As Pen = New Pen(StrokeColor)
            P.Width = Stroke

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            'Draw the line
            G.DrawLine(P, GridX(m_SX, GridWidth), GridY(m_SY, GridHeight), GridX(m_EX, GridWidth), GridY(m_EY, GridHeight))

            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function LineTexture(ByVal Bitmap As Bitmap, ByVal TexMap As Bitmap, Optional ByVal Stroke As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexMap Is Nothing Then

            'Create a custom Pen
            Dim B As TextureBrush = New TextureBrush(TexMap)
            Dim P As Pen = New Pen(B)
            P.Width = Stroke

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            'Draw the line
            G.DrawLine(P, m_SX, m_SY, m_EX, m_EY)

            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function LineTexture(ByVal Bitmap As Bitmap, ByVal TexMap As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal Stroke As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexMap Is Nothing Then

            'Create a custom Pen
            Dim B As TextureBrush = New TextureBrush(TexMap)
            Dim P As Pen = New Pen(B)
            P.Width = Stroke

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            'Draw the line
            G.DrawLine(P, GridX(m_SX, GridWidth), GridY(m_SY, GridHeight), GridX(m_EX, GridWidth), GridY(m_EY, GridHeight))

            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function


#End Region

#Region "Special Combination Shapes"

    ''' <summary>
    ''' Fills and outlines the same box, each with its own texture.
    ''' </summary>
    Public Function TextureStrokeFillBox(ByVal Bitmap As Bitmap, ByVal TexStroke As Bitmap, ByVal TexFill As Bitmap, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexStroke Is Nothing And Not TexFill Is Nothing Then

            Dim BF As New TextureBrush(TexFill)
            Dim B As TextureBrush = New TextureBrush(TexStroke)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = Math.Min(m_SX, m_EX)
            m_Rect.Y = Math.Min(m_SY, m_EY)
            m_Rect.Width = Math.Max(m_SX, m_EX) - m_Rect.X
            m_Rect.Height = Math.Max(m_SY, m_EY) - m_Rect.Y

            ' Fill rectangle with fill texture
            ' Draw rectangle with stroke texture
            G.FillRectangle(BF, m_Rect)
            ' The outline comes after the fill so it stays on top. Reversing the order would let
            ' the fill cover the inner half of the stroke.
            G.DrawRectangle(P, m_Rect)

            BF.Dispose()
            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureStrokeFillBox(ByVal Bitmap As Bitmap, ByVal TexStroke As Bitmap, ByVal TexFill As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexStroke Is Nothing And Not TexFill Is Nothing Then

            Dim BF As New TextureBrush(TexFill)
            Dim B As TextureBrush = New TextureBrush(TexStroke)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(Math.Min(m_SX, m_EX), GridWidth)
            m_Rect.Y = GridY(Math.Min(m_SY, m_EY), GridHeight)
            m_Rect.Width = GridX(Math.Max(m_SX, m_EX) - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(Math.Max(m_SY, m_EY) - m_Rect.Y, GridHeight)

            ' Fill rectangle with fill texture
            ' Draw rectangle with stroke texture
            G.FillRectangle(BF, m_Rect)
            G.DrawRectangle(P, m_Rect)

            BF.Dispose()
            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    ''' <summary>
    ''' Fills and outlines the same ellipse, each with its own texture.
    ''' </summary>
    Public Function TextureStrokeFillCircle(ByVal Bitmap As Bitmap, ByVal TexStroke As Bitmap, ByVal TexFill As Bitmap, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexStroke Is Nothing And Not TexFill Is Nothing Then

            Dim BF As New TextureBrush(TexFill)
            Dim B As TextureBrush = New TextureBrush(TexStroke)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = m_SX
            m_Rect.Y = m_SY
            m_Rect.Width = m_EX - m_Rect.X
            m_Rect.Height = m_EY - m_Rect.Y

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fill circle with fill texture
            ' Draw circle with stroke texture
            G.FillEllipse(BF, m_Rect)
            ' Drawn after the fill so the stroke is not covered by it.
            G.DrawEllipse(P, m_Rect)

            BF.Dispose()
            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function TextureStrokeFillCircle(ByVal Bitmap As Bitmap, ByVal TexStroke As Bitmap, ByVal TexFill As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer, Optional ByVal StrokeWidth As Integer = 1) As Bitmap

        If Not Bitmap Is Nothing And Not TexStroke Is Nothing And Not TexFill Is Nothing Then

            Dim BF As New TextureBrush(TexFill)
            Dim B As TextureBrush = New TextureBrush(TexStroke)
            Dim P As Pen = New Pen(B)
            P.Width = StrokeWidth

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Define the width and height boundaries
            m_Rect.X = GridX(m_SX, GridWidth)
            m_Rect.Y = GridY(m_SY, GridHeight)
            m_Rect.Width = GridX(m_EX - m_Rect.X, GridWidth)
            m_Rect.Height = GridY(m_EY - m_Rect.Y, GridHeight)

            ' Make it smooth
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fill circle with fill texture
            ' Draw circle with stroke texture
            G.FillEllipse(BF, m_Rect)
            G.DrawEllipse(P, m_Rect)

            BF.Dispose()
            B.Dispose()
            P.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

#End Region

#Region "Paint Bitmap"

    ''' <summary>
    ''' Stamps DrawMap at its own pixel size, centred on the end point; the start point is not used.
    ''' Passing the width and height keeps the image's DPI from rescaling it.
    ''' </summary>
    Public Function PaintImage(ByVal Bitmap As Bitmap, ByVal DrawMap As Bitmap) As Bitmap

        If Not Bitmap Is Nothing And Not DrawMap Is Nothing Then

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Center the image on the end point
            Dim XX, YY As Integer
            ' The / yields a Double that is rounded on assignment, halves to even. Example: end X
            ' 100 and width 33 give 83.5, stored as 84.
            XX = m_EX - (DrawMap.Width / 2)
            YY = m_EY - (DrawMap.Height / 2)

            ' Draw the image
            G.DrawImage(DrawMap, XX, YY, DrawMap.Width, DrawMap.Height)

            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function PaintImage(ByVal Bitmap As Bitmap, ByVal DrawMap As Bitmap, ByVal GridWidth As Integer, ByVal GridHeight As Integer) As Bitmap

        If Not Bitmap Is Nothing And Not DrawMap Is Nothing Then

            ' Create a new graphics image of this bitmap
            G = Graphics.FromImage(Bitmap)

            ' Center the image on the end point
            Dim XX, YY As Integer
            ' Only the top-left corner is snapped, so the image is centred on the end point only
            ' when that corner already sits on a grid line.
            XX = GridX(m_EX - (DrawMap.Width / 2), GridWidth)
            YY = GridY(m_EY - (DrawMap.Height / 2), GridHeight)

            ' Draw the image
            G.DrawImage(DrawMap, XX, YY, DrawMap.Width, DrawMap.Height)

            G.Dispose()
            Return Bitmap

        End If

    End Function

#End Region

#Region "Draw"

    ''' <summary>
    ''' Paints one round dot of StrokeWidth diameter at the end point; a freehand stroke is built by
    ''' calling this for each new end point. No return type is declared, so the bitmap comes back as
    ''' Object.
    ''' </summary>
    Public Function FreeDrawTexture(ByVal Bitmap As Bitmap, ByVal TexMap As Bitmap, Optional ByVal StrokeWidth As Integer = 1)

        If Not Bitmap Is Nothing And Not TexMap Is Nothing Then

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)
            Dim b As TextureBrush = New TextureBrush(TexMap)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fix for Better Drawing
            m_EX -= StrokeWidth / 2
            ' This and the line above change the stored end point itself, so MouseEndX and
            ' MouseEndY must be set again before every call or the dot drifts. Example: width 10
            ' and end X 50 give 45, so the dot spans 45 to 55, centred on 50.
            m_EY -= StrokeWidth / 2

            'Draw the dot
            G.FillEllipse(b, New Rectangle(m_EX, m_EY, StrokeWidth, StrokeWidth))


            b.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

    Public Function FreeDrawColor(ByVal Bitmap As Bitmap, ByVal Color As Color, Optional ByVal StrokeWidth As Integer = 1)

        If Not Bitmap Is Nothing Then

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)
            Dim B As SolidBrush = New SolidBrush(Color)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Fix for Better Drawing
            m_EX -= StrokeWidth / 2
            ' Shifts the stored end point as in FreeDrawTexture, so the end point must be reset
            ' before each call.
            m_EY -= StrokeWidth / 2

            'Draw the dot
            G.FillEllipse(B, New Rectangle(m_EX, m_EY, StrokeWidth, StrokeWidth))


            B.Dispose()
            G.Dispose()
            Return Bitmap

        End If

    End Function

#End Region

#Region "Write"

    ''' <summary>
    ''' Draws the text with its top-left corner at the end point. A Nothing font falls back to
    ''' Tahoma 10 point, created anew on each such call.
    ''' </summary>
    Public Function TextureText(ByVal Bitmap As Bitmap, ByVal StrText As String, ByVal FntFont As Font, ByVal TexMap As Bitmap) As Bitmap

        If Not Bitmap Is Nothing And Not TexMap Is Nothing Then

            ' If Font is empty
            Dim OwnFont As Boolean = FntFont Is Nothing
            If OwnFont Then
                FntFont = New Font("Tahoma", 10, FontStyle.Regular, GraphicsUnit.Point)
            End If

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Add Text
            Dim B As TextureBrush = New TextureBrush(TexMap)
            G.DrawString(StrText, FntFont, B, m_EX, m_EY)

            B.Dispose()
            G.Dispose()
            If OwnFont Then FntFont.Dispose()
            Return Bitmap

        End If

    End Function

    ''' <summary>
    ''' Same as TextureText but with a solid colour brush; only Bitmap is checked for Nothing.
    ''' </summary>
    Public Function ColorText(ByVal Bitmap As Bitmap, ByVal StrText As String, ByVal FntFont As Font, ByVal Color As Color) As Bitmap

        If Not Bitmap Is Nothing Then

            ' If Font is empty
            Dim OwnFont As Boolean = FntFont Is Nothing
            If OwnFont Then
                FntFont = New Font("Tahoma", 10, FontStyle.Regular, GraphicsUnit.Point)
            End If

            'Create a new graphics image of this bitmap
            Dim G As Graphics = Graphics.FromImage(Bitmap)

            'Smooth graphics is nice.
            G.SmoothingMode = SmoothingMode.HighQuality

            ' Add Text
            Dim B As SolidBrush = New SolidBrush(Color)
            G.DrawString(StrText, FntFont, B, m_EX, m_EY)

            B.Dispose()
            G.Dispose()
            If OwnFont Then FntFont.Dispose()
            Return Bitmap

        End If

    End Function


#End Region

    ''' <summary>
    ''' These four properties are the only source of positions. The drawing methods read them at
    ''' call time, and the freehand methods change the end point.
    ''' </summary>
    Public Property MouseEndY() As Integer
        Get
            Return m_EY
        End Get
        Set(ByVal Value As Integer)
            m_EY = Value
        End Set
    End Property

    Public Property MouseEndX() As Integer
        Get
            Return m_EX
        End Get
        Set(ByVal Value As Integer)
            m_EX = Value
        End Set
    End Property

    Public Property MouseStartY() As Integer
        Get
            Return m_SY
        End Get
        Set(ByVal Value As Integer)
            m_SY = Value
        End Set
    End Property

    Public Property MouseStartX() As Integer
        Get
            Return m_SX
        End Get
        Set(ByVal Value As Integer)
            m_SX = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounds Y to the nearest multiple of GridSizeY. A True comparison converts to -1, so the last
    ''' term adds one grid step when the remainder is past half. Example with grid 10: 37 gives 40,
    ''' and 35 gives 30 because ties round down. GridSizeY / 2 is a Double, so with grid 7 a
    ''' remainder of 4 rounds up. Mod keeps the sign of Y, so negative values move toward zero: -13
    ''' gives -10 and -7 gives 0.
    ''' </summary>
    Private Function GridY(ByVal Y As Integer, ByVal GridSizeY As Integer) As Integer
        Dim IntModY As Integer = Y Mod GridSizeY
        GridY = Y - (IntModY) - (GridSizeY * (IntModY > GridSizeY / 2))
    End Function

    ''' <summary>
    ''' Same rounding as GridY, for the X axis.
    ''' </summary>
    Private Function GridX(ByVal X As Integer, ByVal GridSizeX As Integer) As Integer
        Dim IntModX As Integer = X Mod GridSizeX
        GridX = X - (IntModX) - (GridSizeX * (IntModX > GridSizeX / 2))
    End Function

End Class
End Namespace
