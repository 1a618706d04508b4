Imports DotNetWidgets
Imports DX = DungeonArt.EvdaLia
Imports System.Drawing.Drawing2D

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Diagnostics.Debug
Imports System.Math
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose; during finalization they
        ' may already be gone, so they are left alone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on every path, so the form's own handle is released even when
        ' components was never created.
        MyBase.Dispose(disposing)
    End Sub

    Dim RMoveMode As MMode = MMode.MoveNone
    Dim StripUmap As New Bitmap(400, 400)


    'This code implements the resize functions for walls and doors, etc.
    Private MainRect As New System.Drawing.Rectangle(20, 20, 20, 20)
    Private MoveRect As New System.Drawing.Rectangle(0, 0, 5, 5)
    Private WidthRect As New System.Drawing.Rectangle(0, 0, 5, 5)
    Private HeightRect As New System.Drawing.Rectangle(0, 0, 5, 5)
    Dim Da As New DX.Bits
    ''' <summary>
    ''' The bitmap is a fixed 640 by 480; anything drawn outside it is clipped.
    ''' </summary>
    Dim Umap As New Bitmap(640, 480)
    Dim BG As New Bitmap(640, 480)
    Dim GW As Integer = 20
    Dim GH As Integer = 20
    Dim Colval As Col = Col.stroke

    Dim DrawToGrid As Boolean = False 'This gets set and reset in the mouse event, and used in mousemove only.
    Dim DrawTexture As Boolean = False
    Dim DrawFilled As Boolean = False
    Dim DrawTextureStroke As Boolean = False
    Dim DoSave As Boolean = False
    Dim AppG As Boolean = False 'just a test for now.
    Dim StrokeColor As Color = Color.Black
    Dim FillColor As Color = Color.Blue
    ''' <summary>
    ''' GraphicsUnit.Pixel keeps the text at 10 pixels whatever the screen DPI.
    ''' </summary>
    Private MainFont As New Font("Ms Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Pixel)
    Dim Stroke As Integer = 20

    'Fields for UndoClass Functions
    Private A As Integer = 0
    ''' <summary>
    ''' Microsoft.VisualBasic.Collection is 1-based, so indexes into UndoC start at 1, not 0.
    ''' </summary>
    Private UndoC As New Collection
#End Region

End Class
